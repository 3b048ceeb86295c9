''' <summary>
''' Layout of the summary of deposits by collector (ResumenDepositosRealizadosRecaudador), named by
''' its .rpt; the data is the DataSet of TalnoTec.Informes.InfResumenDepositosRealizadosRecaudador.
''' </summary>
Public Class infResumenDepositosRealizadosRecaudadores
    Inherits Global.CrystalDecisions.CrystalReports.Engine.ReportClass

    Public Overrides Property ResourceName() As String
        Get
            Return "infResumenDepositosRealizadosRecaudadores.rpt"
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
            Return "Bancos.infResumenDepositosRealizadosRecaudadores.rpt"
        End Get
        Set
            'Do nothing
        End Set
    End Property
End Class
