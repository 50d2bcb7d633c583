' Ties the embedded eF3010.rpt definition to a typed ReportClass and exposes its sections and
' parameter fields as named properties. Each property is a fixed positional lookup into
' ReportDefinition.Sections or DataDefinition.ParameterFields. Those indexes therefore have to
' follow the order stored in the .rpt file. CachedeF3010 creates instances of this class through
' its CreateReport.
Imports System.ComponentModel
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Public Class eF3010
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
            Return "eF3010.rpt"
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
    ''' Namespace-qualified resource name. It must match the name under which eF3010.rpt is embedded
    ''' in the assembly for the definition to load.
    ''' </summary>
    Public Overrides Property FullResourceName() As String
        Get
            Return "eFAACTNavigator.eF3010.rpt"
        End Get
        Set
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Unlike the neighbouring reports, this definition has two report headers, at 0 and 1, so
    ''' every later index is one higher: twelve sections, 0 through 11. Browsable(False) hides these
    ''' properties from the property grid, and Hidden keeps the designer from writing them into
    ''' generated code.
    ''' </summary>
    <Browsable(False), _
        DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ReportHeaderSection2() As Section
        Get
            Return Me.ReportDefinition.Sections(0)
        End Get
    End Property

    <Browsable(False), _
        DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ReportHeaderSection4() As Section
        Get
            Return Me.ReportDefinition.Sections(1)
        End Get
    End Property

    <Browsable(False), _
        DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property PageHeaderSection1() As Section
        Get
            Return Me.ReportDefinition.Sections(2)
        End Get
    End Property

    ''' <summary>
    ''' The header names at indexes 3 to 5 run 1, 3, 4, while the footers at 7 to 9 run 4, 3, 1. For
    ''' example, GroupHeaderSection1 is index 3 but GroupFooterSection1 is index 9.
    ''' </summary>
    <Browsable(False), _
        DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property GroupHeaderSection1() As Section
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
    Public ReadOnly Property GroupHeaderSection4() As Section
        Get
            Return Me.ReportDefinition.Sections(5)
        End Get
    End Property

    <Browsable(False), _
        DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property DetailSection1() As Section
        Get
            ' Index 6 falls between the three header lookups and the three footer lookups.
            ' Inserting a section before it in the .rpt shifts every property from here on.
            Return Me.ReportDefinition.Sections(6)
        End Get
    End Property

    <Browsable(False), _
        DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property GroupFooterSection4() As Section
        Get
            Return Me.ReportDefinition.Sections(7)
        End Get
    End Property

    <Browsable(False), _
        DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property GroupFooterSection3() As Section
        Get
            Return Me.ReportDefinition.Sections(8)
        End Get
    End Property

    <Browsable(False), _
        DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property GroupFooterSection1() As Section
        Get
            Return Me.ReportDefinition.Sections(9)
        End Get
    End Property

    <Browsable(False), _
        DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ReportFooterSection1() As Section
        Get
            Return Me.ReportDefinition.Sections(10)
        End Get
    End Property

    <Browsable(False), _
        DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property PageFooterSection3() As Section
        Get
            ' This is the highest index, so the lookup fails if the loaded definition has fewer
            ' than twelve sections.
            Return Me.ReportDefinition.Sections(11)
        End Get
    End Property

    ''' <summary>
    ''' Parameters are also looked up by position: start date is 0, end date is 1 and user name is
    ''' 2. Code that sets values through these names relies on that order matching the parameter
    ''' list in the .rpt.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_Session_Start_Date() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(0)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_Session_End_Date() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(1)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_UserName() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(2)
        End Get
    End Property

End Class
