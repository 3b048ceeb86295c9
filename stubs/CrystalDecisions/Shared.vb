' Stand-in for Crystal Reports' CrystalDecisions.Shared (not served by any registry here): only
' the types the program names. PageMargins holds margins in twips, as ConciCheque and
' DesConciCheque set them (350 = about a quarter of an inch).

Namespace CrystalDecisions.[Shared]

    Public Structure PageMargins
        Public topMargin As Integer
        Public bottomMargin As Integer
        Public leftMargin As Integer
        Public rightMargin As Integer
    End Structure

    ' Named by the report wrappers of Cheques only in their toolbox-bitmap attribute.
    Public Class ExportOptions
    End Class

    ' Passed to ICachedReport.GetCustomizedCacheKey; the wrappers never read it.
    Public Class RequestContext
    End Class

End Namespace
