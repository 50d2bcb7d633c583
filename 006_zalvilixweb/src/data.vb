' Runs SQL commands against a database chosen by name and returns the results as a DataTable or a
' DataSet, or runs them for their side effects only. Each of the four shared methods follows the
' same path: open a connection through zalvilix.sql.Connection, turn each entry of a Parms
' collection into a typed SqlParameter, run the command, then close the reader and the connection
' in a Finally block. Errors are never raised to the caller. They are handed back through the
' ByRef Exception argument, which is reset to Nothing on entry, so callers must test it after
' every call.
Imports zalvilix.sql
Imports System.Data.SqlClient

Public Class data
  ''' <summary>
  ''' Returns one result set loaded into a DataTable. On any failure it still returns a DataTable,
  ''' empty or partly filled, so an empty table alone does not mean success.
  ''' </summary>
  Public Shared Function GetData(ByVal DatabaseName As String, ByVal CommandText As String, ByVal CommandType As System.Data.CommandType, ByRef Exception As System.Exception, Optional ByRef Parms As Parms = Nothing) As DataTable
    ' Cleared first so a caller reusing the same variable does not see an error left over from an
    ' earlier call.
    Exception = Nothing
    Dim sqlcon As SqlClient.SqlConnection = Nothing
    Dim sqlcmd As SqlClient.SqlCommand = Nothing
    Dim sqlreader As SqlClient.SqlDataReader = Nothing
    Dim sqlparm As SqlClient.SqlParameter = Nothing
    Dim oDataTable As New DataTable
    Try
      ' The helper may report a problem both by setting Exception and by returning a connection
      ' that is not open. Only the connection state is checked here, and any exception from the
      ' helper is rethrown as the cause.
      sqlcon = zalvilix.sql.Connection.GetSQLClientConnectionToSupport(DatabaseName, Exception)
      If sqlcon.State <> ConnectionState.Open Then
        If Exception IsNot Nothing Then
          Throw Exception
        Else
          Throw New Exception("Can not connect to the support database...")
        End If
      End If

      sqlcmd = sqlcon.CreateCommand
      ' Parms is optional. When it is Nothing the command runs with no parameters, and when it has
      ' no entries the loop body never runs.
      If Parms IsNot Nothing Then
        For nParm As Integer = 0 To Parms.Count - 1
          sqlparm = New SqlClient.SqlParameter
          With sqlparm
            .ParameterName = Parms.Item(nParm).Name
            .SqlDbType = Parms.Item(nParm).DataType
            ' The text "null" in any casing, such as "NULL", becomes DBNull.Value before any type
            ' conversion happens. For example, Value "NULL" with DataType Int sends a database
            ' null, while "42" goes to the Select and becomes the integer 42.
            If Parms.Item(nParm).Value.ToLower = "null" Then
              .Value = DBNull.Value
            Else
              ' Each value arrives as a string and is converted according to its declared
              ' SqlDbType. The VB conversions use the current culture. A string that cannot be
              ' converted throws an InvalidCastException, which the Catch turns into the returned
              ' Exception, so the command is not run.
              Select Case Parms.Item(nParm).DataType
                Case SqlDbType.BigInt
                  .Value = CLng(Parms.Item(nParm).Value)
                Case SqlDbType.Int, SqlDbType.SmallInt
                  .Value = CInt(Parms.Item(nParm).Value)
                Case SqlDbType.Binary
                Case SqlDbType.Bit
                  .Value = CBool(Parms.Item(nParm).Value)
                Case SqlDbType.Char
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.DateTime, SqlDbType.Date, SqlDbType.DateTime2
                  ' The Date and DateTime2 types share CDate with DateTime, so the text must be a
                  ' date the current culture can parse.
                  .Value = CDate(Parms.Item(nParm).Value)
                Case SqlDbType.Decimal, SqlDbType.Money
                  .Value = CDec(Parms.Item(nParm).Value)
                Case SqlDbType.Float
                  .Value = CDbl(Parms.Item(nParm).Value)
                Case SqlDbType.Image
                Case SqlDbType.NChar, SqlDbType.NText, SqlDbType.NVarChar
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.Real
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.SmallDateTime
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.SmallMoney
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.Text
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.Timestamp
                Case SqlDbType.TinyInt
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.VarBinary
                Case SqlDbType.VarChar
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.UniqueIdentifier
                  ' The Guid constructor accepts the usual string forms of a GUID and throws a
                  ' FormatException for anything else.
                  .Value = New Guid(Parms.Item(nParm).Value)
              End Select
            End If
          End With
          sqlcmd.Parameters.Add(sqlparm)
        Next
      End If

      ' The timeout is in seconds, so any command running longer than two minutes fails with a
      ' timeout error.
      sqlcmd.CommandTimeout = 120
      sqlcmd.CommandText = CommandText
      sqlcmd.CommandType = CommandType
      ' CommandText and CommandType must both be set before this call. A StoredProcedure type
      ' treats CommandText as a procedure name, and a Text type treats it as a SQL batch.
      sqlreader = sqlcmd.ExecuteReader
      ' When the first result set has no rows, the DataTable is never loaded and the method
      ' returns a table with no columns.
      If sqlreader.HasRows Then
        oDataTable.Load(sqlreader)
      End If
    Catch ex As Exception
      ' ex.ToString includes the stack trace, and the tag in brackets shows which of the four
      ' methods failed.
      Exception = New Exception("[zalvilix.web.GetData] - " & ex.ToString)
    Finally
      ' The reader and the connection are closed in separate Try blocks, so a failure in one does
      ' not skip the other. If the connection failed, sqlreader is still Nothing, and the empty
      ' Catch absorbs the resulting error.
      Try
        sqlreader.Close()
      Catch ex As Exception
      End Try
      Try
        sqlcon.Close()
      Catch ex As Exception
      End Try
    End Try

    ' This is reached on both success and failure, because the Catch only records the exception.
    Return oDataTable
  End Function
  ''' <summary>
  ''' Returns every result set of the command, each loaded into its own DataTable in the order the
  ''' server sends them.
  ''' </summary>
  Public Shared Function GetDataSet(ByVal DatabaseName As String, ByVal CommandText As String, ByVal CommandType As System.Data.CommandType, ByRef Exception As System.Exception, Optional ByRef Parms As Parms = Nothing) As DataSet
    Exception = Nothing
    Dim sqlcon As SqlClient.SqlConnection = Nothing
    Dim sqlcmd As SqlClient.SqlCommand = Nothing
    Dim sqlreader As SqlClient.SqlDataReader = Nothing
    Dim sqlparm As SqlClient.SqlParameter = Nothing
    Dim oDataSet As New DataSet
    Try
      sqlcon = zalvilix.sql.Connection.GetSQLClientConnectionToSupport(DatabaseName, Exception)
      If sqlcon.State <> ConnectionState.Open Then
        If Exception IsNot Nothing Then
          Throw Exception
        Else
          Throw New Exception("Can not connect to the support database...")
        End If
      End If

      sqlcmd = sqlcon.CreateCommand
      If Parms IsNot Nothing Then
        For nParm As Integer = 0 To Parms.Count - 1
          sqlparm = New SqlClient.SqlParameter
          With sqlparm
            .ParameterName = Parms.Item(nParm).Name
            .SqlDbType = Parms.Item(nParm).DataType
            If Parms.Item(nParm).Value.ToLower = "null" Then
              .Value = DBNull.Value
            Else
              Select Case Parms.Item(nParm).DataType
                Case SqlDbType.BigInt
                  .Value = CLng(Parms.Item(nParm).Value)
                Case SqlDbType.Int, SqlDbType.SmallInt
                  .Value = CInt(Parms.Item(nParm).Value)
                Case SqlDbType.Binary
                Case SqlDbType.Bit
                  .Value = CBool(Parms.Item(nParm).Value)
                Case SqlDbType.Char
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.DateTime, SqlDbType.Date, SqlDbType.DateTime2
                  .Value = CDate(Parms.Item(nParm).Value)
                Case SqlDbType.Decimal, SqlDbType.Money
                  .Value = CDec(Parms.Item(nParm).Value)
                Case SqlDbType.Float
                  .Value = CDbl(Parms.Item(nParm).Value)
                Case SqlDbType.Image
                Case SqlDbType.NChar, SqlDbType.NText, SqlDbType.NVarChar
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.Real
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.SmallDateTime
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.SmallMoney
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.Text
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.Timestamp
                Case SqlDbType.TinyInt
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.VarBinary
                Case SqlDbType.VarChar
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.UniqueIdentifier
                  .Value = New Guid(Parms.Item(nParm).Value)
              End Select
            End If
          End With
          sqlcmd.Parameters.Add(sqlparm)
        Next
      End If

      sqlcmd.CommandTimeout = 120
      sqlcmd.CommandText = CommandText
      sqlcmd.CommandType = CommandType
      sqlreader = sqlcmd.ExecuteReader
      ' HasRows reflects only the first result set. If that one is empty, the DataSet comes back
      ' with no tables even when later result sets have rows.
      If sqlreader.HasRows Then

        ' DataTable.Load reads one result set and moves the reader to the next. After the last one
        ' it closes the reader, and that ends this loop. A batch with two SELECT statements
        ' therefore yields Tables(0) and Tables(1).
        Do Until sqlreader.IsClosed
          Dim oDT As New DataTable
          oDT.Load(sqlreader)
          oDataSet.Tables.Add(oDT)
        Loop
      End If
    Catch ex As Exception
      ' Tables loaded before the failure stay in the returned DataSet, so a partial DataSet can
      ' come back together with an Exception.
      Exception = New Exception("[zalvilix.web.GetDataSet] - " & ex.ToString)
    Finally
      ' Closing a reader that Load has already closed does no harm, and the empty Catch covers the
      ' case where no reader was created.
      Try
        sqlreader.Close()
      Catch ex As Exception
      End Try
      Try
        sqlcon.Close()
      Catch ex As Exception
      End Try
    End Try

    Return oDataSet
  End Function

  ''' <summary>
  ''' Runs a command that returns no result set, such as an insert or update. Parms is required here
  ''' but is still checked for Nothing below, so passing Nothing runs the command without
  ''' parameters.
  ''' </summary>
  Public Shared Sub PutData(ByVal DatabaseName As String, ByVal CommandText As String, ByVal CommandType As System.Data.CommandType, ByRef Exception As System.Exception, ByRef Parms As Parms)
    Exception = Nothing
    Dim sqlcon As SqlClient.SqlConnection = Nothing
    Dim sqlcmd As SqlClient.SqlCommand = Nothing
    Dim sqlparm As SqlClient.SqlParameter = Nothing
    Dim oDataTable As New DataTable
    Try
      sqlcon = zalvilix.sql.Connection.GetSQLClientConnectionToSupport(DatabaseName, Exception)
      If sqlcon.State <> ConnectionState.Open Then
        If Exception IsNot Nothing Then
          Throw Exception
        Else
          Throw New Exception("Can not connect to the support database...")
        End If
      End If

      sqlcmd = sqlcon.CreateCommand
      ' The parameters are built with the same conversion rules as in GetData, including the
      ' case-insensitive "null" text.
      If Parms IsNot Nothing Then
        For nParm As Integer = 0 To Parms.Count - 1
          sqlparm = New SqlClient.SqlParameter
          With sqlparm
            .ParameterName = Parms.Item(nParm).Name
            .SqlDbType = Parms.Item(nParm).DataType
            If Parms.Item(nParm).Value.ToLower = "null" Then
              .Value = DBNull.Value
            Else
              Select Case Parms.Item(nParm).DataType
                Case SqlDbType.BigInt
                  .Value = CLng(Parms.Item(nParm).Value)
                Case SqlDbType.Int, SqlDbType.SmallInt
                  .Value = CInt(Parms.Item(nParm).Value)
                Case SqlDbType.Binary
                Case SqlDbType.Bit
                  .Value = CBool(Parms.Item(nParm).Value)
                Case SqlDbType.Char
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.DateTime, SqlDbType.Date, SqlDbType.DateTime2
                  .Value = CDate(Parms.Item(nParm).Value)
                Case SqlDbType.Decimal, SqlDbType.Money
                  .Value = CDec(Parms.Item(nParm).Value)
                Case SqlDbType.Float
                  .Value = CDbl(Parms.Item(nParm).Value)
                Case SqlDbType.Image
                Case SqlDbType.NChar, SqlDbType.NText, SqlDbType.NVarChar
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.Real
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.SmallDateTime
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.SmallMoney
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.Text
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.Timestamp
                Case SqlDbType.TinyInt
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.VarBinary
                Case SqlDbType.VarChar
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.UniqueIdentifier
                  .Value = New Guid(Parms.Item(nParm).Value)
              End Select
            End If
          End With
          sqlcmd.Parameters.Add(sqlparm)
        Next
      End If
      sqlcmd.CommandTimeout = 120
      sqlcmd.CommandText = CommandText
      sqlcmd.CommandType = CommandType
      ' The count of affected rows from ExecuteNonQuery is discarded, so callers cannot tell
      ' whether any rows changed.
      sqlcmd.ExecuteNonQuery()
    Catch ex As Exception
      Exception = New Exception("[zalvilix.web.PutData] - " & ex.ToString)
    Finally
      ' There is no reader to close here, so only the connection is released. The empty Catch
      ' covers a connection that was never created.
      Try
        sqlcon.Close()
      Catch ex As Exception
      End Try
    End Try

  End Sub

  ''' <summary>
  ''' Runs a command for its side effects only, like PutData, but here the parameter list may be
  ''' left out entirely.
  ''' </summary>
  Public Shared Sub ExecuteCommand(ByVal DatabaseName As String, ByVal CommandText As String, ByVal CommandType As System.Data.CommandType, ByRef Exception As System.Exception, Optional ByRef Parms As Parms = Nothing)
    Exception = Nothing
    Dim sqlcon As SqlClient.SqlConnection = Nothing
    Dim sqlcmd As SqlClient.SqlCommand = Nothing
    Dim sqlparm As SqlClient.SqlParameter = Nothing
    Try
      sqlcon = zalvilix.sql.Connection.GetSQLClientConnectionToSupport(DatabaseName, Exception)
      If sqlcon.State <> ConnectionState.Open Then
        If Exception IsNot Nothing Then
          Throw Exception
        Else
          Throw New Exception("Can not connect to the support database...")
        End If
      End If

      sqlcmd = sqlcon.CreateCommand
      If Parms IsNot Nothing Then
        For nParm As Integer = 0 To Parms.Count - 1
          sqlparm = New SqlClient.SqlParameter
          With sqlparm
            .ParameterName = Parms.Item(nParm).Name
            .SqlDbType = Parms.Item(nParm).DataType
            If Parms.Item(nParm).Value.ToLower = "null" Then
              .Value = DBNull.Value
            Else
              Select Case Parms.Item(nParm).DataType
                Case SqlDbType.BigInt
                  .Value = CLng(Parms.Item(nParm).Value)
                Case SqlDbType.Int, SqlDbType.SmallInt
                  .Value = CInt(Parms.Item(nParm).Value)
                Case SqlDbType.Binary
                Case SqlDbType.Bit
                  .Value = CBool(Parms.Item(nParm).Value)
                Case SqlDbType.Char
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.DateTime, SqlDbType.Date, SqlDbType.DateTime2
                  .Value = CDate(Parms.Item(nParm).Value)
                Case SqlDbType.Decimal, SqlDbType.Money
                  .Value = CDec(Parms.Item(nParm).Value)
                Case SqlDbType.Float
                  .Value = CDbl(Parms.Item(nParm).Value)
                Case SqlDbType.Image
                Case SqlDbType.NChar, SqlDbType.NText, SqlDbType.NVarChar
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.Real
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.SmallDateTime
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.SmallMoney
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.Text
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.Timestamp
                Case SqlDbType.TinyInt
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.VarBinary
                Case SqlDbType.VarChar
                  .Value = Parms.Item(nParm).Value
                Case SqlDbType.UniqueIdentifier
                  .Value = New Guid(Parms.Item(nParm).Value)
              End Select
            End If
          End With
          sqlcmd.Parameters.Add(sqlparm)
        Next
      End If
      sqlcmd.CommandTimeout = 120
      sqlcmd.CommandText = CommandText
      sqlcmd.CommandType = CommandType
      ' Like PutData, nothing from the command is returned. Only a failure is reported, through
      ' Exception.
      sqlcmd.ExecuteNonQuery()
    Catch ex As Exception
      ' Callers must check Exception after each call, because failures are only recorded here and
      ' are not thrown.
      Exception = New Exception("[zalvilix.web.ExecuteCommand] - " & ex.ToString)
    Finally
      Try
        sqlcon.Close()
      Catch ex As Exception
      End Try
    End Try
  End Sub

End Class
