''' <summary>
''' Exposes the contindl1 report to Crystal Reports caching. The report source calls CreateReport to
''' build a fresh report object. The fixed property values tell it that the report may be cached,
''' uses the default timeout and does not share database logon information.
''' </summary>
<Global.System.Drawing.ToolboxBitmapAttribute(GetType(CrystalDecisions.Shared.ExportOptions), "report.bmp")> _
Public Class Cachedcontindl1
    Inherits System.ComponentModel.Component
    Implements CrystalDecisions.ReportSource.ICachedReport

    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary>
    ''' The setter discards its value, so this property reports true whatever a caller assigns. The
    ''' other two properties below ignore assignments in the same way.
    ''' </summary>
    Public Overridable Property IsCacheable() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.IsCacheable
        Get
            Return True
        End Get
        Set(Value As Boolean)
        End Set
    End Property

    Public Overridable Property ShareDBLogonInfo() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.ShareDBLogonInfo
        Get
            Return False
        End Get
        Set(Value As Boolean)
        End Set
    End Property

    Public Overridable Property CacheTimeOut() As TimeSpan Implements CrystalDecisions.ReportSource.ICachedReport.CacheTimeOut
        Get
            Return CrystalDecisions.ReportSource.CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set(Value As TimeSpan)
        End Set
    End Property

    Public Overridable Function CreateReport() As CrystalDecisions.CrystalReports.Engine.ReportDocument Implements CrystalDecisions.ReportSource.ICachedReport.CreateReport
        Dim rptDoc As contindl1 = New contindl1()
        ' Copying Site attaches the new report to the same component container as this wrapper,
        ' which may be Nothing.
        rptDoc.Site = Me.Site
        Return rptDoc
    End Function

    Public Overridable Function GetCustomizedCacheKey(ByVal request As CrystalDecisions.Shared.RequestContext) As String Implements CrystalDecisions.ReportSource.ICachedReport.GetCustomizedCacheKey
        ' Returning Nothing supplies no customized cache key for any request.
        Dim key As String = Nothing
        Return key
    End Function
End Class
