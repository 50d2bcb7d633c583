''' <summary>
''' Keeps the send-message group records in SQL Server in step with objects. The dictionary class
''' runs one SELECT and fills itself with row objects keyed by Id. The row class fetches, inserts,
''' updates or deletes one record through the efs_ stored procedures. Each database method opens its
''' own connection, closes it in Finally, and stores any caught exception in the public Exception
''' field instead of throwing. Setters flag fields dirty and ResetDirty clears them. Insert reads
''' those flags to decide whether ParmName and ParmDataType go to the database as values or as NULL,
''' while Update decides from the values themselves.
''' </summary>
Public Class clstblSendMessageGroups
    Inherits Dictionary(Of Integer, clstblSendMessageGroups_row)

    ''' <summary>
    ''' Nothing after a full load. Otherwise it holds the exception that stopped the load, and the
    ''' rows read before it stay in the dictionary.
    ''' </summary>
    Public Exception As Exception = Nothing

    Public Sub New()
    End Sub

    ''' <summary>
    ''' An empty Stmt loads all records ordered by DisplayText. Other text runs unchanged and must
    ''' return the columns Id, DisplayText, StoredProcedute, ParmName and ParmDataType; GetOrdinal
    ''' throws on a missing name, which ends the load.
    ''' </summary>
    Public Sub New(ByVal Stmt As String)
        Exception = Nothing

        Exception = Nothing
        Dim sqlConnection1 As System.Data.SqlClient.SqlConnection = Nothing
        Dim myObj As System.Data.SqlClient.SqlDataReader = Nothing
        Try
            sqlConnection1 = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            ' Turns a closed connection into an exception so the Catch records it and the Finally
            ' still runs.
            If sqlConnection1.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            Dim sqlCommand1 As System.Data.SqlClient.SqlCommand = sqlConnection1.CreateCommand()
            If Stmt.Length = 0 Then
                sqlCommand1.CommandText = "SELECT * FROM tblSendMessageGroups ORDER BY DisplayText"
            Else
                sqlCommand1.CommandText = Stmt
            End If

            sqlCommand1.CommandType = CommandType.Text
            myObj = sqlCommand1.ExecuteReader()
            sqlCommand1 = Nothing

            If myObj.HasRows Then
                Do While myObj.Read()
                    Dim row As New clstblSendMessageGroups_row
                    With row
                        If Not myObj.IsDBNull(myObj.GetOrdinal("Id")) Then .Id = myObj.Item(myObj.GetOrdinal("Id"))
                        If Not myObj.IsDBNull(myObj.GetOrdinal("DisplayText")) Then .DisplayText = myObj.Item(myObj.GetOrdinal("DisplayText"))
                        If Not myObj.IsDBNull(myObj.GetOrdinal("StoredProcedute")) Then .StoredProcedute = myObj.Item(myObj.GetOrdinal("StoredProcedute"))
                        If Not myObj.IsDBNull(myObj.GetOrdinal("ParmName")) Then .ParmName = myObj.Item(myObj.GetOrdinal("ParmName"))
                        ' CStr turns the column value into text and the assignment converts it
                        ' back to Integer, so 8 becomes "8" and then 8. Text that is not a number
                        ' throws here and ends the load with the error in Exception.
                        If Not myObj.IsDBNull(myObj.GetOrdinal("ParmDataType")) Then .ParmDataType = CStr(myObj.Item(myObj.GetOrdinal("ParmDataType")))
                        ' Clears the flags the setters just raised, so loaded rows report IsDirty
                        ' = False. As a result, calling Insert on such a row would send NULL for
                        ' ParmName and ParmDataType.
                        .ResetDirty()
                    End With

                    ' A repeated Id makes Dictionary.Add throw, stopping the load at that row.
                    Me.Add(row.Id, row)
                Loop
            End If
        Catch ex As Exception
            Me.Exception = ex
        Finally
            ' Separate Try blocks keep a reader left as Nothing, when the failure came before
            ' ExecuteReader, from skipping the connection close.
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

Public Class clstblSendMessageGroups_row
    ''' <summary>
    ''' Cleared at the start of each database method and set to the caught exception when that call
    ''' fails.
    ''' </summary>
    Public Exception As Exception = Nothing

    ''' <summary>
    ''' -1 means no Id has been loaded or assigned yet; Insert overwrites it with the key the
    ''' database returns.
    ''' </summary>
    Private proId As Integer = -1
    Private dirtyId As Boolean = False
    Public Property Id() As Integer
        Get
            Return proId
        End Get
        Set(ByVal value As Integer)
            proId = value
            dirtyId = True
        End Set
    End Property

    Private proDisplayText As String = String.Empty
    Private dirtyDisplayText As Boolean = False
    Public Property DisplayText() As String
        Get
            Return proDisplayText
        End Get
        Set(ByVal value As String)
            proDisplayText = value
            dirtyDisplayText = True
        End Set
    End Property

    Private proStoredProcedute As String = String.Empty
    Private dirtyStoredProcedute As Boolean = False
    Public Property StoredProcedute() As String
        Get
            Return proStoredProcedute
        End Get
        Set(ByVal value As String)
            proStoredProcedute = value
            dirtyStoredProcedute = True
        End Set
    End Property

    Private proParmName As String = String.Empty
    Private dirtyParmName As Boolean = False
    Public Property ParmName() As String
        Get
            Return proParmName
        End Get
        Set(ByVal value As String)
            proParmName = value
            dirtyParmName = True
        End Set
    End Property


    ''' <summary>
    ''' -1 is the unset value; Update sends NULL for it, and also for 0.
    ''' </summary>
    Private proParmDataType As Integer = -1
    Private dirtyParmDataType As Boolean = False
    Public Property ParmDataType() As Integer
        Get
            Return proParmDataType
        End Get
        Set(ByVal value As Integer)
            proParmDataType = value
            dirtyParmDataType = True
        End Set
    End Property


    Public Sub New()
    End Sub

    ''' <summary>
    ''' Loads one record through efs_GETtblSendMessageGroups into the backing fields, so no dirty
    ''' flag is raised. If the procedure returns no row, every field keeps its default (Id -1, empty
    ''' strings, ParmDataType -1) and Exception stays Nothing.
    ''' </summary>
    Public Sub New(ByVal Id As Integer)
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
            sqlParameter1.ParameterName = "Id"
            sqlParameter1.SqlDbType = SqlDbType.Int
            sqlParameter1.SqlValue = Id
            sqlCommand1.Parameters.Add(sqlParameter1)

            sqlCommand1.CommandText = "efs_GETtblSendMessageGroups"
            sqlCommand1.CommandType = CommandType.StoredProcedure
            myObj = sqlCommand1.ExecuteReader()
            If myObj.HasRows Then
                myObj.Read()
                If Not myObj.IsDBNull(myObj.GetOrdinal("Id")) Then proId = myObj.Item(myObj.GetOrdinal("Id"))
                If Not myObj.IsDBNull(myObj.GetOrdinal("DisplayText")) Then proDisplayText = myObj.Item(myObj.GetOrdinal("DisplayText"))
                If Not myObj.IsDBNull(myObj.GetOrdinal("StoredProcedute")) Then proStoredProcedute = myObj.Item(myObj.GetOrdinal("StoredProcedute"))
                If Not myObj.IsDBNull(myObj.GetOrdinal("ParmName")) Then proParmName = myObj.Item(myObj.GetOrdinal("ParmName"))
                ' Uses the same CStr round trip as the collection loader. A non-numeric value
                ' throws and is stored in Exception, while the fields read before it keep their
                ' values.
                If Not myObj.IsDBNull(myObj.GetOrdinal("ParmDataType")) Then proParmDataType = CStr(myObj.Item(myObj.GetOrdinal("ParmDataType")))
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
    ''' True once any of the five setters has run since construction or the last ResetDirty.
    ''' </summary>
    Public ReadOnly Property IsDirty() As Boolean
        Get
            If dirtyId Then Return True
            If dirtyDisplayText Then Return True
            If dirtyStoredProcedute Then Return True
            If dirtyParmName Then Return True
            If dirtyParmDataType Then Return True

            Return False
        End Get
    End Property

    Public Sub ResetDirty()
        dirtyId = False
        dirtyDisplayText = False
        dirtyStoredProcedute = False
        dirtyParmName = False
        dirtyParmDataType = False
    End Sub

    ''' <summary>
    ''' Inserts without an Id. The new key is read from the first column of the first returned row
    ''' into proId without raising dirtyId. If nothing is returned, Item(0) throws and Id keeps its
    ''' old value.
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
            sqlParameter1.ParameterName = "DisplayText"
            sqlParameter1.SqlDbType = SqlDbType.NVarChar
            sqlParameter1.SqlValue = proDisplayText
            sqlCommand1.Parameters.Add(sqlParameter1)

            sqlParameter1 = New System.Data.SqlClient.SqlParameter
            sqlParameter1.ParameterName = "StoredProcedute"
            sqlParameter1.SqlDbType = SqlDbType.NVarChar
            sqlParameter1.SqlValue = proStoredProcedute
            sqlCommand1.Parameters.Add(sqlParameter1)

            sqlParameter1 = New System.Data.SqlClient.SqlParameter
            With sqlParameter1
                .ParameterName = "ParmName"
                .SqlDbType = SqlDbType.NVarChar
                ' NULL is sent unless ParmName was assigned through its setter since the last
                ' ResetDirty. Assigning an empty string still sends it: ParmName = "" gives an
                ' empty string, while never setting ParmName gives NULL.
                If dirtyParmName Then
                    .SqlValue = proParmName
                Else
                    .SqlValue = DBNull.Value
                End If
            End With
            sqlCommand1.Parameters.Add(sqlParameter1)

            sqlParameter1 = New System.Data.SqlClient.SqlParameter
            With sqlParameter1
                .ParameterName = "ParmDataType"
                .SqlDbType = SqlDbType.Int
                ' The same flag rule applies here. An untouched ParmDataType goes as NULL rather
                ' than -1, while ParmDataType = 0 set through the setter sends 0.
                If dirtyParmDataType Then
                    .SqlValue = proParmDataType
                Else
                    .SqlValue = DBNull.Value
                End If
            End With
            sqlCommand1.Parameters.Add(sqlParameter1)

            sqlCommand1.CommandText = "efs_INStblSendMessageGroups"
            sqlCommand1.CommandType = CommandType.StoredProcedure
            myObj = sqlCommand1.ExecuteReader()
            myObj.Read()

            proId = myObj.Item(0)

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
    ''' Writes every field from the backing fields without looking at the dirty flags or clearing
    ''' them.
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
            sqlParameter1.ParameterName = "Id"
            sqlParameter1.SqlDbType = SqlDbType.Int
            sqlParameter1.SqlValue = proId
            sqlCommand1.Parameters.Add(sqlParameter1)

            sqlParameter1 = New System.Data.SqlClient.SqlParameter
            sqlParameter1.ParameterName = "DisplayText"
            sqlParameter1.SqlDbType = SqlDbType.NVarChar
            sqlParameter1.SqlValue = proDisplayText
            sqlCommand1.Parameters.Add(sqlParameter1)

            sqlParameter1 = New System.Data.SqlClient.SqlParameter
            sqlParameter1.ParameterName = "StoredProcedute"
            sqlParameter1.SqlDbType = SqlDbType.NVarChar
            sqlParameter1.SqlValue = proStoredProcedute
            sqlCommand1.Parameters.Add(sqlParameter1)

            sqlParameter1 = New System.Data.SqlClient.SqlParameter
            With sqlParameter1
                .ParameterName = "ParmName"
                .SqlDbType = SqlDbType.NVarChar
                ' Here NULL is chosen by value, not by flag: an empty ParmName goes as NULL. If
                ' ParmName was set to Nothing, .Length throws and the update is abandoned with the
                ' error in Exception.
                If proParmName.Length > 0 Then
                    .SqlValue = proParmName
                Else
                    .SqlValue = DBNull.Value
                End If
            End With
            sqlCommand1.Parameters.Add(sqlParameter1)

            sqlParameter1 = New System.Data.SqlClient.SqlParameter
            With sqlParameter1
                .ParameterName = "ParmDataType"
                .SqlDbType = SqlDbType.Int
                ' Only positive values are sent, so 3 goes as 3 while the default -1 and 0 both
                ' become NULL.
                If proParmDataType > 0 Then
                    .SqlValue = proParmDataType
                Else
                    .SqlValue = DBNull.Value
                End If
            End With
            sqlCommand1.Parameters.Add(sqlParameter1)

            sqlCommand1.CommandText = "efs_UPDtblSendMessageGroups"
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
    ''' Deletes by the current Id only; a row never loaded or inserted sends -1.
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
            sqlParameter1.ParameterName = "Id"
            sqlParameter1.SqlDbType = SqlDbType.Int
            sqlParameter1.SqlValue = proId
            sqlCommand1.Parameters.Add(sqlParameter1)

            sqlCommand1.CommandText = "efs_DELtblSendMessageGroups"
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
