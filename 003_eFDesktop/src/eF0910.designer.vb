Imports System.ComponentModel

'''<summary>
'''The Report class.
'''</summary>
Public Class eF0910
    Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

#Region " CrystalReports Designer Generated Code "

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Property ResourceName() As String
        Get
            Return "eF0910.rpt"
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
            Return "eFAACTNavigator.eF0910.rpt"
        End Get
        Set(ByVal value As String)
            ' Do nothing
        End Set
    End Property

#End Region

#Region "Metadata"

    '''<summary>
    '''Gets a Section object.
    '''</summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ReportHeaderSection2() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return ReportDefinition.Sections(0)
        End Get
    End Property

    '''<summary>
    '''Gets a Section object.
    '''</summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ReportHeaderSection4() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return ReportDefinition.Sections(1)
        End Get
    End Property

    '''<summary>
    '''Gets a Section object.
    '''</summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property PageHeaderSection1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return ReportDefinition.Sections(2)
        End Get
    End Property

    '''<summary>
    '''Gets a Section object.
    '''</summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property DetailSection1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return ReportDefinition.Sections(3)
        End Get
    End Property

    '''<summary>
    '''Gets a Section object.
    '''</summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ReportFooterSection1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return ReportDefinition.Sections(4)
        End Get
    End Property

    '''<summary>
    '''Gets a Section object.
    '''</summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property PageFooterSection3() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return ReportDefinition.Sections(5)
        End Get
    End Property

    '''<summary>
    '''Gets a IParameterField object.
    '''</summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_SessType() As CrystalDecisions.Shared.IParameterField
        Get
            Return DataDefinition.ParameterFields(0)
        End Get
    End Property

    '''<summary>
    '''Gets a IParameterField object.
    '''</summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_SessStart() As CrystalDecisions.Shared.IParameterField
        Get
            Return DataDefinition.ParameterFields(1)
        End Get
    End Property

    '''<summary>
    '''Gets a IParameterField object.
    '''</summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_SessEnd() As CrystalDecisions.Shared.IParameterField
        Get
            Return DataDefinition.ParameterFields(2)
        End Get
    End Property

    '''<summary>
    '''Gets a IParameterField object.
    '''</summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_UserName() As CrystalDecisions.Shared.IParameterField
        Get
            Return DataDefinition.ParameterFields(3)
        End Get
    End Property

#End Region

End Class
