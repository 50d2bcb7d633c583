' Wraps the embedded eF3006.rpt as a ReportClass, created through CachedeF3006.CreateReport, and
' gives typed, index-based access to thirteen sections and three parameter fields. It has the
' widest layout of these reports: a second detail section at index 5 pushes every group footer and
' both page-level footers one place later than in eF3004. The three resource-related overrides
' return constants and ignore writes, so the embedded file the base class loads is fixed for this
' class.
Imports System.ComponentModel
Imports CrystalDecisions
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Public Class eF3006
    Inherits ReportClass

    Public Overrides Property ResourceName() As String

        Get
            Return "eF3006.rpt"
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
    ''' The file part must match ResourceName, and the prefix must match the namespace the .rpt is
    ''' embedded under.
    ''' </summary>
    Public Overrides Property FullResourceName() As String

        Get
            Return "eFAACTNavigator.eF3006.rpt"
        End Get

        Set
            ' Do nothing
        End Set

    End Property

    ''' <summary>
    ''' Each accessor is hidden from the designer and never serialized, and each get indexes into
    ''' ReportDefinition again instead of keeping a reference.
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
    ''' DetailSection2 is the extra section in this layout. Because it occupies index 5,
    ''' GroupFooterSection1 moves to 6, GroupFooterSection5 to 7 and so on, one higher than the same
    ''' names in eF3004.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property DetailSection2() As Section
        Get
            Return ReportDefinition.Sections(5)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property GroupFooterSection1() As Section
        Get
            Return ReportDefinition.Sections(6)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property GroupFooterSection5() As Section
        Get
            Return ReportDefinition.Sections(7)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property GroupFooterSection6() As Section
        Get
            Return ReportDefinition.Sections(8)
        End Get
    End Property

    ''' <summary>
    ''' Names and positions diverge here: GroupFooterSection2 is Sections(9) and GroupFooterSection3
    ''' is Sections(10), both coming after the footers numbered 5 and 6.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property GroupFooterSection2() As Section
        Get
            Return ReportDefinition.Sections(9)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property GroupFooterSection3() As Section
        Get
            Return ReportDefinition.Sections(10)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property ReportFooterSection1() As Section
        Get
            Return ReportDefinition.Sections(11)
        End Get
    End Property

    ''' <summary>
    ''' The page footer is the last section, at index 12. These accessors assume thirteen sections,
    ''' so any change to the .rpt's section count means rewriting the indexes.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property PageFooterSection1() As Section
        Get
            Return ReportDefinition.Sections(12)
        End Get
    End Property

    ''' <summary>
    ''' Parameters keep positions 0, 1 and 2 for start date, end date and user name. The extra
    ''' section does not affect them, because they come from DataDefinition rather than
    ''' ReportDefinition.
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
