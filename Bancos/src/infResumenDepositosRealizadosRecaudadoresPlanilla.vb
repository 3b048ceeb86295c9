''' <summary>
''' Sheet layout of the summary of deposits by collector (ResumenDepositosRealizadosRecaudador,
''' Mostrar Planilla), named by its .rpt; the data is the DataSet of
''' TalnoTec.Informes.InfResumenDepositosRealizadosRecaudadorPlanilla.
''' </summary>
Public Class infResumenDepositosRealizadosRecaudadoresPlanilla
    Inherits Global.CrystalDecisions.CrystalReports.Engine.ReportClass

    Public Overrides Property ResourceName() As String
        Get
            Return "infResumenDepositosRealizadosRecaudadoresPlanilla.rpt"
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
            Return "Bancos.infResumenDepositosRealizadosRecaudadoresPlanilla.rpt"
        End Get
        Set
            'Do nothing
        End Set
    End Property
End Class
