''' <summary>
''' Serves fomeng reports to the Crystal Reports cache through the ICachedReport interface.
''' CreateReport creates a report that carries this component's Site. All caching properties return
''' constants and silently drop whatever is assigned to them. Its toolbox icon is report.bmp, loaded
''' from the assembly holding ExportOptions.
''' </summary>
<Global.System.Drawing.ToolboxBitmapAttribute(GetType(Global.CrystalDecisions.Shared.ExportOptions), "report.bmp")> _
Public Class Cachedfomeng
    Inherits Global.System.ComponentModel.Component
    Implements Global.CrystalDecisions.ReportSource.ICachedReport
    ''' <summary>
    ''' A fresh fomeng is returned per call; no report is held here.
    ''' </summary>
    Public Overridable Function CreateReport() As Global.CrystalDecisions.CrystalReports.Engine.ReportDocument Implements Global.CrystalDecisions.ReportSource.ICachedReport.CreateReport
        Dim result As fomeng = New fomeng()
        ' Sharing Site places the report in this component's container context.
        result.Site = Me.Site
        Return result
    End Function
    ''' <summary>
    ''' Always True; the empty setter makes the value unchangeable.
    ''' </summary>
    Public Overridable Property IsCacheable() As Boolean Implements Global.CrystalDecisions.ReportSource.ICachedReport.IsCacheable
        Get
            Return true
        End Get
        Set
        End Set
    End Property
    ''' <summary>
    ''' Always False, so database logon info stays unshared; setting it does nothing.
    ''' </summary>
    Public Overridable Property ShareDBLogonInfo() As Boolean Implements Global.CrystalDecisions.ReportSource.ICachedReport.ShareDBLogonInfo
        Get
            Return false
        End Get
        Set
        End Set
    End Property
    ''' <summary>
    ''' Yields CachedReportConstants.DEFAULT_TIMEOUT and ignores any assignment.
    ''' </summary>
    Public Overridable Property CacheTimeOut() As System.TimeSpan Implements Global.CrystalDecisions.ReportSource.ICachedReport.CacheTimeOut
        Get
            Return Global.CrystalDecisions.ReportSource.CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set
        End Set
    End Property
    ''' <summary>
    ''' Returns Nothing and never reads request, so no customized key is supplied.
    ''' </summary>
    Public Overridable Function GetCustomizedCacheKey(ByVal request As Global.CrystalDecisions.Shared.RequestContext) As String Implements Global.CrystalDecisions.ReportSource.ICachedReport.GetCustomizedCacheKey
        Dim key As String = Nothing
        Return key
    End Function
End Class
