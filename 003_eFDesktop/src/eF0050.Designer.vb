Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports System
Imports System.ComponentModel

Public Class eF0050
    Inherits ReportClass
	
	Public Sub New()
		MyBase.New()
	End Sub
	
	Public Overrides Property ResourceName() As String
		Get
			Return "eF0050.rpt"
		End Get
		Set
			'Do nothing
		End Set
	End Property
	
	Public Overrides Property NewGenerator() As Boolean
		Get
			Return true
		End Get
		Set
			'Do nothing
		End Set
	End Property
	
	Public Overrides Property FullResourceName() As String
		Get
			Return "eFAACTNavigator.eF0050.rpt"
		End Get
		Set
			'Do nothing
		End Set
	End Property
	
	<Browsable(false),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property ReportHeaderSection2() As Section
		Get
			Return Me.ReportDefinition.Sections(0)
		End Get
	End Property
	
	<Browsable(false),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property ReportHeaderSection4() As Section
		Get
			Return Me.ReportDefinition.Sections(1)
		End Get
	End Property
	
	<Browsable(false),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property PageHeaderSection1() As Section
		Get
			Return Me.ReportDefinition.Sections(2)
		End Get
	End Property
	
	<Browsable(false),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection1() As Section
		Get
			Return Me.ReportDefinition.Sections(3)
		End Get
	End Property
	
	<Browsable(false),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection2() As Section
		Get
			Return Me.ReportDefinition.Sections(4)
		End Get
	End Property
	
	<Browsable(false),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection3() As Section
		Get
			Return Me.ReportDefinition.Sections(5)
		End Get
	End Property
	
	<Browsable(false),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property DetailSection1() As Section
		Get
			Return Me.ReportDefinition.Sections(6)
		End Get
	End Property
	
	<Browsable(false),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupFooterSection3() As Section
		Get
			Return Me.ReportDefinition.Sections(7)
		End Get
	End Property
	
	<Browsable(false),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupFooterSection2() As Section
		Get
			Return Me.ReportDefinition.Sections(8)
		End Get
	End Property
	
	<Browsable(false),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupFooterSection1() As Section
		Get
			Return Me.ReportDefinition.Sections(9)
		End Get
	End Property
	
	<Browsable(false),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property ReportFooterSection1() As Section
		Get
			Return Me.ReportDefinition.Sections(10)
		End Get
	End Property
	
	<Browsable(false),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property PageFooterSection1() As Section
		Get
			Return Me.ReportDefinition.Sections(11)
		End Get
	End Property
	
	<Browsable(false),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property Parameter_0050_Service_Item_Status() As IParameterField
		Get
			Return Me.DataDefinition.ParameterFields(0)
		End Get
	End Property
	
	<Browsable(false),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property Parameter_Display_Account_Information() As IParameterField
		Get
			Return Me.DataDefinition.ParameterFields(1)
		End Get
	End Property
	
	<Browsable(false),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property Parameter_Display_Service_Item_Price() As IParameterField
		Get
			Return Me.DataDefinition.ParameterFields(2)
		End Get
	End Property
	
	<Browsable(false),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property Parameter_UserName() As IParameterField
		Get
			Return Me.DataDefinition.ParameterFields(3)
		End Get
	End Property
End Class
