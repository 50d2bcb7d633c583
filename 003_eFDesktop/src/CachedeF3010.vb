' Gives Crystal Reports' report cache a way to build eF3010 through ICachedReport. CreateReport
' makes a new sited report each call. The other members return constants and ignore any value
' assigned to them.
Imports System.ComponentModel
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared

''' <summary>
''' The toolbox icon is the report.bmp resource in the assembly that defines ExportOptions.
''' </summary>
<ToolboxBitmap(GetType(ExportOptions), "report.bmp")> _
Public Class CachedeF3010
    Inherits Component
    Implements ICachedReport

    Public Overridable Function CreateReport() As ReportDocument Implements ICachedReport.CreateReport
        Dim report As ReportDocument = New eF3010()
        ' Passing on this component's Site puts the report in the same container and gives it the
        ' same services.
        report.Site = Me.Site
        Return report
    End Function

    Public Overridable Function GetCustomizedCacheKey(ByVal request As RequestContext) As String Implements ICachedReport.GetCustomizedCacheKey
        Dim key As String
        key = Nothing
        ' Returning Nothing means no request-specific key is supplied, whatever the request
        ' contains.
        Return key
    End Function

    Public Overridable Property IsCacheable() As Boolean Implements ICachedReport.IsCacheable
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            ' do nothing
        End Set
    End Property

    Public Overridable Property ShareDBLogonInfo() As Boolean Implements ICachedReport.ShareDBLogonInfo
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' do nothing
        End Set
    End Property

    Public Overridable Property CacheTimeOut() As TimeSpan Implements ICachedReport.CacheTimeOut
        Get
            Return CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set(ByVal value As TimeSpan)
            ' do nothing
        End Set
    End Property

End Class
