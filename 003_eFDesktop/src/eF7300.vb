' Wraps the embedded Crystal Reports template eF7300.rpt in a typed ReportClass, so callers can
' reach its sections and parameter fields by name instead of by index, and supplies four
' ICachedReport components that each build a fresh report object on request. Every section and
' parameter property indexes ReportDefinition.Sections or DataDefinition.ParameterFields at a
' fixed position, so those properties stay correct only while the .rpt keeps the same section
' layout and parameter order. The four cached components differ only in which report class
' CreateReport instantiates. Each passes its own Site to the new report and otherwise returns
' constant cache settings that ignore assignment.
Imports System.ComponentModel

''' <summary>
''' The resource overrides below have empty setters, so the template this class loads can't be
''' redirected at runtime by assigning to them; changing it means editing the literals.
''' </summary>
Public Class eF7300
    Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

    ''' <summary>
    ''' Does nothing beyond the base constructor; the template to load is named by the resource
    ''' overrides that follow, not by any argument here.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Short name of the embedded template. Because the setter discards its value, reading this
    ''' after an assignment still gives eF7300.rpt.
    ''' </summary>
    Public Overrides Property ResourceName() As String
        Get
            Return "eF7300.rpt"
        End Get
        Set(ByVal value As String)
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Always reports True; as with the other overrides, an assigned value is dropped.
    ''' </summary>
    Public Overrides Property NewGenerator() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Qualified resource name used to find the embedded template. Renaming the .rpt file or the
    ''' resource's namespace prefix requires editing this literal, since nothing derives it from the
    ''' class or project.
    ''' </summary>
    Public Overrides Property FullResourceName() As String
        Get
            Return "eFAACTNavigator.eF7300.rpt"
        End Get
        Set(ByVal value As String)
            ' Do nothing
        End Set
    End Property


    ''' <summary>
    ''' The two attributes hide this property from the designer's property grid and keep designer
    ''' code from serializing it. Index 0 is the report header, the first entry in the Sections
    ''' collection.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ReportHeaderSection1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(0)
        End Get
    End Property
    ''' <summary>
    ''' Page headers occupy the next two positions: this one at index 1 and PageHeaderSection2 at
    ''' index 2.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property PageHeaderSection1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(1)
        End Get
    End Property
    <Browsable(False)> _
    <DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property PageHeaderSection2() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(2)
        End Get
    End Property
    ''' <summary>
    ''' Group headers 1 to 4 sit at indexes 3 to 6 in ascending order, so GroupHeaderSection1 is
    ''' index 3 and GroupHeaderSection4 is index 6.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property GroupHeaderSection1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(3)
        End Get
    End Property
    <Browsable(False)> _
    <DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property GroupHeaderSection2() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(4)
        End Get
    End Property
    <Browsable(False)> _
    <DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property GroupHeaderSection3() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(5)
        End Get
    End Property
    <Browsable(False)> _
    <DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property GroupHeaderSection4() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(6)
        End Get
    End Property
    ''' <summary>
    ''' The only detail section exposed. It sits at index 7, between the last group header (6) and
    ''' the first group footer (8).
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property DetailSection2() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(7)
        End Get
    End Property
    ''' <summary>
    ''' Group footers run in reverse: footer 4 is at index 8 and footer 1 at index 11. Each header
    ''' and footer pair therefore brackets the detail symmetrically. Header 4 at 6 and footer 4 at 8
    ''' sit directly on either side of detail at 7, and header 1 at 3 matches footer 1 at 11.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property GroupFooterSection4() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(8)
        End Get
    End Property
    <Browsable(False)> _
    <DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property GroupFooterSection3() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(9)
        End Get
    End Property
    <Browsable(False)> _
    <DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property GroupFooterSection2() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(10)
        End Get
    End Property
    <Browsable(False)> _
    <DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property GroupFooterSection1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(11)
        End Get
    End Property
    ''' <summary>
    ''' In this collection the report footer comes before the page footer, so index 12 is the report
    ''' footer and the final index, 13, belongs to PageFooterSection1.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ReportFooterSection1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(12)
        End Get
    End Property
    <Browsable(False)> _
    <DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property PageFooterSection1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(13)
        End Get
    End Property
    ''' <summary>
    ''' Parameters are also fetched by position, 0 through 6, starting with the start date here. If
    ''' the .rpt reorders its parameters, these properties silently return a different parameter. If
    ''' one is removed, the highest indexes no longer exist.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_Start_Date() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(0)
        End Get
    End Property
    ''' <summary>
    ''' Index 1, directly after the start date at index 0.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_End_Date() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(1)
        End Get
    End Property
    ''' <summary>
    ''' Index 2 in the parameter collection.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_Show_Hours_on_Doc() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(2)
        End Get
    End Property
    ''' <summary>
    ''' Index 3 in the parameter collection.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_UserName() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(3)
        End Get
    End Property
    ''' <summary>
    ''' Index 4 in the parameter collection.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_ContractStatus() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(4)
        End Get
    End Property
    ''' <summary>
    ''' Index 5 in the parameter collection.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_Contracts() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(5)
        End Get
    End Property
    ''' <summary>
    ''' Index 6, the last position these properties read. It is the first to go out of range if the
    ''' report defines fewer parameters.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_PCN() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(6)
        End Get
    End Property


End Class


''' <summary>
''' Component form of eF7300 for use with a report cache. Rather than holding a report, it answers
''' the ICachedReport questions with fixed values and builds a new eF7300 whenever CreateReport is
''' called.
''' </summary>
<ToolboxBitmapAttribute(GetType(CrystalDecisions.Shared.ExportOptions), "report.bmp")> Public Class CachedeF7300
    Inherits Component
    Implements CrystalDecisions.ReportSource.ICachedReport

    ''' <summary>
    ''' DebuggerHidden on this and the members below keeps the debugger from stepping into them.
    ''' </summary>
    <System.Diagnostics.DebuggerHidden()> Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Always True, so reports from this component are offered for caching. The setter is empty; a
    ''' subclass can change this only by overriding.
    ''' </summary>
    <System.Diagnostics.DebuggerHidden()> Public Overridable Property IsCacheable() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.IsCacheable
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
            ' do nothing
        End Set
    End Property

    ''' <summary>
    ''' Always False regardless of assignment, so cached reports from here are declared not to share
    ''' database logon information.
    ''' </summary>
    <System.Diagnostics.DebuggerHidden()> Public Overridable Property ShareDBLogonInfo() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.ShareDBLogonInfo
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
            ' do nothing
        End Set
    End Property

    ''' <summary>
    ''' Uses the library's default timeout constant rather than a value of its own; assignments are
    ''' ignored.
    ''' </summary>
    <System.Diagnostics.DebuggerHidden()> Public Overridable Property CacheTimeOut() As TimeSpan Implements CrystalDecisions.ReportSource.ICachedReport.CacheTimeOut
        Get
            Return CrystalDecisions.ReportSource.CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set(ByVal Value As TimeSpan)
            ' do nothing
        End Set
    End Property

    ''' <summary>
    ''' Builds a brand-new report on every call, so no instance is reused here; any reuse is up to
    ''' the caller's cache.
    ''' </summary>
    <System.Diagnostics.DebuggerHidden()> Public Overridable Function CreateReport() As CrystalDecisions.CrystalReports.Engine.ReportDocument Implements CrystalDecisions.ReportSource.ICachedReport.CreateReport
        Dim rpt As New eFDesktop.eF7300
        ' Copies this component's Site onto the report so both share the same container context.
        ' An unsited component passes Nothing.
        rpt.Site = Site
        Return rpt
    End Function

    ''' <summary>
    ''' The request argument is not consulted, so every request maps to the same key choice.
    ''' </summary>
    <System.Diagnostics.DebuggerHidden()> Public Overridable Function GetCustomizedCacheKey(ByVal request As CrystalDecisions.Shared.RequestContext) As String Implements CrystalDecisions.ReportSource.ICachedReport.GetCustomizedCacheKey
        Dim key As String = Nothing

        '
        ' Returning Nothing results in the default cache key being used.
        '
        Return key
    End Function


End Class

''' <summary>
''' Same fixed cache settings as CachedeF7300; only the report class that CreateReport constructs
''' differs.
''' </summary>
<ToolboxBitmapAttribute(GetType(CrystalDecisions.Shared.ExportOptions), "report.bmp")> Public Class CachedeF7350
    Inherits Component
    Implements CrystalDecisions.ReportSource.ICachedReport

    ''' <summary>
    ''' DebuggerHidden keeps the debugger from stepping into this constructor and the members below.
    ''' </summary>
    <System.Diagnostics.DebuggerHidden()> Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Always True; the empty setter means caching can't be switched off by assignment.
    ''' </summary>
    <System.Diagnostics.DebuggerHidden()> Public Overridable Property IsCacheable() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.IsCacheable
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
            ' do nothing
        End Set
    End Property

    ''' <summary>
    ''' Always False regardless of assignment.
    ''' </summary>
    <System.Diagnostics.DebuggerHidden()> Public Overridable Property ShareDBLogonInfo() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.ShareDBLogonInfo
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
            ' do nothing
        End Set
    End Property

    ''' <summary>
    ''' Library default timeout; assigned values are discarded.
    ''' </summary>
    <System.Diagnostics.DebuggerHidden()> Public Overridable Property CacheTimeOut() As TimeSpan Implements CrystalDecisions.ReportSource.ICachedReport.CacheTimeOut
        Get
            Return CrystalDecisions.ReportSource.CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set(ByVal Value As TimeSpan)
            ' do nothing
        End Set
    End Property

    ''' <summary>
    ''' Builds a new eF7350 per call and hands it this component's Site, which is Nothing when the
    ''' component isn't sited.
    ''' </summary>
    <System.Diagnostics.DebuggerHidden()> Public Overridable Function CreateReport() As CrystalDecisions.CrystalReports.Engine.ReportDocument Implements CrystalDecisions.ReportSource.ICachedReport.CreateReport
        Dim rpt As New eFDesktop.eF7350
        rpt.Site = Site
        Return rpt
    End Function

    ''' <summary>
    ''' Ignores the request, so the key choice is the same for every call.
    ''' </summary>
    <System.Diagnostics.DebuggerHidden()> Public Overridable Function GetCustomizedCacheKey(ByVal request As CrystalDecisions.Shared.RequestContext) As String Implements CrystalDecisions.ReportSource.ICachedReport.GetCustomizedCacheKey
        Dim key As String = Nothing

        '
        ' Returning Nothing results in the default cache key being used.
        '
        Return key
    End Function


End Class

''' <summary>
''' Same fixed cache settings as the other cached components; CreateReport builds an eF7500.
''' </summary>
<ToolboxBitmapAttribute(GetType(CrystalDecisions.Shared.ExportOptions), "report.bmp")> Public Class CachedeF7500
    Inherits Component
    Implements CrystalDecisions.ReportSource.ICachedReport

    ''' <summary>
    ''' DebuggerHidden keeps the debugger from stepping into this constructor and the members below.
    ''' </summary>
    <System.Diagnostics.DebuggerHidden()> Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Always True; assignment has no effect.
    ''' </summary>
    <System.Diagnostics.DebuggerHidden()> Public Overridable Property IsCacheable() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.IsCacheable
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
            ' do nothing
        End Set
    End Property

    ''' <summary>
    ''' Always False; assignment has no effect.
    ''' </summary>
    <System.Diagnostics.DebuggerHidden()> Public Overridable Property ShareDBLogonInfo() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.ShareDBLogonInfo
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
            ' do nothing
        End Set
    End Property

    ''' <summary>
    ''' Library default timeout; the setter is empty.
    ''' </summary>
    <System.Diagnostics.DebuggerHidden()> Public Overridable Property CacheTimeOut() As TimeSpan Implements CrystalDecisions.ReportSource.ICachedReport.CacheTimeOut
        Get
            Return CrystalDecisions.ReportSource.CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set(ByVal Value As TimeSpan)
            ' do nothing
        End Set
    End Property

    ''' <summary>
    ''' Returns a fresh eF7500 on each call, sited like this component.
    ''' </summary>
    <System.Diagnostics.DebuggerHidden()> Public Overridable Function CreateReport() As CrystalDecisions.CrystalReports.Engine.ReportDocument Implements CrystalDecisions.ReportSource.ICachedReport.CreateReport
        Dim rpt As New eFDesktop.eF7500
        rpt.Site = Site
        Return rpt
    End Function

    ''' <summary>
    ''' Ignores the request argument, so the key choice never varies.
    ''' </summary>
    <System.Diagnostics.DebuggerHidden()> Public Overridable Function GetCustomizedCacheKey(ByVal request As CrystalDecisions.Shared.RequestContext) As String Implements CrystalDecisions.ReportSource.ICachedReport.GetCustomizedCacheKey
        Dim key As String = Nothing

        '
        ' Returning Nothing results in the default cache key being used.
        '
        Return key
    End Function


End Class

''' <summary>
''' Same fixed cache settings as the other cached components; CreateReport builds an eF7520.
''' </summary>
<ToolboxBitmapAttribute(GetType(CrystalDecisions.Shared.ExportOptions), "report.bmp")> Public Class CachedeF7520
    Inherits Component
    Implements CrystalDecisions.ReportSource.ICachedReport

    ''' <summary>
    ''' DebuggerHidden keeps the debugger from stepping into this constructor and the members below.
    ''' </summary>
    <System.Diagnostics.DebuggerHidden()> Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Always True; assignment has no effect.
    ''' </summary>
    <System.Diagnostics.DebuggerHidden()> Public Overridable Property IsCacheable() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.IsCacheable
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
            ' do nothing
        End Set
    End Property

    ''' <summary>
    ''' Always False; assignment has no effect.
    ''' </summary>
    <System.Diagnostics.DebuggerHidden()> Public Overridable Property ShareDBLogonInfo() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.ShareDBLogonInfo
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
            ' do nothing
        End Set
    End Property

    ''' <summary>
    ''' Library default timeout; the setter is empty.
    ''' </summary>
    <System.Diagnostics.DebuggerHidden()> Public Overridable Property CacheTimeOut() As TimeSpan Implements CrystalDecisions.ReportSource.ICachedReport.CacheTimeOut
        Get
            Return CrystalDecisions.ReportSource.CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set(ByVal Value As TimeSpan)
            ' do nothing
        End Set
    End Property

    ''' <summary>
    ''' Returns a fresh eF7520 on each call. The Site copy means an unsited component yields a
    ''' report with Site set to Nothing.
    ''' </summary>
    <System.Diagnostics.DebuggerHidden()> Public Overridable Function CreateReport() As CrystalDecisions.CrystalReports.Engine.ReportDocument Implements CrystalDecisions.ReportSource.ICachedReport.CreateReport
        Dim rpt As New eFDesktop.eF7520
        rpt.Site = Site
        Return rpt
    End Function

    ''' <summary>
    ''' Ignores the request argument, so the key choice is the same for every call.
    ''' </summary>
    <System.Diagnostics.DebuggerHidden()> Public Overridable Function GetCustomizedCacheKey(ByVal request As CrystalDecisions.Shared.RequestContext) As String Implements CrystalDecisions.ReportSource.ICachedReport.GetCustomizedCacheKey
        Dim key As String = Nothing

        '
        ' Returning Nothing results in the default cache key being used.
        '
        Return key
    End Function


End Class
