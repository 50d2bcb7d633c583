' Builds a dictionary of web colors keyed by Id and, from a second run of the same SQL text, a
' DataTable exposed through GetDataTable. A non-empty Stmt replaces the default whole-table query.
' Both commands come from one connection, and the second runs only after the first reader has been
' read to its end. Errors are caught into the Exception field.
Imports System.Data.SqlClient
Public Class clstblWebColors
    Inherits Dictionary(Of Integer, clstblWebColors_row)

    Public Exception As Exception = Nothing
    Private DT As DataTable = Nothing

    Public Sub New()
        MyBase.New()
        Exception = Nothing
    End Sub

    Public Sub New(Stmt As String)
        MyBase.New()

        Exception = Nothing

        Dim SQLDBConn As SqlConnection = Nothing
        Dim Reader As SqlDataReader = Nothing
        Dim R As clstblWebColors_row

        Dim SQLDBConn2 As SqlConnection = Nothing
        Dim Reader2 As SqlDataReader = Nothing
        Dim With2 As SqlCommand = Nothing

        Try
            SQLDBConn = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If SQLDBConn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            With2 = SQLDBConn.CreateCommand
            With SQLDBConn.CreateCommand
                .CommandTimeout = 120
                ' The same Stmt text is used again for the DataTable below, and it must return Id,
                ' Color, R, B, G and Hex columns.
                If Stmt.Length = 0 Then
                    .CommandText = "SELECT * FROM tblWebColors"
                Else
                    .CommandText = Stmt
                End If
                .CommandType = CommandType.Text
                Reader = .ExecuteReader
            End With

            If Reader.HasRows Then
                Do While Reader.Read
                    R = New clstblWebColors_row
                    R.Id = Reader.Item(Reader.GetOrdinal("Id"))
                    R.Color = Reader.Item(Reader.GetOrdinal("Color"))
                    ' The database columns R, B and G map to Red, Blue and Green, and none of them
                    ' is NULL-checked.
                    R.Red = Reader.Item(Reader.GetOrdinal("R"))
                    R.Blue = Reader.Item(Reader.GetOrdinal("B"))
                    R.Green = Reader.Item(Reader.GetOrdinal("G"))
                    R.Hex = Reader.Item(Reader.GetOrdinal("Hex"))

                    MyBase.Add(R.Id, R)
                Loop

                With With2
                    .CommandTimeout = 120
                    If Stmt.Length = 0 Then
                        .CommandText = "SELECT * FROM tblWebColors"
                    Else
                        .CommandText = Stmt
                    End If
                    .CommandType = CommandType.Text
                    Reader2 = .ExecuteReader
                End With

                ' DT is built only when the first query returned rows, so an empty result leaves
                ' GetDataTable returning Nothing.
                DT = New DataTable
                DT.Load(Reader2)

            End If

        Catch ex As Exception
            Exception = ex
        Finally
            Try
                Reader.Close()
            Catch ex As Exception
            End Try
            Try
                Reader2.Close()
            Catch ex As Exception

            End Try
            Try
                SQLDBConn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Compares names case-insensitively and returns the first matching key, or -1 when no color
    ''' has that name.
    ''' </summary>
    Public Function GetKeybyName(Color As String) As Integer
        Dim Rtn As Integer = -1
        For Each I In Keys
            If Item(I).Color.ToLower = Color.ToLower Then
                Rtn = I
                Exit For
            End If
        Next
        Return Rtn
    End Function

    ''' <summary>
    ''' Returns Nothing after the parameterless constructor, after an empty result, or when an error
    ''' occurred before DT was assigned.
    ''' </summary>
    ReadOnly Property GetDataTable As DataTable
        Get
            Return DT
        End Get
    End Property
End Class
