Option Strict Off
Option Explicit On

Imports CrystalDecisions
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports.Engine
Imports System.ComponentModel

''' <summary>
''' Lets the report engine cache report eF0000. Every setter below is empty, so assigned values are
''' ignored and the getters always return the fixed values.
''' </summary>
<ToolboxBitmapAttribute(GetType(CrystalDecisions.Shared.ExportOptions), "report.bmp")> _
Public Class CachedeF0000
    Inherits System.ComponentModel.Component
    Implements ICachedReport

    ''' <summary>
    ''' The property indicates whether the report is cachable.
    ''' </summary>
    Public Overridable Property IsCacheable() As Boolean Implements ICachedReport.IsCacheable
        Get
            Return True
        End Get
        Set(Value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' This method returns the report instance.
    ''' </summary>
    Public Overridable Function CreateReport() As ReportDocument Implements ICachedReport.CreateReport
        Dim oRpt As New eF0000
        ' Gives the report this component's Site. The Site is Nothing when the component is not
        ' placed in a container.
        oRpt.Site = Me.Site
        Return oRpt
    End Function

    ''' <summary>
    ''' The time a report should be cached. 
    ''' </summary>
    Public Overridable Property CacheTimeOut() As TimeSpan Implements ICachedReport.CacheTimeOut
        Get
            ' Comes from a shared constant, so changing that constant changes the timeout of every
            ' report that returns it.
            Return CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set(Value As TimeSpan)
        End Set
    End Property

    ''' <summary>
    ''' This property determines whether the DB_Password and DB_User 
    ''' Parameter values are to be shared 
    ''' between subreports and the main report or to be set specifically 
    ''' for each report.
    ''' </summary>
    Public Overridable Property ShareDBLogonInfo() As Boolean Implements ICachedReport.ShareDBLogonInfo
        Get
            ' Always False, so logon values are set per report and subreport.
            Return False
        End Get
        Set(Value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' This returns the key used to store/retrieve the report
    ''' from the cache.
    ''' </summary>
    Public Overridable Function GetCustomizedCacheKey(request As RequestContext) As String Implements ICachedReport.GetCustomizedCacheKey
        Dim key As String
        ' The request argument is never read, and Nothing supplies no custom key.
        key = Nothing

        Return key
    End Function
End Class
