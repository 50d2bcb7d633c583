' Gives the caching layer new eF0090 report documents through ICachedReport, with fixed settings:
' caching on, no shared database logon, and the shared default timeout.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports System

<ToolboxBitmap(GetType(CrystalDecisions.Shared.ExportOptions), "report.bmp")> _
Public Class CachedeF0090
    Inherits Component
    Implements ICachedReport

#Region " Constructor "

    Public Sub New()
    End Sub

#End Region

#Region " Properties "

    Public Overridable Property IsCacheable() As Boolean Implements ICachedReport.IsCacheable
        Get
            ' Always True. The empty setter discards assignments, so only an override can change
            ' this.
            Return True
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    Public Overridable Property ShareDBLogonInfo() As Boolean Implements ICachedReport.ShareDBLogonInfo
        Get
            ' Always False, so logon details are not shared. Assignments are ignored here too.
            Return False
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    Public Overridable Property CacheTimeOut() As TimeSpan Implements ICachedReport.CacheTimeOut
        Get
            ' Every instance returns the same constant, whatever value is assigned.
            Return CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set(ByVal Value As TimeSpan)
        End Set
    End Property

#End Region

#Region " Methods "

    Public Overridable Function CreateReport() As CrystalDecisions.CrystalReports.Engine.ReportDocument Implements ICachedReport.CreateReport
        Dim rpt As eF0090 = New eF0090
        ' Each call builds a fresh document and gives it this component's site, so it sits in the
        ' same container. The site is Nothing if this component was never sited.
        rpt.Site = Site
        Return rpt
    End Function

    Public Overridable Function GetCustomizedCacheKey(ByVal request As RequestContext) As String Implements ICachedReport.GetCustomizedCacheKey
        ' Nothing comes back for every request. The request argument is never read.
        Dim key As String = Nothing
        Return key
    End Function

#End Region

End Class
