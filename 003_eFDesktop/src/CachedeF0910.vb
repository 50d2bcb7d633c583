' Produces eF0910 report documents for the caching layer through ICachedReport. Caching is on,
' logon sharing is off, and the shared default timeout applies, with none of these changeable by
' assignment.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports System

<ToolboxBitmap(GetType(CrystalDecisions.Shared.ExportOptions), "report.bmp")> _
Public Class CachedeF0910
    Inherits Component
    Implements ICachedReport

#Region " Constructor "

    Public Sub New()
    End Sub

#End Region

#Region " Properties "

    Public Overridable Property IsCacheable() As Boolean Implements ICachedReport.IsCacheable
        Get
            ' Constant True. The empty setter keeps no value, so overriding is the only way to
            ' differ.
            Return True
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    Public Overridable Property ShareDBLogonInfo() As Boolean Implements ICachedReport.ShareDBLogonInfo
        Get
            ' Constant False, so logon information is not shared. Assigned values are thrown away.
            Return False
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    Public Overridable Property CacheTimeOut() As TimeSpan Implements ICachedReport.CacheTimeOut
        Get
            ' The same shared constant for every instance, and assignments are discarded.
            Return CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set(ByVal Value As TimeSpan)
        End Set
    End Property

#End Region

#Region " Methods "

    Public Overridable Function CreateReport() As CrystalDecisions.CrystalReports.Engine.ReportDocument Implements ICachedReport.CreateReport
        Dim rpt As eF0910 = New eF0910
        ' The new eF0910 receives this component's site, placing it in the same container. It
        ' receives Nothing if this component was never sited.
        rpt.Site = Site
        Return rpt
    End Function

    Public Overridable Function GetCustomizedCacheKey(ByVal request As RequestContext) As String Implements ICachedReport.GetCustomizedCacheKey
        ' Always Nothing, and the request argument plays no part.
        Dim key As String = Nothing
        Return key
    End Function

#End Region

End Class
