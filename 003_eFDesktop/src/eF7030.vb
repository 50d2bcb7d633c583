''' <summary>
''' Typed wrapper for a single Crystal Reports definition, created by CachedeF7030.CreateReport and
''' handed to the report cache. The base ReportClass loads the report layout using the fixed
''' ResourceName and FullResourceName, and every setter here ignores the value assigned. The section
''' and parameter accessors just index into the loaded ReportDefinition and DataDefinition by
''' position. Those positions are tied to the order inside eF7030.rpt, so reordering sections or
''' parameters there changes what each accessor returns without any compile error.
''' </summary>
Public Class eF7030
    Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The getter always returns the same file name, and the empty setter discards any assignment,
    ''' so callers cannot point this class at another definition.
    ''' </summary>
    Public Overrides Property ResourceName() As String
        Get
            Return "eF7030.rpt"
        End Get
        Set(ByVal value As String)
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Returns True whatever is assigned.
    ''' </summary>
    Public Overrides Property NewGenerator As Boolean
        Get
            Return True
        End Get
        Set(value As Boolean)
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' This namespace-qualified name must match the name under which the .rpt is embedded in the
    ''' assembly. Renaming the root namespace or moving the file changes that embedded name, and
    ''' this string would no longer match.
    ''' </summary>
    Public Overrides Property FullResourceName() As String
        Get
            Return "eFAACTNavigator.eF7030.rpt"
        End Get
        Set(value As String)
            ' Do nothing
        End Set
    End Property


    ''' <summary>
    ''' All the section accessors are hidden from the property grid and from designer serialization,
    ''' so they are never written into generated designer code. Each one returns
    ''' ReportDefinition.Sections at a zero-based index, so this one returns the first section.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ReportHeaderSection1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(0)
        End Get
    End Property


    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property PageHeaderSection1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(1)
        End Get
    End Property


    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property DetailSection1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(2)
        End Get
    End Property


    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ReportFooterSection1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(3)
        End Get
    End Property


    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property PageFooterSection1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(4)
        End Get
    End Property


    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility( _
            System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_Start_Date() _
            As CrystalDecisions.Shared.IParameterField
        Get
            ' Parameters are read by zero-based position in DataDefinition.ParameterFields.
            ' Start_Date is 0 and End_Date is 1, and this continues up to UserName at 5, so the
            ' report is expected to define at least six parameters in this order.
            Return Me.DataDefinition.ParameterFields(0)
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility( _
            System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_End_Date() _
            As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(1)
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility( _
            System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_ContractTask___ContractDesc() _
            As CrystalDecisions.Shared.IParameterField
        Get
            ' The triple underscore in these names stands in for a separator in the report's
            ' parameter name, but only the index decides which field is returned.
            Return Me.DataDefinition.ParameterFields(2)
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility( _
            System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_ContractTask___TaskName() _
            As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(3)
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility( _
            System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_TimeCard_User() _
            As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(4)
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility( _
            System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_UserName() _
            As CrystalDecisions.Shared.IParameterField
        Get
            ' This is the last accessor. If a parameter is added before this one in the .rpt,
            ' index 5 will no longer return the user name field.
            Return Me.DataDefinition.ParameterFields(5)
        End Get
    End Property

End Class
