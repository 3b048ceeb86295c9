Namespace Reportes

    ''' <summary>
    ''' Layout of the listing of debits and cheques (debitos' Reporte), named by its InfDebitos.rpt;
    ''' the data is the DataSet of TalnoTec.Informes.InfDebitos.
    ''' </summary>
    Public Class InfDebitos
        Inherits Global.CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Overrides Property ResourceName() As String
            Get
                Return "InfDebitos.rpt"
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
                Return "Bancos.Reportes.InfDebitos.rpt"
            End Get
            Set
                'Do nothing
            End Set
        End Property
    End Class

End Namespace
