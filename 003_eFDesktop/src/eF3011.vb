' Ties the embedded eF3011.rpt definition to a typed ReportClass and exposes its sections and
' parameter fields as named properties. Each property is a fixed positional lookup into
' ReportDefinition.Sections or DataDefinition.ParameterFields. Those indexes therefore have to
' follow the order stored in the .rpt file. CachedeF3011 creates instances of this class through
' its CreateReport.
Imports System.ComponentModel
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Public Class eF3011
    Inherits ReportClass

    ''' <summary>
    ''' Nothing is set here; the report definition comes from the resource name properties below.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' File name of the embedded report. The setter discards assignments, so the name cannot be
    ''' redirected at run time.
    ''' </summary>
    Public Overrides Property ResourceName() As String
        Get
            Return "eF3011.rpt"
        End Get
        Set
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Overrides the base flag with a constant True; assignments are ignored.
    ''' </summary>
    Public Overrides Property NewGenerator() As Boolean
        Get
            Return True
        End Get
        Set
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Namespace-qualified resource name. It must match the name under which eF3011.rpt is embedded
    ''' in the assembly for the definition to load.
    ''' </summary>
    Public Overrides Property FullResourceName() As String
        Get
            Return "eFAACTNavigator.eF3011.rpt"
        End Get
        Set
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' The section properties look up ReportDefinition.Sections by position, 0 through 10 here, so
    ''' eleven sections are expected. Browsable(False) hides these properties from the property
    ''' grid, and Hidden keeps the designer from writing them into generated code.
    ''' </summary>
    <Browsable(False), _
        DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ReportHeaderSection3() As Section
        Get
            Return Me.ReportDefinition.Sections(0)
        End Get
    End Property

    <Browsable(False), _
        DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property PageHeaderSection1() As Section
        Get
            Return Me.ReportDefinition.Sections(1)
        End Get
    End Property

    ''' <summary>
    ''' The header names at indexes 2 to 4 run 4, 2, 3, while the footers at 6 to 8 run 3, 2, 1. For
    ''' example, GroupHeaderSection4 is index 2 but there is no GroupFooterSection4.
    ''' </summary>
    <Browsable(False), _
        DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property GroupHeaderSection4() As Section
        Get
            Return Me.ReportDefinition.Sections(2)
        End Get
    End Property

    <Browsable(False), _
        DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property GroupHeaderSection2() As Section
        Get
            Return Me.ReportDefinition.Sections(3)
        End Get
    End Property

    <Browsable(False), _
        DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property GroupHeaderSection3() As Section
        Get
            Return Me.ReportDefinition.Sections(4)
        End Get
    End Property

    <Browsable(False), _
        DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property DetailSection1() As Section
        Get
            Return Me.ReportDefinition.Sections(5)
        End Get
    End Property

    <Browsable(False), _
        DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property GroupFooterSection3() As Section
        Get
            Return Me.ReportDefinition.Sections(6)
        End Get
    End Property

    <Browsable(False), _
        DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property GroupFooterSection2() As Section
        Get
            Return Me.ReportDefinition.Sections(7)
        End Get
    End Property

    <Browsable(False), _
        DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property GroupFooterSection1() As Section
        Get
            Return Me.ReportDefinition.Sections(8)
        End Get
    End Property

    <Browsable(False), _
        DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ReportFooterSection1() As Section
        Get
            Return Me.ReportDefinition.Sections(9)
        End Get
    End Property

    <Browsable(False), _
        DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property PageFooterSection1() As Section
        Get
            ' This is the highest index, so the lookup fails if the loaded definition has fewer
            ' than eleven sections.
            Return Me.ReportDefinition.Sections(10)
        End Get
    End Property

    ''' <summary>
    ''' This report has four parameters, in a different order from its neighbours: user name is 0,
    ''' end date is 1, session start date is 2 and the last is 3. Code shared with the other reports
    ''' cannot reuse their indexes here.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_UserName() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(0)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_End_Date() As CrystalDecisions.Shared.IParameterField
        Get
            ' This one is named Parameter_End_Date, not Parameter_Session_End_Date, so code that
            ' works through the other reports' property names will not find it.
            Return Me.DataDefinition.ParameterFields(1)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_Session_Start_Date() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(2)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_My_Parameter() As CrystalDecisions.Shared.IParameterField
        Get
            ' Index 3 exists only in this report's parameter list; the other report classes stop
            ' at 2.
            Return Me.DataDefinition.ParameterFields(3)
        End Get
    End Property

End Class
