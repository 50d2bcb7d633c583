' Runs SQL text or stored procedures against a support database reached through
' GetSQLClientConnectionToSupport, and reads a forms timeout from a configuration file. Each data
' method opens its own connection, builds a command with a 120-second timeout, runs it, and closes
' the connection in Finally. Failures are not thrown to the caller but stored in the ByRef
' Exception argument, so callers must check it after every call. The parameterised methods share
' one packed-string format: entries are separated by Chr(192), and each entry holds a name, a
' numeric SqlDbType code and a value separated by Chr(191).
Imports System.Data.SqlClient

Imports zalvilix.sql.Connection

Public Class clsCommon

  ''' <summary>
  ''' Runs CommandText as plain SQL with no parameters, and the affected-row count is discarded.
  ''' </summary>
  Public Shared Sub ExecuteNonQuery(ByVal CommandText As String,
                                    ByRef Exception As Exception)

    ' Cleared first so that a stale error from an earlier call is not taken as a failure of this
    ' one.
    Exception = Nothing

    Dim sqlConn As SqlConnection = Nothing

    Try

      'objects, recordsets

      '1 
      sqlConn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
      ' Throwing here sends a connection that is not open into Catch, so the caller gets this
      ' message in Exception in place of anything the connection helper stored there.
      If sqlConn.State <> ConnectionState.Open Then Throw New Exception("Can't connect to the database...")

      '2 
      Dim sqlComm As SqlCommand = sqlConn.CreateCommand
      sqlComm.CommandTimeout = 120
      sqlComm.CommandText = CommandText
      sqlComm.CommandType = CommandType.Text

      'action
      sqlComm.ExecuteNonQuery()


    Catch ex As Exception

      Exception = ex

    Finally

      'exit gracefully

      '1
      Try
        ' Closed inside its own Try so that a connection that was never created or is already
        ' broken cannot raise from Finally and hide the Exception set in Catch.
        sqlConn.Close()
      Catch ex As Exception

      End Try

      '2
      'nothing more to do...

    End Try

  End Sub

  ''' <summary>
  ''' Works like the plain overload but also applies CommandType and builds parameters from Parms,
  ''' and an empty Parms string adds no parameters.
  ''' </summary>
  Public Shared Sub ExecuteNonQuery(ByVal CommandText As String, ByVal CommandType As System.Data.CommandType, ByVal Parms As String,
                                ByRef Exception As Exception)

    Exception = Nothing

    Dim sqlConn As SqlConnection = Nothing
    Dim sqlComm As SqlCommand = Nothing
    Dim sqlPara As SqlParameter = Nothing

    Try

      sqlConn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
      If sqlConn.State <> ConnectionState.Open Then Throw New Exception("Can't connect to the database...")

      sqlComm = sqlConn.CreateCommand()

      If Parms.Length > 0 Then

        'paramname191paramsqlvalue191paramvalue192paramname191paramsqlvalue191paramvalue
        Dim aParms() As String = Parms.Split(Chr(192))
        Dim sParms() As String
        Dim index As Integer

        For index = 0 To aParms.Length - 1

          ' Example: "@Id" & Chr(191) & "8" & Chr(191) & "42" & Chr(192) & "@Name" & Chr(191) &
          ' "12" & Chr(191) & "Bob" yields two entries, @Id as Int (code 8) with 42 and @Name as
          ' NVarChar (code 12) with "Bob".
          sParms = aParms(index).Split(Chr(191))

          sqlPara = New SqlParameter

          With sqlPara
            .ParameterName = sParms(0)
            ' The text code converts to the SqlDbType enum, and a missing or non-numeric code
            ' throws, so the call fails before the command runs.
            .SqlDbType = CInt(sParms(1))
            ' The value is converted by type family, and type codes not listed in any Case get no
            ' value assigned here.
            Select Case sParms(1)
              Case _
                SqlDbType.Char,
                SqlDbType.NChar,
                SqlDbType.NText,
                SqlDbType.NVarChar,
                SqlDbType.Text,
                SqlDbType.VarChar
                .SqlValue = sParms(2)
              Case _
                SqlDbType.BigInt,
                SqlDbType.Int,
                SqlDbType.SmallInt,
                SqlDbType.TinyInt
                .SqlValue = CInt(sParms(2))
              Case _
                SqlDbType.Decimal,
                SqlDbType.Float,
                SqlDbType.Money,
                SqlDbType.Real,
                SqlDbType.SmallMoney
                .SqlValue = CDbl(sParms(2))
              Case _
                SqlDbType.Bit
                .SqlValue = CBool(sParms(2))
              Case _
                SqlDbType.Date,
                SqlDbType.DateTime,
                SqlDbType.DateTime2
                ' DateTime.Parse reads the text using the current culture, so date values must be
                ' written in that culture's format.
                .SqlValue = DateTime.Parse(sParms(2))
            End Select
          End With

          sqlComm.Parameters.Add(sqlPara)

        Next

      End If

      sqlComm.CommandTimeout = 120
      sqlComm.CommandText = CommandText
      ' With CommandType.StoredProcedure, CommandText is a procedure name and the parameters built
      ' above are matched to it by name.
      sqlComm.CommandType = CommandType

      sqlComm.ExecuteNonQuery()


    Catch ex As Exception

      Exception = ex

    Finally

      'exit gracefully

      '1
      Try
        sqlConn.Close()
      Catch ex As Exception

      End Try


    End Try

  End Sub

  ''' <summary>
  ''' Returns the result set as a DataTable named TableName, and on failure the table is still
  ''' returned, empty or partly loaded, next to the Exception.
  ''' </summary>
  Public Shared Function ExecuteDataReader(ByVal CommandText As String, ByVal CommandType As System.Data.CommandType, ByVal Parms As String,
                                           ByRef Exception As Exception, Optional TableName As String = "returned_data") As System.Data.DataTable

    Exception = Nothing

    Dim sqlConn As SqlConnection = Nothing
    Dim sqlComm As SqlCommand = Nothing
    Dim sqlPara As SqlParameter = Nothing
    Dim sqldr As SqlDataReader = Nothing

    Dim dt As New System.Data.DataTable

    Try

      sqlConn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
      If sqlConn.State <> ConnectionState.Open Then Throw New Exception("Can't connect to the database...")

      sqlComm = sqlConn.CreateCommand()

      If Parms.Length > 0 Then

        'paramname191paramsqlvalue191paramvalue192paramname191paramsqlvalue191paramvalue
        Dim aParms() As String = Parms.Split(Chr(192))
        Dim sParms() As String
        Dim index As Integer

        For index = 0 To aParms.Length - 1

          sParms = aParms(index).Split(Chr(191))

          sqlPara = New SqlParameter

          With sqlPara
            .ParameterName = sParms(0)
            .SqlDbType = CInt(sParms(1))
            Select Case sParms(1)
              Case _
                SqlDbType.Char,
                SqlDbType.NChar,
                SqlDbType.NText,
                SqlDbType.NVarChar,
                SqlDbType.Text,
                SqlDbType.VarChar
                .SqlValue = sParms(2)
              Case _
                SqlDbType.BigInt,
                SqlDbType.Int,
                SqlDbType.SmallInt,
                SqlDbType.TinyInt
                .SqlValue = CInt(sParms(2))
              Case _
                SqlDbType.Decimal,
                SqlDbType.Float,
                SqlDbType.Money,
                SqlDbType.Real,
                SqlDbType.SmallMoney
                .SqlValue = CDbl(sParms(2))
              Case _
                SqlDbType.Bit
                .SqlValue = CBool(sParms(2))
              Case _
                SqlDbType.Date,
                SqlDbType.DateTime,
                SqlDbType.DateTime2
                .SqlValue = DateTime.Parse(sParms(2))
            End Select
          End With

          sqlComm.Parameters.Add(sqlPara)

        Next

      End If

      sqlComm.CommandTimeout = 120
      sqlComm.CommandText = CommandText
      sqlComm.CommandType = CommandType

      sqldr = sqlComm.ExecuteReader

      ' Load copies the rows of the reader into dt, so they are still available after Finally
      ' closes the connection.
      dt.Load(sqldr)
      dt.TableName = TableName

    Catch ex As Exception

      Exception = ex

    Finally

      'exit gracefully

      '1
      Try
        sqlConn.Close()
      Catch ex As Exception

      End Try


    End Try

    Return dt

  End Function



  ''' <summary>
  ''' Works like ExecuteDataReader but fills a DataSet through a SqlDataAdapter, where the first
  ''' result table is named TableName and any later ones get the adapter's numbered names, such as
  ''' returned_data1.
  ''' </summary>
  Public Shared Function GetDataSet(ByVal CommandText As String, ByVal CommandType As System.Data.CommandType, ByVal Parms As String,
                                    ByRef Exception As Exception, Optional TableName As String = "returned_data") As System.Data.DataSet

    Exception = Nothing

    Dim sqlConn As SqlConnection = Nothing
    Dim sqlComm As SqlCommand = Nothing
    Dim sqlPara As SqlParameter = Nothing
    Dim sqlDa As SqlDataAdapter = Nothing

    Dim ds As New DataSet

    Try

      sqlConn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
      If sqlConn.State <> ConnectionState.Open Then Throw New Exception("Can't connect to the database...")

      sqlDa = New SqlDataAdapter

      sqlComm = sqlConn.CreateCommand()

      If Parms.Length > 0 Then

        'paramname191paramsqlvalue191paramvalue192paramname191paramsqlvalue191paramvalue
        Dim aParms() As String = Parms.Split(Chr(192))
        Dim sParms() As String
        Dim index As Integer

        For index = 0 To aParms.Length - 1

          sParms = aParms(index).Split(Chr(191))

          sqlPara = New SqlParameter

          With sqlPara
            .ParameterName = sParms(0)
            .SqlDbType = CInt(sParms(1))
            Select Case sParms(1)
              Case _
                SqlDbType.Char,
                SqlDbType.NChar,
                SqlDbType.NText,
                SqlDbType.NVarChar,
                SqlDbType.Text,
                SqlDbType.VarChar
                .SqlValue = sParms(2)
              Case _
                SqlDbType.BigInt,
                SqlDbType.Int,
                SqlDbType.SmallInt,
                SqlDbType.TinyInt
                .SqlValue = CInt(sParms(2))
              Case _
                SqlDbType.Decimal,
                SqlDbType.Float,
                SqlDbType.Money,
                SqlDbType.Real,
                SqlDbType.SmallMoney
                .SqlValue = CDbl(sParms(2))
              Case _
                SqlDbType.Bit
                .SqlValue = CBool(sParms(2))
              Case _
                SqlDbType.Date,
                SqlDbType.DateTime,
                SqlDbType.DateTime2
                .SqlValue = DateTime.Parse(sParms(2))
            End Select
          End With

          sqlComm.Parameters.Add(sqlPara)

        Next

      End If

      sqlComm.CommandTimeout = 120
      sqlComm.CommandText = CommandText
      sqlComm.CommandType = CommandType

      ' The adapter is given a command whose connection is already open, so Fill leaves it open
      ' and Finally has to close it.
      sqlDa.SelectCommand = sqlComm

      sqlDa.Fill(ds, TableName)

    Catch ex As Exception

      Exception = ex

    Finally

      'exit gracefully

      '1
      Try
        sqlConn.Close()
      Catch ex As Exception

      End Try


    End Try

    Return ds

  End Function

  ''' <summary>
  ''' Sends EventText and this machine's name to the stored procedure efs_INStblWebLog with a
  ''' 240-second timeout. Exception is optional and is not cleared at entry, so on success it keeps
  ''' whatever the caller passed in.
  ''' </summary>
  Public Shared Sub LogWebEvent(ByVal EventText As String, Optional ByRef Exception As System.Exception = Nothing)

    Dim sqlConn As SqlConnection = Nothing
    Dim sqlComm As SqlCommand
    Dim sqlPara As SqlParameter = Nothing

    Try

      sqlConn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
      If sqlConn.State <> ConnectionState.Open Then Throw New Exception("Can not connect to the licensing database...")

      sqlComm = sqlConn.CreateCommand()

      sqlPara = New SqlParameter
      With sqlPara
        .ParameterName = "ComputerName"
        .SqlDbType = SqlDbType.NVarChar
        ' My.Computer.Name is the name of the machine that runs this code, so log rows can be told
        ' apart by host.
        .SqlValue = My.Computer.Name
      End With
      sqlComm.Parameters.Add(sqlPara)

      sqlPara = New SqlParameter
      With sqlPara
        .ParameterName = "Event"
        .SqlDbType = SqlDbType.NText
        .SqlValue = EventText
      End With
      sqlComm.Parameters.Add(sqlPara)

      sqlComm.CommandTimeout = 240
      sqlComm.CommandText = "efs_INStblWebLog"
      sqlComm.CommandType = CommandType.StoredProcedure

      sqlComm.ExecuteNonQuery()

    Catch ex As Exception

      Exception = ex

    Finally

      'exit gracefully

      '1
      Try
        sqlConn.Close()
      Catch ex As Exception

      End Try

    End Try

  End Sub

  ''' <summary>
  ''' Reads the timeout attribute of the first &lt;forms .../&gt; element in webconfig_file into
  ''' TimeOut, and if no token contains "timeout", TimeOut keeps its incoming value.
  ''' </summary>
  Public Shared Sub GetTimeOut(ByVal webconfig_file As String, ByRef TimeOut As Integer, ByRef Exception As Exception)

    Dim sr As System.IO.StreamReader = Nothing


    Dim index As Integer
    Dim ins() As String
    Dim timeouts() As String

    Try


      sr = FileIO.FileSystem.OpenTextFileReader(webconfig_file)

      Dim f As String
      f = sr.ReadToEnd

      Dim iStart, iEnd As Integer

      iStart = f.ToLower.IndexOf("<forms")
      ' The search starts just after "<forms" so that the first "/>" found ends that element. If
      ' "<forms" is absent, iStart is -1 and the Substring call below throws.
      iEnd = f.ToLower.IndexOf("/>", iStart + 1)

      ' Example: <forms loginUrl="a.aspx" timeout="30" /> loses its quotes and "/>", then splits
      ' into "<forms", "loginUrl=a.aspx", "timeout=30" and "", so the loop sets TimeOut to 30.
      ins = f.Substring(iStart, iEnd + 2 - iStart).Replace(Chr(34), "").Replace("/>", "").Split(" ")

      For index = 0 To ins.Length - 1
        If ins(index).ToLower.Contains("timeout") Then
          ' The attribute must be written as name=value with no spaces, because "timeout = 30"
          ' splits into separate tokens and timeouts(1) would not exist.
          timeouts = ins(index).Split("=")
          TimeOut = CInt(timeouts(1))
          Exit For
        End If
      Next

    Catch ex As Exception
      ' The original error is wrapped with a location prefix, and ex.ToString keeps its stack
      ' trace in the new message text.
      Exception = New Exception("zalvilix.myefaact.clscommon.gettimeout - " & ex.ToString)

    Finally

      Try
        ' Closed inside its own Try so that a file that never opened, which leaves sr as Nothing,
        ' cannot raise from Finally.
        sr.Close()
      Catch ex As Exception
      End Try

    End Try

  End Sub

End Class
