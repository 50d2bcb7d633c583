' Wraps one row of a DataTable, picked by index at construction, and exposes six typed columns as
' properties. Getters return a default (-1, empty string, a fixed date, Guid.Empty) when the
' column is missing, the cell is null or the read fails. Failures are stored in the public
' Exception field rather than thrown. Setters write straight into the shared row, and UpdateSource
' accepts those edits. Compress flattens the properties and any stored exception into one
' delimited string, which Decompress parses back through the setters.
Imports System.Text

<System.Serializable()> _
Public Class ActivationWorkstationItem
    ''' <summary>
    ''' Holds the last failure from any getter, setter or UpdateSource; only the second constructor
    ''' and UpdateSource clear it, so an old failure stays visible after later successful calls.
    ''' </summary>
    Public Exception As Exception = Nothing

    Private proParent As DataTable = Nothing
    ''' <summary>
    ''' Stays -1 with the parameterless constructor, so every row access then fails inside a Catch
    ''' and is recorded in Exception.
    ''' </summary>
    Private proRowIndex As Integer = -1

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Keeps a reference to the table and an index rather than a row, so each access reads whatever
    ''' row sits at RowIndex at that moment.
    ''' </summary>
    Public Sub New(ByRef Parent As DataTable, ByVal RowIndex As Integer)
        Exception = Nothing
        proParent = Parent
        proRowIndex = RowIndex
    End Sub

    Public Property CustomerID() As Integer
        Get

            Try
                ' Column and null checks return -1 without touching Exception; only a real
                ' failure, such as an out-of-range row index or a value that cannot convert,
                ' reaches the Catch.
                If Not proParent.Columns.Contains("CustomerID") Then Return -1
                If proParent.Rows(proRowIndex).IsNull("CustomerID") Then Return -1
                Return CType(proParent.Rows(proRowIndex)("CustomerID"), Integer)
            Catch ex As Exception
                Exception = ex
            End Try
            Return -1

        End Get
        Set(ByVal Value As Integer)
            Try
                ' The value goes into the row's current version, and the row stays modified until
                ' UpdateSource accepts it.
                proParent.Rows(proRowIndex)("CustomerID") = Value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
    Public Property ComputerName() As String
        Get

            Try
                If Not proParent.Columns.Contains("ComputerName") Then Return ""
                If proParent.Rows(proRowIndex).IsNull("ComputerName") Then Return ""
                Return CType(proParent.Rows(proRowIndex)("ComputerName"), String)
            Catch ex As Exception
                Exception = ex
            End Try
            Return ""

        End Get
        Set(ByVal Value As String)
            Try
                proParent.Rows(proRowIndex)("ComputerName") = Value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
    Public Property UserName() As String
        Get

            Try
                If Not proParent.Columns.Contains("UserName") Then Return ""
                If proParent.Rows(proRowIndex).IsNull("UserName") Then Return ""
                Return CType(proParent.Rows(proRowIndex)("UserName"), String)
            Catch ex As Exception
                Exception = ex
            End Try
            Return ""

        End Get
        Set(ByVal Value As String)
            Try
                proParent.Rows(proRowIndex)("UserName") = Value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
    Public Property ActivationDate() As DateTime
        Get

            Try
                ' A missing column, a null cell and a failed read all yield the same fixed date,
                ' so callers cannot tell these cases apart by value.
                If Not proParent.Columns.Contains("ActivationDate") Then Return New DateTime(1990, 1, 1)
                If proParent.Rows(proRowIndex).IsNull("ActivationDate") Then Return New DateTime(1990, 1, 1)
                Return CType(proParent.Rows(proRowIndex)("ActivationDate"), DateTime)
            Catch ex As Exception
                Exception = ex
            End Try
            Return New DateTime(1990, 1, 1)

        End Get
        Set(ByVal Value As DateTime)
            Try
                proParent.Rows(proRowIndex)("ActivationDate") = Value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
    Public Property eFQBInteropVersion() As String
        Get

            Try
                If Not proParent.Columns.Contains("eFQBInteropVersion") Then Return ""
                If proParent.Rows(proRowIndex).IsNull("eFQBInteropVersion") Then Return ""
                Return CType(proParent.Rows(proRowIndex)("eFQBInteropVersion"), String)
            Catch ex As Exception
                Exception = ex
            End Try
            Return ""

        End Get
        Set(ByVal Value As String)
            Try
                proParent.Rows(proRowIndex)("eFQBInteropVersion") = Value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property
    Public Property unique_id() As Guid
        Get

            Try
                If Not proParent.Columns.Contains("unique_id") Then Return Guid.Empty
                If proParent.Rows(proRowIndex).IsNull("unique_id") Then Return Guid.Empty
                Return CType(proParent.Rows(proRowIndex)("unique_id"), Guid)
            Catch ex As Exception
                Exception = ex
            End Try
            Return Guid.Empty

        End Get
        Set(ByVal Value As Guid)
            Try
                proParent.Rows(proRowIndex)("unique_id") = Value
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property

    ''' <summary>
    ''' AcceptChanges commits this row's pending edits inside the DataTable only, clearing its
    ''' modified state.
    ''' </summary>
    Public Sub UpdateSource()
        Exception = Nothing

        Try
            proParent.Rows(proRowIndex).AcceptChanges()
        Catch ex As Exception
            Exception = ex
        End Try

    End Sub

    Public Function Compress() As String
        Dim buf As String = String.Empty
        ' Captured before the getters below run, because any getter failure would overwrite
        ' Exception.
        If Not Exception Is Nothing Then buf = Exception.ToString

        Dim ret As String = String.Empty
        ret &= "CustomerID" & Chr(191) & CustomerID.ToString & Chr(192)
        ret &= "ComputerName" & Chr(191) & ComputerName & Chr(192)
        ret &= "UserName" & Chr(191) & UserName & Chr(192)
        ' DateTime.ToString and the CType parse in Decompress both use the current culture, so
        ' both sides must run under the same culture.
        ret &= "ActivationDate" & Chr(191) & ActivationDate.ToString & Chr(192)
        ret &= "eFQBInteropVersion" & Chr(191) & eFQBInteropVersion & Chr(192)
        ret &= "unique_id" & Chr(191) & unique_id.ToString & Chr(192)
        ' No trailing separator here. For values free of both separator characters, the output
        ' splits into exactly seven entries, each a name, Chr(191) and a value; for example, a
        ' CustomerID of 42 becomes CustomerID, Chr(191), 42, Chr(192).
        ret &= "Exception" & Chr(191) & buf
        Return ret
    End Function
    Public Sub Decompress(ByVal Value As String)
        If Value.Length > 0 Then
            Dim fields() As String = Value.Split(CChar(Chr(192)))
            Dim buf() As String
            For ptr As Integer = 0 To fields.Length - 1
                ' An entry without Chr(191) gives a one-element array, and reading buf(1) then
                ' throws out of Decompress, since nothing here catches it.
                buf = System.Convert.ToString(fields(ptr)).Split(CChar(Chr(191)))
                Select Case buf(0)
                    ' Each assignment runs the property setter, so it writes into the parent row
                    ' and records any failure; names not listed are skipped.
                    Case "CustomerID" : CustomerID = CType(buf(1), Integer)
                    Case "ComputerName" : ComputerName = buf(1)
                    Case "UserName" : UserName = buf(1)
                    Case "ActivationDate" : ActivationDate = CType(buf(1), DateTime)
                    Case "eFQBInteropVersion" : eFQBInteropVersion = buf(1)
                    Case "unique_id" : unique_id = New Guid(buf(1))
                    ' The rebuilt exception carries the original's full ToString text as its
                    ' message, not its type; an empty value leaves Exception as it was.
                    Case "Exception" : If buf(1).Length > 0 Then Exception = New Exception(buf(1))
                End Select
            Next
        End If
    End Sub

End Class
