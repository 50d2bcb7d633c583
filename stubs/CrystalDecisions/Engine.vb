' Stand-in for the Crystal Reports engine, which is not available here.
' A report keeps the file it was loaded from, its parameters and their values, its data source
' connection and its tables' sign-in. It renders nothing and reads no data. A .rpt file here is
' plain text: each non-blank line names one parameter of the report; a blank file has none.
Imports System.ComponentModel
Imports System.IO
Imports CrystalDecisions.Shared

Namespace CrystalDecisions.CrystalReports.Engine

    Public Class ReportDocument
        Inherits Component

        Private reportFile As String = ""
        Private ReadOnly fields As New ParameterFields
        Private ReadOnly connections As New DataSourceConnections
        Private ReadOnly reportDatabase As New Database
        Private ReadOnly definition As New ReportDefinition
        Private ReadOnly dataDef As New DataDefinition(fields)
        Private ReadOnly options As New PrintOptions

        ''' <summary>The path of the loaded .rpt file as given to Load; empty before Load and after Close.</summary>
        Public ReadOnly Property FileName As String
            Get
                Return reportFile
            End Get
        End Property

        Public Sub Load(filename As String)
            If Not File.Exists(filename) Then Throw New FileNotFoundException("Report file not found: " & filename, filename)
            For Each line In File.ReadAllLines(filename)
                If line.Trim() <> "" Then fields.AddField(line.Trim())
            Next
            reportFile = filename
        End Sub

        Public Sub Close()
            reportFile = ""
        End Sub

        ''' <summary>What the viewer names the report by.</summary>
        Friend Overridable ReadOnly Property DisplayName As String
            Get
                Return reportFile
            End Get
        End Property

        Public ReadOnly Property PrintOptions As PrintOptions
            Get
                Return options
            End Get
        End Property

        Public ReadOnly Property DataSourceConnections As DataSourceConnections
            Get
                Return connections
            End Get
        End Property

        Public ReadOnly Property ParameterFields As ParameterFields
            Get
                Return fields
            End Get
        End Property

        Public ReadOnly Property DataDefinition As DataDefinition
            Get
                Return dataDef
            End Get
        End Property

        Public ReadOnly Property Database As Database
            Get
                Return reportDatabase
            End Get
        End Property

        Public ReadOnly Property ReportDefinition As ReportDefinition
            Get
                Return definition
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Base of the program's typed reports. They would carry their .rpt inside the program; here
    ''' they have none, so the report is named by its ResourceName.
    ''' </summary>
    Public Class ReportClass
        Inherits ReportDocument

        Private resource As String = ""
        Private generator As Boolean
        Private fullResource As String = ""

        Public Overridable Property ResourceName As String
            Get
                Return resource
            End Get
            Set(value As String)
                resource = value
            End Set
        End Property

        Public Overridable Property NewGenerator As Boolean
            Get
                Return generator
            End Get
            Set(value As Boolean)
                generator = value
            End Set
        End Property

        Public Overridable Property FullResourceName As String
            Get
                Return fullResource
            End Get
            Set(value As String)
                fullResource = value
            End Set
        End Property

        Friend Overrides ReadOnly Property DisplayName As String
            Get
                If FileName <> "" Then Return FileName
                Return ResourceName
            End Get
        End Property
    End Class

    Public Class PrintOptions
        Public Property PaperOrientation As PaperOrientation
    End Class

    ''' <summary>A report has one data source connection.</summary>
    Public Class DataSourceConnections
        Private ReadOnly connection As New ConnectionInfo

        Default Public ReadOnly Property Item(index As Integer) As ConnectionInfo
            Get
                If index <> 0 Then Throw New ArgumentOutOfRangeException(NameOf(index))
                Return connection
            End Get
        End Property
    End Class

    Public Class DataDefinition
        Private ReadOnly fields As ParameterFields

        Friend Sub New(fields As ParameterFields)
            Me.fields = fields
        End Sub

        ''' <summary>The same parameters as the report's ParameterFields.</summary>
        Public ReadOnly Property ParameterFields As ParameterFields
            Get
                Return fields
            End Get
        End Property
    End Class

    Public Class Database
        Public ReadOnly Property Tables As New Tables
    End Class

    ''' <summary>The report's tables; a report read from a plain .rpt here has none.</summary>
    Public Class Tables
        Implements IEnumerable

        Private ReadOnly list As New List(Of Table)

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator()
        End Function
    End Class

    Public Class Table
        Implements IDisposable

        Private logOn As New TableLogOnInfo

        Public ReadOnly Property LogOnInfo As TableLogOnInfo
            Get
                Return logOn
            End Get
        End Property

        Public Sub ApplyLogOnInfo(info As TableLogOnInfo)
            logOn = info
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ReportDefinition
        Public ReadOnly Property Sections As New Sections
    End Class

    ''' <summary>
    ''' The report's sections. The stand-in has no report layout, so a section asked for by a
    ''' position the report does not have yet is added blank (the typed reports ask by position).
    ''' </summary>
    Public Class Sections
        Implements IEnumerable

        Private ReadOnly list As New List(Of Section)

        Default Public ReadOnly Property Item(index As Integer) As Section
            Get
                Do While list.Count <= index
                    list.Add(New Section)
                Loop
                Return list(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator()
        End Function
    End Class

    Public Class Section
        Public ReadOnly Property ReportObjects As New ReportObjects
    End Class

    Public Class ReportObjects
        Implements IEnumerable

        Private ReadOnly list As New List(Of ReportObject)

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator()
        End Function
    End Class

    Public MustInherit Class ReportObject
        Public MustOverride ReadOnly Property Kind As ReportObjectKind
    End Class

    ''' <summary>A report placed inside another; opening it gives a report of its own.</summary>
    Public Class SubreportObject
        Inherits ReportObject

        Friend Sub New(name As String)
            SubreportName = name
        End Sub

        Public ReadOnly Property SubreportName As String

        Public Overrides ReadOnly Property Kind As ReportObjectKind
            Get
                Return ReportObjectKind.SubreportObject
            End Get
        End Property

        Public Function OpenSubreport(name As String) As ReportDocument
            Return New ReportDocument
        End Function
    End Class

End Namespace
