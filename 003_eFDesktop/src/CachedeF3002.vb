Imports System.ComponentModel
Imports CrystalDecisions
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared

''' <summary>
''' Companion that hands eF3002 to the report viewer. Every property below returns a fixed value
''' and ignores whatever is assigned to it.
''' </summary>
<ToolboxBitmapAttribute(GetType(ExportOptions), "report.bmp")>
Public Class CachedeF3002
    Inherits Component
    Implements ICachedReport

    ''' Get a value indicating whether the report is a cached report.
    Public Overridable Property IsCacheable() As Boolean Implements ICachedReport.IsCacheable
        Get
            Return True
        End Get
        Set
            ' Do nothing
        End Set
    End Property

    ''' Sets whether the Cache copy can be shared (True) or used exclusively (False)
    Public Overridable Property ShareDBLogonInfo() As Boolean Implements ICachedReport.ShareDBLogonInfo
        Get
            Return False
        End Get
        Set
            ' Do nothing
        End Set
    End Property

    ''' Get the cache expiration timeout interval.
    Public Overridable Property CacheTimeOut() As TimeSpan Implements ICachedReport.CacheTimeOut
        Get
            Return CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Builds a new eF3002 on each call and passes on this component's Site, so the report can
    ''' reach the same container services.
    ''' </summary>
    Public Overridable Function CreateReport() As ReportDocument Implements ICachedReport.CreateReport
        Dim rpt As ReportDocument
        rpt = New eF3002()
        rpt.Site = Site
        Return rpt
    End Function

    Public Overridable Function GetCustomizedCacheKey(request As RequestContext) As String Implements ICachedReport.GetCustomizedCacheKey
        Dim key As String
        'Default key

        key = Nothing

        ' The request is never read, so nothing in the key varies by date range or user.
        Return key
    End Function
End Class
