Namespace Reportes

    ' The layouts of the reports that the maintenance and reconciliation screens show in
    ' VerInformes, each named by its .rpt (not in the tree); the data is the DataSet of the
    ' TalnoTec.Informes function that the screen's InformeXxx procedure calls.

    ''' <summary>ChequesEmitidos: InfChequesEmitidos.</summary>
    Public Class InfChequesEmitidos
        Inherits Global.CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Overrides Property ResourceName() As String
            Get
                Return "InfChequesEmitidos.rpt"
            End Get
            Set
            End Set
        End Property
    End Class

    ''' <summary>debitos, ConciCheque, DesConciCheque: InfDebitos.</summary>
    Public Class InfDebitos
        Inherits Global.CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Overrides Property ResourceName() As String
            Get
                Return "InfDebitos.rpt"
            End Get
            Set
            End Set
        End Property
    End Class

    ''' <summary>ConciCreditos, DesConciCreditos: InfCreditos.</summary>
    Public Class InfCreditos
        Inherits Global.CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Overrides Property ResourceName() As String
            Get
                Return "InfCreditos.rpt"
            End Get
            Set
            End Set
        End Property
    End Class

    ''' <summary>
    ''' ConciliacionAutomatica: the statement lines left unmatched, infRangoNOCONCILIADOSEXPORTAR.
    ''' </summary>
    Public Class InfNoConciliados
        Inherits Global.CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Overrides Property ResourceName() As String
            Get
                Return "InfNoConciliados.rpt"
            End Get
            Set
            End Set
        End Property
    End Class

    ''' <summary>ConciliacionAutomatica: the movements reconciled, InfConcBancaria.</summary>
    Public Class InfConciliados
        Inherits Global.CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Overrides Property ResourceName() As String
            Get
                Return "InfConciliados.rpt"
            End Get
            Set
            End Set
        End Property
    End Class

    ''' <summary>CuentaBancaria: InfCuentaBancaria.</summary>
    Public Class InfCuentaBancaria
        Inherits Global.CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Overrides Property ResourceName() As String
            Get
                Return "InfCuentaBancaria.rpt"
            End Get
            Set
            End Set
        End Property
    End Class

    ''' <summary>DepositoFechaVenta: InfDepositosFechaVenta.</summary>
    Public Class InfDepositosFechaVenta
        Inherits Global.CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Overrides Property ResourceName() As String
            Get
                Return "InfDepositosFechaVenta.rpt"
            End Get
            Set
            End Set
        End Property
    End Class

    ''' <summary>EstadoCivil: InfEstadoCivil.</summary>
    Public Class InfEstadoCivil
        Inherits Global.CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Overrides Property ResourceName() As String
            Get
                Return "InfEstadoCivil.rpt"
            End Get
            Set
            End Set
        End Property
    End Class

End Namespace
