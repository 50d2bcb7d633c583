''' <summary>
''' Wraps one row of a DataTable, found by index, so that extension and type read and write columns
''' 0 and 1 of that row directly, and changes land in the shared table. Update only calls
''' AcceptChanges on that row, marking it unchanged in memory without writing to the database.
''' </summary>
<System.Serializable>
Public Class MimeTypeItem
    Public Exception As Exception = Nothing
    Private proParent As DataTable = Nothing
    Private proRowIndex As Integer = -1


    Public Sub New()

    End Sub

    Public Sub New(ByRef Parent As DataTable,
                   ByVal RowIndex As Integer)

        Exception = Nothing
        proParent = Parent
        proRowIndex = RowIndex

    End Sub

    Public Property extension As String
        Get
            Return proParent.Rows(proRowIndex).Item(0)
        End Get
        Set(value As String)
            proParent.Rows(proRowIndex).Item(0) = value
        End Set
    End Property

    Public Property type As String
        Get
            Return proParent.Rows(proRowIndex).Item(1)
        End Get
        Set(value As String)
            proParent.Rows(proRowIndex).Item(1) = value
        End Set
    End Property

    Public Sub Update()

        Exception = Nothing
        Try
            proParent.Rows(proRowIndex).AcceptChanges()

        Catch ex As Exception
            Exception = ex
            Exit Sub

        End Try

    End Sub

End Class
