' Defines a typed Crystal Reports class for the eF1100 layout, which CachedeF1100 instantiates. It
' names the embedded .rpt resource to load, then exposes that report's sections and parameter
' fields as named properties. Every accessor looks up ReportDefinition.Sections or
' DataDefinition.ParameterFields by position. The property names therefore hold only while the
' .rpt keeps that same ordering.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.ComponentModel

Public Class eF1100
	Inherits ReportClass

	''' <summary>
	''' Assignments are ignored, so the short resource name stays fixed at eF1100.rpt.
	''' </summary>
	Public Overrides Property ResourceName() As String
		Get
			Return "eF1100.rpt"
		End Get
		Set(ByVal value As String)
			' Do nothing
		End Set
	End Property

	''' <summary>
	''' The setter does nothing, so this override always reports True.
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
	''' This is the namespace-qualified form of ResourceName, and like the other overrides it
	''' ignores assignment.
	''' </summary>
	Public Overrides Property FullResourceName() As String
		Get
			Return "eFAACTNavigator.eF1100.rpt"
		End Get
		Set(ByVal value As String)
			' Do nothing
		End Set
	End Property

	''' <summary>
	''' Hidden from the property grid and from designer code serialization, because the section is
	''' read from the loaded report rather than stored here.
	''' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property ReportHeaderSection2() As Section
		Get
			' The indexes follow the order these properties encode: 0 report header, 1 page
			' header, 2 to 4 group headers, 5 detail, 6 to 9 group footers, 10 report footer, 11
			' page footer.
			Return Me.ReportDefinition.Sections(0)
		End Get
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property PageHeaderSection1() As Section
		Get
			Return Me.ReportDefinition.Sections(1)
		End Get
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property GroupHeaderSection1() As Section
		Get
			Return Me.ReportDefinition.Sections(2)
		End Get
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property GroupHeaderSection2() As Section
		Get
			Return Me.ReportDefinition.Sections(3)
		End Get
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property GroupHeaderSection3() As Section
		Get
			Return Me.ReportDefinition.Sections(4)
		End Get
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property DetailSection1() As Section
		Get
			Return Me.ReportDefinition.Sections(5)
		End Get
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property GroupFooterSection3() As Section
		Get
			' Group footers run innermost first: footer 3 is at index 6, then footer 2 at 7 and
			' footer 1 at 8, mirroring headers 1 to 3 at indexes 2 to 4.
			Return Me.ReportDefinition.Sections(6)
		End Get
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property GroupFooterSection2() As Section
		Get
			Return Me.ReportDefinition.Sections(7)
		End Get
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property GroupFooterSection1() As Section
		Get
			Return Me.ReportDefinition.Sections(8)
		End Get
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property GroupFooterSection6() As Section
		Get
			Return Me.ReportDefinition.Sections(9)
		End Get
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property ReportFooterSection1() As Section
		Get
			' The report footer comes before the page footer in the collection. This is the
			' reverse of the headers, where the report header at 0 precedes the page header at 1.
			Return Me.ReportDefinition.Sections(10)
		End Get
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property PageFooterSection1() As Section
		Get
			Return Me.ReportDefinition.Sections(11)
		End Get
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property Parameter_Session_End_Date() As IParameterField
		Get
			' Parameters are also positional, from 0 (session end date) through 4 (user name).
			' Adding or reordering parameters in the .rpt moves which field each property returns.
			Return Me.DataDefinition.ParameterFields(0)
		End Get
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property Parameter_1100_Report_Sort_Order() As IParameterField
		Get
			Return Me.DataDefinition.ParameterFields(1)
		End Get
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property Parameter_Contracts() As IParameterField
		Get
			Return Me.DataDefinition.ParameterFields(2)
		End Get
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property Parameter_Contract_Status() As IParameterField
		Get
			Return Me.DataDefinition.ParameterFields(3)
		End Get
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property Parameter_UserName() As IParameterField
		Get
			' Index 4 is the highest one used, so the .rpt needs at least five parameter fields
			' for every accessor here to resolve.
			Return Me.DataDefinition.ParameterFields(4)
		End Get
	End Property

End Class
