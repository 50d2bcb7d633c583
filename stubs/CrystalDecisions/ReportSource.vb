' Stand-in for the Crystal Reports runtime (report sources), which is not available here.
' Nothing here caches reports: the program's components only declare how they would be cached.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Namespace CrystalDecisions.ReportSource

    ''' <summary>A component that builds a report on request.</summary>
    Public Interface ICachedReport
        Property IsCacheable As Boolean
        Property ShareDBLogonInfo As Boolean
        Property CacheTimeOut As TimeSpan
        Function CreateReport() As ReportDocument
        Function GetCustomizedCacheKey(request As RequestContext) As String
    End Interface

    Public NotInheritable Class CachedReportConstants
        ''' <summary>How long a cached report would be kept.</summary>
        Public Shared ReadOnly DEFAULT_TIMEOUT As TimeSpan = TimeSpan.FromMinutes(10)

        Private Sub New()
        End Sub
    End Class

End Namespace
