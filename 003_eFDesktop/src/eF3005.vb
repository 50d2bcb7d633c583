' Typed wrapper over the embedded eF3005.rpt, built by CachedeF3005.CreateReport, that exposes
' nine sections and three parameters by fixed index. It shares section and parameter names with
' eF3004 but has no GroupFooterSection1, GroupFooterSection5 or GroupFooterSection2, so the same
' name resolves to a different index here. Resource names are hard-coded in the getters, and the
' setters discard their input.
Imports System.ComponentModel
Imports CrystalDecisions
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Public Class eF3005
    Inherits ReportClass

    Public Overrides Property ResourceName() As String

        Get
            Return "eF3005.rpt"
        End Get

        Set
            ' Do nothing
        End Set

    End Property

    Public Overrides Property NewGenerator() As Boolean

        Get
            Return True
        End Get

        Set
            ' Do nothing
        End Set

    End Property

    ''' <summary>
    ''' This must equal the manifest name of the embedded .rpt, namespace prefix included.
    ''' </summary>
    Public Overrides Property FullResourceName() As String

        Get
            Return "eFAACTNavigator.eF3005.rpt"
        End Get

        Set
            ' Do nothing
        End Set

    End Property

    ''' <summary>
    ''' Hidden from the property grid and from designer serialization; each get reads the section
    ''' from the report's current definition.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property ReportHeaderSection3() As Section
        Get
            Return ReportDefinition.Sections(0)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property PageHeaderSection1() As Section
        Get
            Return ReportDefinition.Sections(1)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property GroupHeaderSection1() As Section
        Get
            Return ReportDefinition.Sections(2)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property GroupHeaderSection3() As Section
        Get
            Return ReportDefinition.Sections(3)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property DetailSection1() As Section
        Get
            Return ReportDefinition.Sections(4)
        End Get
    End Property

    ''' <summary>
    ''' This shows the shifted mapping: GroupFooterSection6 is Sections(5) here but Sections(7) in
    ''' eF3004, so code shared between the two reports cannot assume one index per name.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property GroupFooterSection6() As Section
        Get
            Return ReportDefinition.Sections(5)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property GroupFooterSection3() As Section
        Get
            Return ReportDefinition.Sections(6)
        End Get
    End Property

    ''' <summary>
    ''' The two footers take the last indexes, 7 and 8, so any section inserted earlier in the .rpt
    ''' moves both of them.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property ReportFooterSection1() As Section
        Get
            Return ReportDefinition.Sections(7)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property PageFooterSection1() As Section
        Get
            Return ReportDefinition.Sections(8)
        End Get
    End Property

    ''' <summary>
    ''' Parameter indexes 0 to 2 match eF3004, so values set by position carry over between the two
    ''' reports.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Parameter_Session_Start_Date() As IParameterField
        Get
            Return DataDefinition.ParameterFields(0)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Parameter_Session_End_Date() As IParameterField
        Get
            Return DataDefinition.ParameterFields(1)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Parameter_UserName() As IParameterField
        Get
            Return DataDefinition.ParameterFields(2)
        End Get
    End Property
End Class
