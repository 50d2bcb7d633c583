Imports System.ComponentModel
Imports CrystalDecisions
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared

''' <summary>
''' Companion that hands eF3003 to the report viewer. Every property returns a fixed value and
''' discards assignments.
''' </summary>
<ToolboxBitmapAttribute(GetType(ExportOptions), "report.bmp")>
Public Class CachedeF3003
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
    ''' Each call returns a new eF3003 that carries this component's Site, so the report sees
    ''' the same container services.
    ''' </summary>
    Public Overridable Function CreateReport() As ReportDocument Implements ICachedReport.CreateReport
        Dim rpt As ReportDocument
        rpt = New eF3003()
        rpt.Site = Site
        Return rpt
    End Function

    Public Overridable Function GetCustomizedCacheKey(request As RequestContext) As String Implements ICachedReport.GetCustomizedCacheKey
        Dim key As String
        'Default key

        key = Nothing

        ' The request argument is never read, so the key cannot differ by date range or user.
        Return key
    End Function
End Class
