' Wraps the embedded eF3003.rpt report definition as a ReportClass and gives typed access to its
' five sections by position. CachedeF3003.CreateReport constructs it and passes in its own Site.
' The three overridden properties return fixed values and ignore assignments, so the resource the
' base class loads cannot be redirected at run time.
Imports System.ComponentModel
Imports CrystalDecisions
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Public Class eF3003
    Inherits ReportClass

    Public Overrides Property ResourceName() As String
        Get
            Return "eF3003.rpt"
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

    Public Overrides Property FullResourceName() As String
        Get
            ' This must match the name under which the .rpt is embedded in the built assembly,
            ' including the namespace prefix, so renaming either one means updating this literal.
            Return "eFAACTNavigator.eF3003.rpt"
        End Get
        Set
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Section1 to Section5 map to indexes 0 to 4 in the definition's order, so adding or removing
    ''' a section in the .rpt shifts every later index.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Section1() As Section
        Get
            Return ReportDefinition.Sections(0)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Section2() As Section
        Get
            Return ReportDefinition.Sections(1)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Section3() As Section
        Get
            Return ReportDefinition.Sections(2)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Section4() As Section
        Get
            Return ReportDefinition.Sections(3)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Section5() As Section
        Get
            Return ReportDefinition.Sections(4)
        End Get
    End Property
End Class
