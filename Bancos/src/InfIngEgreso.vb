Namespace Reportes

    ''' <summary>
    ''' Layout of the bank book by income and expense (RangoIngEgreso), named by its InfIngEgreso.rpt;
    ''' the data is the DataSet of TalnoTec.Informes.InfRangoIngEgreso.
    ''' </summary>
    Public Class InfIngEgreso
        Inherits Global.CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Overrides Property ResourceName() As String
            Get
                Return "InfIngEgreso.rpt"
            End Get
            Set
                'Do nothing
            End Set
        End Property

        Public Overrides Property NewGenerator() As Boolean
            Get
                Return True
            End Get
            Set
                'Do nothing
            End Set
        End Property

        Public Overrides Property FullResourceName() As String
            Get
                Return "Bancos.Reportes.InfIngEgreso.rpt"
            End Get
            Set
                'Do nothing
            End Set
        End Property
    End Class

End Namespace
