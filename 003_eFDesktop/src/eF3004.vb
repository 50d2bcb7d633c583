' Exposes the embedded eF3004.rpt as a typed ReportClass with twelve section accessors and three
' parameter accessors. Each accessor is resolved by its position in ReportDefinition.Sections or
' DataDefinition.ParameterFields, not by name. CachedeF3004.CreateReport instantiates it and
' copies in its component Site. The resource names are fixed by the getters and assignments are
' discarded, so every instance points at the same embedded file.
Imports System.ComponentModel
Imports CrystalDecisions
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Public Class eF3004
    Inherits ReportClass

    Public Overrides Property ResourceName() As String

        Get
            Return "eF3004.rpt"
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
    ''' The full resource path joins the root namespace to the file name, and both parts must stay
    ''' in step with how the .rpt is embedded if either is renamed.
    ''' </summary>
    Public Overrides Property FullResourceName() As String

        Get
            Return "eFAACTNavigator.eF3004.rpt"
        End Get

        Set
            ' Do nothing
        End Set

    End Property

    ''' <summary>
    ''' Browsable(False) and hidden serialization keep these accessors out of the designer's
    ''' property grid and generated code; each get indexes into ReportDefinition again rather than
    ''' storing a reference.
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

    ''' <summary>
    ''' The digit in a section name does not give its index. GroupHeaderSection3 is Sections(3), and
    ''' GroupFooterSection2, further down, is Sections(8), so the mapping follows the order in which
    ''' the report lays out its sections.
    ''' </summary>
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

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property GroupFooterSection1() As Section
        Get
            Return ReportDefinition.Sections(5)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property GroupFooterSection5() As Section
        Get
            Return ReportDefinition.Sections(6)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property GroupFooterSection6() As Section
        Get
            Return ReportDefinition.Sections(7)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property GroupFooterSection2() As Section
        Get
            Return ReportDefinition.Sections(8)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property GroupFooterSection3() As Section
        Get
            Return ReportDefinition.Sections(9)
        End Get
    End Property

    ''' <summary>
    ''' ReportFooterSection1 at index 10 comes before PageFooterSection1 at 11, and a group added to
    ''' the .rpt would push both up by one.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property ReportFooterSection1() As Section
        Get
            Return ReportDefinition.Sections(10)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property PageFooterSection1() As Section
        Get
            Return ReportDefinition.Sections(11)
        End Get
    End Property

    ''' <summary>
    ''' Parameters are fetched by position as well: 0 is the session start date, 1 the end date and
    ''' 2 the user name. Callers that set values through these names depend on that parameter order
    ''' in the .rpt staying as it is.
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
