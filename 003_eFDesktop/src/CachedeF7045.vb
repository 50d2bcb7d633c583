Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports System.ComponentModel
Imports System.Drawing.Design

''' <summary>
''' Designer component that hands the viewer a fresh eF7045 report through CreateReport.
''' </summary>
<ToolboxBitmap(GetType(ExportOptions), "report.bmp")> _
Public Class CachedeF7045
    Inherits Component
    Implements ICachedReport

#Region " Component Designer generated code "

    Public Sub New()
        MyBase.New()
    End Sub

#End Region

    ' Private variable for the IsCacheable property
    Private Shared isCacheableValue As Boolean = True

    ' Private variable to indicate the share DB logon info property
    Private Shared shareDBLogonInfoValue As Boolean = False

    ' Private variable to hold the cache life time
    Private Shared cacheTimeOutValue As TimeSpan = CachedReportConstants.DEFAULT_TIMEOUT

    ''' <summary>
    ''' This property and the next two are backed by Shared fields, so a value set through one
    ''' instance applies to every CachedeF7045 in the process.
    ''' </summary>
    Public Overridable Property IsCacheable() As Boolean Implements ICachedReport.IsCacheable
        Get
            Return isCacheableValue
        End Get
        Set(ByVal Value As Boolean)
            isCacheableValue = Value
        End Set
    End Property

    Public Overridable Property ShareDBLogonInfo() As Boolean Implements ICachedReport.ShareDBLogonInfo
        Get
            Return shareDBLogonInfoValue
        End Get
        Set(ByVal Value As Boolean)
            shareDBLogonInfoValue = Value
        End Set
    End Property

    Public Overridable Property CacheTimeOut() As TimeSpan Implements ICachedReport.CacheTimeOut
        Get
            Return cacheTimeOutValue
        End Get
        Set(ByVal Value As TimeSpan)
            cacheTimeOutValue = Value
        End Set
    End Property

    Public Overridable Function CreateReport() As ReportDocument Implements ICachedReport.CreateReport
        ' Builds a new report on every call; nothing is reused here.
        Dim rpt As eF7045 = New eF7045
        ' Site is Nothing unless this wrapper was placed in a designer container.
        rpt.Site = Site
        Return rpt
    End Function

    Public Overridable Function GetCustomizedCacheKey(ByVal request As RequestContext) As String Implements ICachedReport.GetCustomizedCacheKey
        ' The key will automatically be formed from the rpt filename and parameters
        ' To customize, simply return the key that should be used in the cache as a string
        Dim key As String = Nothing
        Return key
    End Function
End Class
