' Supplies the eF1100 report to the Crystal Reports caching framework through ICachedReport. Each
' property setter ignores its argument, so the policy stays fixed: cacheable, no shared database
' logon, and CachedReportConstants.DEFAULT_TIMEOUT. CreateReport hands out a new eF1100 each time
' it is called.
Imports Microsoft.VisualBasic
Imports System
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.ComponentModel

<ToolboxBitmap(GetType(ExportOptions), "report.bmp")> _
Public Class CachedeF1100
	Inherits Component
	Implements ICachedReport

	Public Overridable Property IsCacheable() As Boolean Implements ICachedReport.IsCacheable
		Get
			Return True
		End Get
		Set(value As Boolean)
		End Set
	End Property

	Public Overridable Property ShareDBLogonInfo() As Boolean Implements ICachedReport.ShareDBLogonInfo
		Get
			Return False
		End Get
		Set(value As Boolean)
		End Set
	End Property

	Public Overridable Property CacheTimeOut() As TimeSpan Implements ICachedReport.CacheTimeOut
		Get
			Return CachedReportConstants.DEFAULT_TIMEOUT
		End Get
		Set(value As TimeSpan)
		End Set
	End Property


	''' <summary>
	''' A new eF1100 is created for every call and given this component's Site, so it sits in the
	''' same container as its wrapper.
	''' </summary>
	Public Overridable Function CreateReport() As ReportDocument Implements ICachedReport.CreateReport
		Dim rpt As eF1100 = New eF1100
		rpt.Site = Site
		Return rpt

	End Function

	''' <summary>
	''' The request is ignored and the result is always Nothing, so this report gets no custom cache
	''' key.
	''' </summary>
	Public Overridable Function GetCustomizedCacheKey(request As RequestContext) As String Implements ICachedReport.GetCustomizedCacheKey
		Dim key As String = Nothing
		Return key
	End Function

End Class
