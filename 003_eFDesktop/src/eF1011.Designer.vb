Imports System.ComponentModel
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared

Public Class eF1011
   Inherits ReportClass

   Public Sub New()
   End Sub

   Public Overrides Property ResourceName() As String
      Get
         Return "eF1011.rpt"
      End Get
      Set(ByVal value As String)
         ' Do nothing
      End Set
   End Property

   Public Overrides Property NewGenerator() As Boolean
      Get
         Return True
      End Get
      Set(ByVal value As Boolean)
         ' Do nothing
      End Set
   End Property

   Public Overrides Property FullResourceName() As String
      Get
         Return "eFAACTNavigator.eF1011.rpt"
      End Get
      Set(ByVal value As String)
         ' Do nothing
      End Set
   End Property

   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property ReportHeaderSection2() As CrystalDecisions.CrystalReports.Engine.Section
      Get
        Return ReportDefinition.Sections(0)
      End Get
   End Property
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property ReportHeaderSection1() As CrystalDecisions.CrystalReports.Engine.Section
      Get
        Return ReportDefinition.Sections(1)
      End Get
   End Property
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property PageHeaderSection1() As CrystalDecisions.CrystalReports.Engine.Section
      Get
        Return ReportDefinition.Sections(2)
      End Get
   End Property
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property GroupHeaderSection1() As CrystalDecisions.CrystalReports.Engine.Section
      Get
        Return ReportDefinition.Sections(3)
      End Get
   End Property
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property GroupHeaderSection2() As CrystalDecisions.CrystalReports.Engine.Section
      Get
        Return ReportDefinition.Sections(4)
      End Get
   End Property
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property GroupHeaderSection3() As CrystalDecisions.CrystalReports.Engine.Section
      Get
        Return ReportDefinition.Sections(5)
      End Get
   End Property
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property GroupHeaderSection5() As CrystalDecisions.CrystalReports.Engine.Section
      Get
        Return ReportDefinition.Sections(6)
      End Get
   End Property
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property GroupHeaderSection4() As CrystalDecisions.CrystalReports.Engine.Section
      Get
        Return ReportDefinition.Sections(7)
      End Get
   End Property
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property DetailSection1() As CrystalDecisions.CrystalReports.Engine.Section
      Get
        Return ReportDefinition.Sections(8)
      End Get
   End Property
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property GroupFooterSection4() As CrystalDecisions.CrystalReports.Engine.Section
      Get
        Return ReportDefinition.Sections(9)
      End Get
   End Property
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property GroupFooterSection5() As CrystalDecisions.CrystalReports.Engine.Section
      Get
        Return ReportDefinition.Sections(10)
      End Get
   End Property
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property GroupFooterSection3() As CrystalDecisions.CrystalReports.Engine.Section
      Get
        Return ReportDefinition.Sections(11)
      End Get
   End Property
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property GroupFooterSection2() As CrystalDecisions.CrystalReports.Engine.Section
      Get
        Return ReportDefinition.Sections(12)
      End Get
   End Property
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property GroupFooterSection1() As CrystalDecisions.CrystalReports.Engine.Section
      Get
        Return ReportDefinition.Sections(13)
      End Get
   End Property
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property ReportFooterSection1() As CrystalDecisions.CrystalReports.Engine.Section
      Get
        Return ReportDefinition.Sections(14)
      End Get
   End Property
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property PageFooterSection1() As CrystalDecisions.CrystalReports.Engine.Section
      Get
        Return ReportDefinition.Sections(15)
      End Get
   End Property
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property Parameter_Session_Start_Date() As CrystalDecisions.Shared.IParameterField
      Get
        Return DataDefinition.ParameterFields(0)
      End Get
    End Property
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property Parameter_Session_End_Date() As CrystalDecisions.Shared.IParameterField
      Get
        Return DataDefinition.ParameterFields(1)
      End Get
    End Property
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property Parameter_1011_Report_Sort_Order() As CrystalDecisions.Shared.IParameterField
      Get
        Return DataDefinition.ParameterFields(2)
      End Get
    End Property
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property Parameter_AdjustmentInd() As CrystalDecisions.Shared.IParameterField
      Get
        Return DataDefinition.ParameterFields(3)
      End Get
    End Property
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property Parameter_Contracts() As CrystalDecisions.Shared.IParameterField
      Get
        Return DataDefinition.ParameterFields(4)
      End Get
    End Property
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property Parameter_Contract_Status() As CrystalDecisions.Shared.IParameterField
      Get
        Return DataDefinition.ParameterFields(5)
      End Get
    End Property
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property Parameter_UserName() As CrystalDecisions.Shared.IParameterField
      Get
        Return DataDefinition.ParameterFields(6)
      End Get
    End Property
End Class

<ToolboxBitmapAttribute(GetType(CrystalDecisions.Shared.ExportOptions), "report.bmp")> _
Public Class CachedeF1011
   Inherits Component
   Implements ICachedReport

   Public Sub New()
   End Sub

   Public Overridable Property IsCacheable() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.IsCacheable
      Get
        Return True
      End Get
      Set(ByVal value As Boolean)
        ' Do nothing
      End Set
    End Property

   Public Overridable Property ShareDBLogonInfo() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.ShareDBLogonInfo
      Get
        Return False
      End Get
      Set(ByVal value As Boolean)
        ' Do nothing
      End Set
    End Property

   Public Overridable Property CacheTimeOut() As System.TimeSpan Implements CrystalDecisions.ReportSource.ICachedReport.CacheTimeOut
      Get
        Return CachedReportConstants.DEFAULT_TIMEOUT
      End Get
      Set(ByVal value As System.TimeSpan)
        ' Do nothing
      End Set
    End Property

   Public Overridable Function CreateReport() As ReportDocument Implements CrystalDecisions.ReportSource.ICachedReport.CreateReport
      Dim report As New eF1011
      report.Site = Me.Site
      Return report
   End Function

   Public Overridable Function GetCustomizedCacheKey(ByVal request As RequestContext) As String Implements CrystalDecisions.ReportSource.ICachedReport.GetCustomizedCacheKey
      Dim key As String = Nothing
      Return key
   End Function
End Class
