Namespace Reportes

    ' The layouts of the range and table reports, each named by its .rpt (not in the tree), as
    ' InfIngEgreso is: small classes on the Crystal stand-in; the forms give them the DataSet of
    ' the TalnoTec.Informes function of the same name to show.

    ''' <summary>Voided cheques (RangoChequesAnulados).</summary>
    Public Class InfRangoChequesAnulados
        Inherits Global.CrystalDecisions.CrystalReports.Engine.ReportClass
    End Class

    ''' <summary>Reconciled, not reconciled or all movements of an account (RangoConcBancaria, RangoNoConcBancaria).</summary>
    Public Class InfConcBancaria
        Inherits Global.CrystalDecisions.CrystalReports.Engine.ReportClass
    End Class

    ''' <summary>Summary of an account's reconciliation (RangoConciBancaria).</summary>
    Public Class InfConciBancaria
        Inherits Global.CrystalDecisions.CrystalReports.Engine.ReportClass
    End Class

    ''' <summary>Statement of an account (RangoExtractoCuentas).</summary>
    Public Class InfExtractoCuentas
        Inherits Global.CrystalDecisions.CrystalReports.Engine.ReportClass
    End Class

    ''' <summary>Balances of the accounts of a range of banks (RangoMaestroCuentas).</summary>
    Public Class InfMaestroCuentas
        Inherits Global.CrystalDecisions.CrystalReports.Engine.ReportClass
    End Class

    ''' <summary>Post-dated debits still to fall due (RangoObliPendientes).</summary>
    Public Class InfObliPendientes
        Inherits Global.CrystalDecisions.CrystalReports.Engine.ReportClass
    End Class

    ''' <summary>The chequebooks (Chequera).</summary>
    Public Class InfChequera
        Inherits Global.CrystalDecisions.CrystalReports.Engine.ReportClass
    End Class

    ''' <summary>The cheque types (TipoCheque).</summary>
    Public Class InfTipoCheque
        Inherits Global.CrystalDecisions.CrystalReports.Engine.ReportClass
    End Class

    ''' <summary>The account types (TipoCuenta).</summary>
    Public Class InfTipoCuenta
        Inherits Global.CrystalDecisions.CrystalReports.Engine.ReportClass
    End Class

    ''' <summary>The debit types (TipoDebito).</summary>
    Public Class InfTipoDebito
        Inherits Global.CrystalDecisions.CrystalReports.Engine.ReportClass
    End Class

    ''' <summary>The deposit types (TipoCredito).</summary>
    Public Class InfTipoCredito
        Inherits Global.CrystalDecisions.CrystalReports.Engine.ReportClass
    End Class

    ''' <summary>The banks (Banco).</summary>
    Public Class InfBanco
        Inherits Global.CrystalDecisions.CrystalReports.Engine.ReportClass
    End Class

    ''' <summary>The systems (Sistemas).</summary>
    Public Class InfSistemas
        Inherits Global.CrystalDecisions.CrystalReports.Engine.ReportClass
    End Class

End Namespace
