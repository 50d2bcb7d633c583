' Loads tblMailLog rows into a dictionary of clstblMailLog_row keyed by UniqueId, using either a
' default ordered query or a caller-supplied SELECT, and lists the distinct senders. Each row is
' filled through its property setters and then marked clean with ResetDirty, so later edits alone
' raise its dirty flags. Errors go into the Exception field rather than being thrown.
Imports Microsoft.VisualBasic
Public Class clstblMailLog
	Inherits System.Collections.Generic.Dictionary(Of Integer, clstblMailLog_row)

	Public Exception As Exception = Nothing

	''' <summary>
	''' Creates an empty collection without touching the database.
	''' </summary>
	Public Sub New()
  End Sub
  Public Sub New(ByVal Stmt As String)
    Exception = Nothing
    Dim cn As SqlClient.SqlConnection = Nothing
    Dim dr As SqlClient.SqlDataReader = Nothing
    Try
      cn = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
      If cn.State <> ConnectionState.Open Then Throw New Exception("Can not connect to the database.")
      Dim Cmd As SqlClient.SqlCommand = cn.CreateCommand()
      Cmd.CommandTimeout = 120
      ' An empty Stmt falls back to all rows sorted by ActionInitiatedBy, SentBy and Sent.
      ' Otherwise Stmt runs as raw text and must return every column read below, because
      ' GetOrdinal throws on a missing name.
      If Stmt.Length = 0 Then
        Cmd.CommandText = "SELECT * FROM tblMailLog ORDER BY ActionInitiatedBy, SentBy, Sent"
      Else
        Cmd.CommandText = Stmt
      End If
      Cmd.CommandType = System.Data.CommandType.Text
      dr = Cmd.ExecuteReader()
      Cmd = Nothing
      While dr.Read()
        Dim row As New clstblMailLog_row
        With row
          If Not dr.IsDBNull(dr.GetOrdinal("UniqueId")) Then .UniqueId = CInt(dr.Item(dr.GetOrdinal("UniqueId")))
          If Not dr.IsDBNull(dr.GetOrdinal("Subject")) Then .Subject = CStr(dr.Item(dr.GetOrdinal("Subject")))
          If Not dr.IsDBNull(dr.GetOrdinal("Sent")) Then .Sent = CDate(dr.Item(dr.GetOrdinal("Sent")))
          If Not dr.IsDBNull(dr.GetOrdinal("SentBy")) Then .SentBy = CStr(dr.Item(dr.GetOrdinal("SentBy")))
          If Not dr.IsDBNull(dr.GetOrdinal("To_Addr")) Then .To_Addr = CStr(dr.Item(dr.GetOrdinal("To_Addr")))
          If Not dr.IsDBNull(dr.GetOrdinal("Cc_Addr")) Then .Cc_Addr = CStr(dr.Item(dr.GetOrdinal("Cc_Addr")))
          If Not dr.IsDBNull(dr.GetOrdinal("Bc_Addr")) Then .Bc_Addr = CStr(dr.Item(dr.GetOrdinal("Bc_Addr")))
          If Not dr.IsDBNull(dr.GetOrdinal("Result")) Then .Result = CStr(dr.Item(dr.GetOrdinal("Result")))
          ' ActionInitiatedBy has no NULL check, so a NULL there fails the cast and stops loading
          ' at that row.
          .ActionInitiatedBy = CInt(dr.Item(dr.GetOrdinal("ActionInitiatedBy")))
          ' Clears the flags that the setters above just raised, so a freshly loaded row reports
          ' IsDirty as False.
          .ResetDirty()
        End With
        ' A row with NULL UniqueId keeps -1 as its key, so a second such row makes Add throw.
        Me.Add(row.UniqueId, row)
      End While
    Catch ex As Exception
      Exception = ex
    Finally
      Try
        dr.Close()
      Catch ex As Exception
      End Try
      Try
        cn.Close()
      Catch ex As Exception
      End Try
    End Try
  End Sub

  ''' <summary>
  ''' Returns distinct non-NULL SentBy values in ascending order. On failure it returns whatever was
  ''' read so far, possibly nothing, with the error in Exception.
  ''' </summary>
  Public Function GetSentByGroup() As Collections.Specialized.StringCollection
    Exception = Nothing
    Dim RVal As New Collections.Specialized.StringCollection
    Dim cn As SqlClient.SqlConnection = Nothing
    Dim dr As SqlClient.SqlDataReader = Nothing
    Try
      cn = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
      If cn.State <> ConnectionState.Open Then Throw New Exception("Can not connect to the database.")
      Dim Cmd As SqlClient.SqlCommand = cn.CreateCommand()
      Cmd.CommandTimeout = 120
      Cmd.CommandText = "SELECT SentBy FROM tblMailLog GROUP BY SentBy HAVING (SentBy IS NOT NULL) ORDER BY SentBy"
      Cmd.CommandType = System.Data.CommandType.Text
      dr = Cmd.ExecuteReader()
      While dr.Read()
        RVal.Add(CStr(dr.Item(dr.GetOrdinal("SentBy"))))
      End While
    Catch ex As Exception
      Exception = ex
    Finally
      Try
        dr.Close()
      Catch ex As Exception
      End Try
      Try
        cn.Close()
      Catch ex As Exception
      End Try
    End Try
    Return RVal
  End Function
End Class
