' Stand-in for the Crystal Reports runtime (shared types), which is not available here.
' Connections and parameters keep the values they are given; nothing is sent to a database.
Namespace CrystalDecisions.Shared

    ''' <summary>Where a report's data comes from: server, database and the sign-in to use.</summary>
    Public Class ConnectionInfo
        Public Property ServerName As String = ""
        Public Property DatabaseName As String = ""
        Public Property UserID As String = ""
        Public Property Password As String = ""
        Public Property IntegratedSecurity As Boolean

        Public Sub SetConnection(server As String, database As String, user As String, password As String)
            ServerName = server
            DatabaseName = database
            UserID = user
            Me.Password = password
        End Sub
    End Class

    ''' <summary>The sign-in a report table uses.</summary>
    Public Class TableLogOnInfo
        Public Property ConnectionInfo As New ConnectionInfo
    End Class

    Public Interface IParameterField
    End Interface

    ''' <summary>A report parameter and the values given to it.</summary>
    Public Class ParameterField
        Implements IParameterField

        Public Property Name As String = ""
        Public ReadOnly Property CurrentValues As New ParameterValues
    End Class

    Public Class ParameterValues
        Inherits System.Collections.ObjectModel.Collection(Of Object)

        Public Sub AddValue(value As Object)
            Add(value)
        End Sub
    End Class

    ''' <summary>
    ''' The parameters of a report. The stand-in has no report layout to check against, so a
    ''' parameter asked for by a name or a position the report does not have yet is added blank.
    ''' </summary>
    Public Class ParameterFields
        Implements IEnumerable

        Private ReadOnly fields As New List(Of ParameterField)

        Default Public ReadOnly Property Item(index As Integer) As ParameterField
            Get
                Do While fields.Count <= index
                    fields.Add(New ParameterField)
                Loop
                Return fields(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(name As String) As ParameterField
            Get
                Return AddField(name)
            End Get
        End Property

        ''' <summary>The parameter of that name, added if the report has none.</summary>
        Friend Function AddField(name As String) As ParameterField
            For Each field In fields
                If String.Equals(field.Name, name, StringComparison.OrdinalIgnoreCase) Then Return field
            Next
            fields.Add(New ParameterField With {.Name = name})
            Return fields(fields.Count - 1)
        End Function

        Public Sub Clear()
            fields.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return fields.GetEnumerator()
        End Function
    End Class

    Public Enum PaperOrientation
        DefaultPaperOrientation
    End Enum

    Public Enum ReportObjectKind
        SubreportObject
    End Enum

    ''' <summary>Named by the report components' toolbox attribute only.</summary>
    Public Class ExportOptions
    End Class

    ''' <summary>The request a cached report is asked for; carries nothing here.</summary>
    Public Class RequestContext
    End Class

End Namespace
