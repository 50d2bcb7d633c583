''' <summary>
''' Reads and writes security-level records in SQL Server. The dictionary class runs one SELECT and
''' fills itself with row objects keyed by LevelId. The row class fetches, inserts, updates or
''' deletes a single record through stored procedures. Every database method opens its own
''' connection from zalvilix.sql.Connection.GetSQLClientConnectionToSupport and closes it in
''' Finally. Failures are not thrown; each method stores the caught exception in the public
''' Exception field, so callers must check that field after every call. Row setters flag fields as
''' dirty, ResetDirty clears the flags, and rows loaded through the collection come back clean.
''' </summary>
Public Class clstblSecurityLevel
    Inherits Dictionary(Of Integer, clstblSecurityLevel_row)

    ''' <summary>
    ''' Holds the exception caught by the loading constructor, or Nothing when the load finished;
    ''' the constructor never rethrows.
    ''' </summary>
    Public Exception As Exception = Nothing

    Public Sub New()
    End Sub

    ''' <summary>
    ''' An empty Stmt selects every record ordered by LevelId. Any other text is run as-is and must
    ''' return LevelId and LevelDesc columns; otherwise GetOrdinal throws and the load stops with
    ''' that error stored in Exception. A Nothing Stmt fails on .Length after the connection is
    ''' opened, and that error is captured the same way.
    ''' </summary>
    Public Sub New(ByVal Stmt As String)
        Exception = Nothing

        Exception = Nothing
        Dim sqlConnection1 As System.Data.SqlClient.SqlConnection = Nothing
        Dim myObj As System.Data.SqlClient.SqlDataReader = Nothing
        Try
            sqlConnection1 = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            ' A connection that is not open is turned into an exception here so the Catch records
            ' it. If the helper returned Nothing, reading State throws and is captured the same
            ' way.
            If sqlConnection1.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            Dim sqlCommand1 As System.Data.SqlClient.SqlCommand = sqlConnection1.CreateCommand()
            If Stmt.Length = 0 Then
                sqlCommand1.CommandText = "SELECT * FROM tblSecurityLevel order by LevelId"
            Else
                sqlCommand1.CommandText = Stmt
            End If

            sqlCommand1.CommandType = CommandType.Text
            myObj = sqlCommand1.ExecuteReader()
            sqlCommand1 = Nothing

            If myObj.HasRows Then
                Do While myObj.Read()
                    Dim row As New clstblSecurityLevel_row
                    With row
                        ' NULL columns are skipped, so the row keeps its defaults of -1 and an
                        ' empty string for them.
                        If Not myObj.IsDBNull(myObj.GetOrdinal("LevelId")) Then .LevelId = myObj.Item(myObj.GetOrdinal("LevelId"))
                        If Not myObj.IsDBNull(myObj.GetOrdinal("LevelDesc")) Then .LevelDesc = myObj.Item(myObj.GetOrdinal("LevelDesc"))
                        ' The setters just marked both fields dirty; clearing the flags makes a
                        ' freshly loaded row report IsDirty = False.
                        .ResetDirty()
                    End With

                    ' Dictionary.Add throws on a repeated key. A query returning two rows with the
                    ' same LevelId, or two NULL LevelIds that both stay -1, stops the load; the
                    ' rows read so far are kept and the error goes to Exception.
                    Me.Add(row.LevelId, row)
                Loop
            End If
        Catch ex As Exception
            Me.Exception = ex
        Finally
            ' Each close has its own Try. A reader left as Nothing, when the failure came before
            ' ExecuteReader, therefore cannot skip closing the connection or replace the stored
            ' exception.
            Try
                myObj.Close()
            Catch ex As Exception
            End Try
            Try
                sqlConnection1.Close()
            Catch ex As Exception
            End Try
        End Try

    End Sub

End Class

Public Class clstblSecurityLevel_row
    ''' <summary>
    ''' Cleared at the start of each database method and set to the caught exception when that call
    ''' fails.
    ''' </summary>
    Public Exception As Exception = Nothing

    ''' <summary>
    ''' -1 marks a LevelId that was never loaded or assigned; Insert replaces it with the key the
    ''' database returns.
    ''' </summary>
    Private proLevelId As Integer = -1
    Private dirtyLevelId As Boolean = False
    Public Property LevelId() As Integer
        Get
            Return proLevelId
        End Get
        Set(ByVal value As Integer)
            proLevelId = value
            dirtyLevelId = True
        End Set
    End Property

    Private proLevelDesc As String = String.Empty
    Private dirtyLevelDesc As Boolean = False
    Public Property LevelDesc() As String
        Get
            Return proLevelDesc
        End Get
        Set(ByVal value As String)
            proLevelDesc = value
            dirtyLevelDesc = True
        End Set
    End Property


    Public Sub New()
    End Sub

    ''' <summary>
    ''' Loads one record by key through efs_GETtblSecurityLevel, writing the backing fields directly
    ''' so the dirty flags stay False. When no row comes back, the fields keep -1 and an empty
    ''' string and Exception stays Nothing. A LevelId still at -1 after construction therefore shows
    ''' that no record was read.
    ''' </summary>
    Public Sub New(ByVal LevelId As Integer)
        Exception = Nothing

        Exception = Nothing
        Dim sqlConnection1 As System.Data.SqlClient.SqlConnection = Nothing
        Dim myObj As System.Data.SqlClient.SqlDataReader = Nothing
        Try
            sqlConnection1 = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If sqlConnection1.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            Dim sqlCommand1 As System.Data.SqlClient.SqlCommand = sqlConnection1.CreateCommand()
            Dim sqlParameter1 As System.Data.SqlClient.SqlParameter

            sqlParameter1 = New System.Data.SqlClient.SqlParameter
            sqlParameter1.ParameterName = "LevelId"
            sqlParameter1.SqlDbType = SqlDbType.Int
            sqlParameter1.SqlValue = LevelId
            sqlCommand1.Parameters.Add(sqlParameter1)

            sqlCommand1.CommandText = "efs_GETtblSecurityLevel"
            sqlCommand1.CommandType = CommandType.StoredProcedure
            myObj = sqlCommand1.ExecuteReader()
            If myObj.HasRows Then
                myObj.Read()
                If Not myObj.IsDBNull(myObj.GetOrdinal("LevelId")) Then proLevelId = myObj.Item(myObj.GetOrdinal("LevelId"))
                If Not myObj.IsDBNull(myObj.GetOrdinal("LevelDesc")) Then proLevelDesc = myObj.Item(myObj.GetOrdinal("LevelDesc"))
            End If
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                myObj.Close()
            Catch ex As Exception
            End Try
            Try
                sqlConnection1.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' True when any setter has run since construction or the last ResetDirty.
    ''' </summary>
    Public ReadOnly Property IsDirty() As Boolean
        Get
            If dirtyLevelId Then Return True
            If dirtyLevelDesc Then Return True

            Return False
        End Get
    End Property

    Public Sub ResetDirty()
        dirtyLevelId = False
        dirtyLevelDesc = False
    End Sub

    ''' <summary>
    ''' Sends only LevelDesc. The new key is read from the first column of the first returned row
    ''' and written to proLevelId without raising the dirty flag. If no row comes back, Read returns
    ''' False and Item(0) throws; LevelId keeps its old value and the error goes to Exception.
    ''' </summary>
    Public Sub Insert()
        Exception = Nothing
        Dim sqlConnection1 As System.Data.SqlClient.SqlConnection = Nothing
        Dim myObj As System.Data.SqlClient.SqlDataReader = Nothing
        Dim sqlParameter1 As System.Data.SqlClient.SqlParameter = Nothing

        Try
            sqlConnection1 = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If sqlConnection1.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            Dim sqlCommand1 As System.Data.SqlClient.SqlCommand = sqlConnection1.CreateCommand()

            sqlParameter1 = New System.Data.SqlClient.SqlParameter
            sqlParameter1.ParameterName = "LevelDesc"
            sqlParameter1.SqlDbType = SqlDbType.NVarChar
            sqlParameter1.SqlValue = proLevelDesc
            sqlCommand1.Parameters.Add(sqlParameter1)

            sqlCommand1.CommandText = "efs_INStblSecurityLevel"
            sqlCommand1.CommandType = CommandType.StoredProcedure
            myObj = sqlCommand1.ExecuteReader()
            myObj.Read()

            proLevelId = myObj.Item(0)

        Catch ex As Exception
            Exception = ex
        Finally
            Try
                myObj.Close()
            Catch ex As Exception
            End Try
            Try
                sqlConnection1.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Writes LevelId and LevelDesc from the backing fields whatever the dirty flags say, and
    ''' leaves the flags unchanged. No reader is opened, so only the connection needs closing.
    ''' </summary>
    Public Sub Update()
        Exception = Nothing
        Dim sqlConnection1 As System.Data.SqlClient.SqlConnection = Nothing
        Dim sqlParameter1 As System.Data.SqlClient.SqlParameter = Nothing
        Try
            sqlConnection1 = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If sqlConnection1.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            Dim sqlCommand1 As System.Data.SqlClient.SqlCommand = sqlConnection1.CreateCommand()

            sqlParameter1 = New System.Data.SqlClient.SqlParameter
            sqlParameter1.ParameterName = "LevelId"
            sqlParameter1.SqlDbType = SqlDbType.Int
            sqlParameter1.SqlValue = proLevelId
            sqlCommand1.Parameters.Add(sqlParameter1)

            sqlParameter1 = New System.Data.SqlClient.SqlParameter
            sqlParameter1.ParameterName = "LevelDesc"
            sqlParameter1.SqlDbType = SqlDbType.NVarChar
            sqlParameter1.SqlValue = proLevelDesc
            sqlCommand1.Parameters.Add(sqlParameter1)

            sqlCommand1.CommandText = "efs_UPDtblSecurityLevel"
            sqlCommand1.CommandType = CommandType.StoredProcedure
            sqlCommand1.ExecuteNonQuery()
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                sqlConnection1.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub


    ''' <summary>
    ''' Deletes by the current LevelId alone; on a row whose LevelId is still -1 the procedure is
    ''' called with -1.
    ''' </summary>
    Public Sub Delete()
        Exception = Nothing
        Dim sqlConnection1 As System.Data.SqlClient.SqlConnection = Nothing
        Dim sqlParameter1 As System.Data.SqlClient.SqlParameter = Nothing
        Try
            sqlConnection1 = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If sqlConnection1.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            Dim sqlCommand1 As System.Data.SqlClient.SqlCommand = sqlConnection1.CreateCommand()

            sqlParameter1 = New System.Data.SqlClient.SqlParameter
            sqlParameter1.ParameterName = "LevelId"
            sqlParameter1.SqlDbType = SqlDbType.Int
            sqlParameter1.SqlValue = proLevelId
            sqlCommand1.Parameters.Add(sqlParameter1)

            sqlCommand1.CommandText = "efs_DELtblSecurityLevel"
            sqlCommand1.CommandType = CommandType.StoredProcedure
            sqlCommand1.ExecuteNonQuery()
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                sqlConnection1.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub

End Class
