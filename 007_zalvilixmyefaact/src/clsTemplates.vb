' Maps two support-database tables, template categories and template parameters, to in-memory row
' objects. Each row object loads itself by key through a stored procedure and writes back through
' insert, update and delete stored procedures. The parameter collection runs one SQL text query
' and fills a dictionary of parameter rows keyed by parmid. Every database method opens its own
' connection, clears and then fills the public Exception field instead of throwing, and closes its
' connection (and its reader, where one is used) in Finally, so callers must check Exception after
' each call. Property setters raise per-field dirty flags that IsDirty combines and ResetDirty
' clears; Insert, Update and Delete neither read nor clear them.
Imports zalvilix.sql

''' <summary>
''' One template category row. The empty constructor gives an unsaved row with categoryid -1, and
''' the integer constructor loads one row by id. Insert sends only category and takes the new id
''' from the procedure's result, while Update and Delete key on the current categoryid.
''' </summary>
Public Class clstblTemplateCategory_row
    ''' <summary>
    ''' Set to Nothing at the start of each database method and to the caught exception on failure;
    ''' it is the only failure signal, because no database method here lets an exception escape.
    ''' </summary>
    Public [Exception] As System.Exception = Nothing

    ''' <summary>
    ''' -1 marks a row that was not found, not loaded or not yet inserted.
    ''' </summary>
    Private procategoryid As Integer = -1
    Private procategory As String = String.Empty

    ''' <summary>
    ''' Only the property setters raise these flags; the loading constructor writes the backing
    ''' fields directly, so a freshly loaded row reports IsDirty False.
    ''' </summary>
    Private dirtycategoryid As Boolean = False
    Private dirtycategory As Boolean = False

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Loads one category through a stored procedure and reads only the first row returned; DBNull
    ''' columns keep their defaults. Example: id 42 with no matching row gives HasRows False, so
    ''' categoryid stays -1, category stays empty and Exception stays Nothing, which means only the
    ''' -1 tells "not found" apart from success.
    ''' </summary>
    Public Sub New(ByVal categoryid As Integer)
        Me.[Exception] = Nothing

        Dim MyCon As SqlClient.SqlConnection = Nothing
        Dim sqlda As SqlClient.SqlDataReader = Nothing

        Try
            ' The shared helper also receives the Exception field; if the connection it returns is
            ' not open, the next line throws so that the failure reaches Exception through the
            ' Catch below.
            MyCon = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Me.[Exception])
            If MyCon.State <> ConnectionState.Open Then Throw New System.Exception("Can not connect to the database.")
            Dim sqlcmd As SqlClient.SqlCommand = MyCon.CreateCommand
            Dim sqlprm As SqlClient.SqlParameter

            sqlprm = New SqlClient.SqlParameter
            sqlprm.ParameterName = "categoryid"
            sqlprm.SqlDbType = SqlDbType.Int
            sqlprm.SqlValue = categoryid
            sqlcmd.Parameters.Add(sqlprm)

            sqlcmd.CommandTimeout = 120
            sqlcmd.CommandText = "efs_GETtblTemplateCategory"
            sqlcmd.CommandType = CommandType.StoredProcedure
            sqlda = sqlcmd.ExecuteReader
            If sqlda.HasRows Then

                sqlda.Read()
                If Not sqlda.IsDBNull(sqlda.GetOrdinal("categoryid")) Then
                    ' The reader returns an Object, which is converted implicitly to the field's
                    ' type on assignment.
                    Me.procategoryid = sqlda(sqlda.GetOrdinal("categoryid"))
                End If
                If Not sqlda.IsDBNull(sqlda.GetOrdinal("category")) Then
                    Me.procategory = sqlda(sqlda.GetOrdinal("category"))
                End If

            End If
        Catch ex As System.Exception
            Me.[Exception] = ex
        Finally
            ' Each close has its own Try, so a failure in one still lets the other run, and no
            ' failure escapes. This includes a reader left as Nothing because the connection step
            ' failed.
            Try
                sqlda.Close()
            Catch ex As System.Exception
            End Try
            Try
                MyCon.Close()
            Catch ex As System.Exception
            End Try
        End Try
    End Sub

    Public Property categoryid() As Integer
        Get
            Return Me.procategoryid
        End Get
        Set(value As Integer)
            Me.procategoryid = value
            Me.dirtycategoryid = True
        End Set
    End Property

    Public Property category() As String
        Get
            Return Me.procategory
        End Get
        Set(value As String)
            Me.procategory = value
            Me.dirtycategory = True
        End Set
    End Property

    ''' <summary>
    ''' True once either setter has run since construction or the last ResetDirty, even if the
    ''' setter wrote back the same value.
    ''' </summary>
    Public ReadOnly Property IsDirty() As Boolean
        Get
            Return Me.dirtycategoryid Or Me.dirtycategory
        End Get
    End Property

    ''' <summary>
    ''' Clears the flags only; field values are kept. No method in this class calls it after a save,
    ''' so a caller that wants a clean row after Insert or Update must call it.
    ''' </summary>
    Public Sub ResetDirty()
        Me.dirtycategoryid = False
        Me.dirtycategory = False
    End Sub

    ''' <summary>
    ''' Sends only category. The first column of the first row the procedure returns becomes the new
    ''' categoryid. If the procedure returns no row, Read returns False and reading column 0 throws,
    ''' so the id keeps its old value and the exception is stored.
    ''' </summary>
    Public Sub Insert()
        Me.[Exception] = Nothing
        Dim MyCon As SqlClient.SqlConnection = Nothing
        Dim sqlda As SqlClient.SqlDataReader = Nothing
        Dim sqlprm As SqlClient.SqlParameter = Nothing

        Try
            MyCon = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Me.[Exception])
            If MyCon.State <> ConnectionState.Open Then Throw New System.Exception("Can not connect to the database.")

            Dim sqlcmd As SqlClient.SqlCommand = MyCon.CreateCommand

            sqlprm = New SqlClient.SqlParameter
            sqlprm.ParameterName = "category"
            sqlprm.SqlDbType = SqlDbType.NVarChar
            sqlprm.SqlValue = Me.procategory
            sqlcmd.Parameters.Add(sqlprm)

            sqlcmd.CommandTimeout = 120
            sqlcmd.CommandText = "efs_INStblTemplateCategory"
            sqlcmd.CommandType = CommandType.StoredProcedure
            sqlda = sqlcmd.ExecuteReader

            sqlda.Read()
            Me.procategoryid = sqlda(0)

        Catch ex As System.Exception
            Me.[Exception] = ex
        Finally
            Try
                sqlda.Close()
            Catch ex As System.Exception
            End Try
            Try
                MyCon.Close()
            Catch ex As System.Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Sends both the current categoryid and category whatever the dirty flags say, so a row never
    ''' loaded or inserted goes out with id -1; the flags stay set afterwards.
    ''' </summary>
    Public Sub Update()
        Me.[Exception] = Nothing
        Dim MyCon As SqlClient.SqlConnection = Nothing
        Dim sqlprm As SqlClient.SqlParameter = Nothing

        Try
            MyCon = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Me.[Exception])
            If MyCon.State <> ConnectionState.Open Then Throw New System.Exception("Can not connect to the database.")

            Dim sqlcmd As SqlClient.SqlCommand = MyCon.CreateCommand

            sqlprm = New SqlClient.SqlParameter
            sqlprm.ParameterName = "categoryid"
            sqlprm.SqlDbType = SqlDbType.Int
            sqlprm.SqlValue = Me.procategoryid
            sqlcmd.Parameters.Add(sqlprm)

            sqlprm = New SqlClient.SqlParameter
            sqlprm.ParameterName = "category"
            sqlprm.SqlDbType = SqlDbType.NVarChar
            sqlprm.SqlValue = Me.procategory
            sqlcmd.Parameters.Add(sqlprm)

            sqlcmd.CommandTimeout = 120
            sqlcmd.CommandText = "efs_UPDtblTemplateCategory"
            sqlcmd.CommandType = CommandType.StoredProcedure
            ' No result is read back, so the number of affected rows is not checked and an id that
            ' matches nothing does not set Exception.
            sqlcmd.ExecuteNonQuery()

        Catch ex As System.Exception
            Me.[Exception] = ex
        Finally
            ' No reader is used here, so only the connection needs closing; a failure while
            ' closing is absorbed.
            Try
                MyCon.Close()
            Catch ex As System.Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Keys only on categoryid. The in-memory values and dirty flags are left as they were after
    ''' the delete, so the object still holds the removed row's data.
    ''' </summary>
    Public Sub Delete()
        Me.[Exception] = Nothing
        Dim MyCon As SqlClient.SqlConnection = Nothing
        Dim sqlprm As SqlClient.SqlParameter = Nothing

        Try
            MyCon = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Me.[Exception])
            If MyCon.State <> ConnectionState.Open Then Throw New System.Exception("Can not connect to the database.")

            Dim sqlcmd As SqlClient.SqlCommand = MyCon.CreateCommand

            sqlprm = New SqlClient.SqlParameter
            sqlprm.ParameterName = "categoryid"
            sqlprm.SqlDbType = SqlDbType.Int
            sqlprm.SqlValue = Me.procategoryid
            sqlcmd.Parameters.Add(sqlprm)

            sqlcmd.CommandTimeout = 120
            sqlcmd.CommandText = "efs_DELtblTemplateCategory"
            sqlcmd.CommandType = CommandType.StoredProcedure
            sqlcmd.ExecuteNonQuery()

        Catch ex As System.Exception
            Me.[Exception] = ex
        Finally
            Try
                MyCon.Close()
            Catch ex As System.Exception
            End Try
        End Try
    End Sub

End Class

''' <summary>
''' Template parameter rows loaded by one query, keyed by parmid. The empty constructor
''' creates an empty set without touching the database.
''' </summary>
Public Class clstblTemplateParameter
    Inherits Dictionary(Of Integer, clstblTemplateParameter_row)

    ''' <summary>
    ''' Holds the failure that stopped the load. A non-Nothing value means the dictionary may
    ''' contain only the rows read before the failure.
    ''' </summary>
    Public [Exception] As System.Exception = Nothing

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Stmt is run as plain SQL text, and an empty string selects every row of
    ''' tblTemplateParameter. Any statement given must return columns named templateid, parmid,
    ''' source, destination and datatype, because GetOrdinal throws for a missing name and that ends
    ''' the load with the exception stored.
    ''' </summary>
    Public Sub New(ByVal Stmt As String)
        Me.[Exception] = Nothing

        Dim MyCon As SqlClient.SqlConnection = Nothing
        Dim sqlda As SqlClient.SqlDataReader = Nothing

        Try
            MyCon = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Me.[Exception])
            If MyCon.State <> ConnectionState.Open Then Throw New System.Exception("Can not connect to the database.")

            Dim sqlcmd As SqlClient.SqlCommand = MyCon.CreateCommand

            ' A Nothing Stmt makes Length throw here after the connection is already open; the
            ' Catch stores it and the Finally still closes the connection.
            If Stmt.Length = 0 Then
                sqlcmd.CommandText = "SELECT * FROM tblTemplateParameter"
            Else
                sqlcmd.CommandText = Stmt
            End If

            sqlcmd.CommandType = CommandType.Text
            sqlda = sqlcmd.ExecuteReader
            sqlcmd = Nothing
            ' With no rows nothing is added, and the result is an empty dictionary with Exception
            ' Nothing.
            If sqlda.HasRows Then

                While sqlda.Read()
                    Dim rec As New clstblTemplateParameter_row
                    With rec
                        ' Values go through the property setters, which raise the dirty flags; the
                        ' ResetDirty call below clears them, so each loaded row starts with
                        ' IsDirty False.
                        If Not sqlda.IsDBNull(sqlda.GetOrdinal("templateid")) Then .templateid = sqlda(sqlda.GetOrdinal("templateid"))
                        If Not sqlda.IsDBNull(sqlda.GetOrdinal("parmid")) Then .parmid = sqlda(sqlda.GetOrdinal("parmid"))
                        If Not sqlda.IsDBNull(sqlda.GetOrdinal("source")) Then .source = sqlda(sqlda.GetOrdinal("source"))
                        If Not sqlda.IsDBNull(sqlda.GetOrdinal("destination")) Then .destination = sqlda(sqlda.GetOrdinal("destination"))
                        If Not sqlda.IsDBNull(sqlda.GetOrdinal("datatype")) Then .datatype = sqlda(sqlda.GetOrdinal("datatype"))
                        .ResetDirty()
                    End With
                    ' The collection is keyed by parmid, so a template may have any number of
                    ' parameter rows. A second row with the same parmid makes Add throw; the
                    ' exception is stored, loading stops, and the rows added before it stay in
                    ' the collection.
                    Me.Add(rec.parmid, rec)
                End While

            End If

        Catch ex As System.Exception
            Me.[Exception] = ex
        Finally
            Try
                sqlda.Close()
            Catch ex As System.Exception
            End Try
            Try
                MyCon.Close()
            Catch ex As System.Exception
            End Try
        End Try
    End Sub

End Class

''' <summary>
''' One template parameter row with a source, a destination and a datatype. Insert sends templateid,
''' source, destination and datatype and takes the new parmid from the procedure's result. Update
''' sends all five fields, and Delete keys on parmid alone.
''' </summary>
Public Class clstblTemplateParameter_row
    Public [Exception] As System.Exception = Nothing

    ''' <summary>
    ''' The -1 and empty-string defaults stay in place for any column that is DBNull or never set,
    ''' and Insert and Update send them as they are.
    ''' </summary>
    Private protemplateid As Integer = -1
    Private proparmid As Integer = -1
    Private prosource As String = String.Empty
    Private prodestination As String = String.Empty
    Private prodatatype As Integer = -1

    Private dirtytemplateid As Boolean = False
    Private dirtyparmid As Boolean = False
    Private dirtysource As Boolean = False
    Private dirtydestination As Boolean = False
    Private dirtydatatype As Boolean = False

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Runs efs_GETtblTemplateParameter, sending the argument as the procedure's parmid parameter,
    ''' and fills the fields from the first returned row. DBNull columns keep their defaults, and no
    ''' row leaves every field at its default with Exception Nothing. As in the category row, the
    ''' fields are written directly, so the dirty flags stay False.
    ''' </summary>
    Public Sub New(ByVal templateid As Integer)
        Me.[Exception] = Nothing

        Dim MyCon As SqlClient.SqlConnection = Nothing
        Dim sqlda As SqlClient.SqlDataReader = Nothing

        Try
            MyCon = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Me.[Exception])
            If MyCon.State <> ConnectionState.Open Then Throw New System.Exception("Can not connect to the database.")
            Dim sqlcmd As SqlClient.SqlCommand = MyCon.CreateCommand
            Dim sqlprm As SqlClient.SqlParameter

            sqlprm = New SqlClient.SqlParameter
            sqlprm.ParameterName = "parmid"
            sqlprm.SqlDbType = SqlDbType.Int
            sqlprm.SqlValue = templateid
            sqlcmd.Parameters.Add(sqlprm)

            sqlcmd.CommandTimeout = 120
            sqlcmd.CommandText = "efs_GETtblTemplateParameter"
            sqlcmd.CommandType = CommandType.StoredProcedure
            sqlda = sqlcmd.ExecuteReader
            If sqlda.HasRows Then

                sqlda.Read()
                If Not sqlda.IsDBNull(sqlda.GetOrdinal("templateid")) Then
                    Me.protemplateid = sqlda(sqlda.GetOrdinal("templateid"))
                End If
                If Not sqlda.IsDBNull(sqlda.GetOrdinal("parmid")) Then
                    Me.proparmid = sqlda(sqlda.GetOrdinal("parmid"))
                End If
                If Not sqlda.IsDBNull(sqlda.GetOrdinal("source")) Then
                    Me.prosource = sqlda(sqlda.GetOrdinal("source"))
                End If
                If Not sqlda.IsDBNull(sqlda.GetOrdinal("destination")) Then
                    Me.prodestination = sqlda(sqlda.GetOrdinal("destination"))
                End If
                If Not sqlda.IsDBNull(sqlda.GetOrdinal("datatype")) Then
                    Me.prodatatype = sqlda(sqlda.GetOrdinal("datatype"))
                End If

            End If
        Catch ex As System.Exception
            Me.[Exception] = ex
        Finally
            Try
                ' A reader left as Nothing because an earlier step failed makes Close throw here;
                ' the inner Try absorbs that so the connection still closes.
                sqlda.Close()
            Catch ex As System.Exception
            End Try
            Try
                MyCon.Close()
            Catch ex As System.Exception
            End Try
        End Try
    End Sub

    Public Property templateid() As Integer
        Get
            Return Me.protemplateid
        End Get
        Set(value As Integer)
            Me.protemplateid = value
            Me.dirtytemplateid = True
        End Set
    End Property

    Public Property parmid() As Integer
        Get
            Return Me.proparmid
        End Get
        Set(value As Integer)
            Me.proparmid = value
            Me.dirtyparmid = True
        End Set
    End Property

    Public Property source() As String
        Get
            Return Me.prosource
        End Get
        Set(value As String)
            Me.prosource = value
            Me.dirtysource = True
        End Set
    End Property

    Public Property destination() As String
        Get
            Return Me.prodestination
        End Get
        Set(value As String)
            Me.prodestination = value
            Me.dirtydestination = True
        End Set
    End Property

    ''' <summary>
    ''' Exposed as SqlDbType but stored as an Integer and converted implicitly in both directions.
    ''' The default -1 is not a defined SqlDbType member, so a row never given a datatype reports -1
    ''' cast to the enum. Insert and Update send the stored integer as an Int parameter.
    ''' </summary>
    Public Property datatype() As System.Data.SqlDbType
        Get
            Return Me.prodatatype
        End Get
        Set(value As System.Data.SqlDbType)
            Me.prodatatype = value
            Me.dirtydatatype = True
        End Set
    End Property

    ''' <summary>
    ''' True when any of the five setters has run since construction or the last ResetDirty.
    ''' </summary>
    Public ReadOnly Property IsDirty() As Boolean
        Get
            Return Me.dirtytemplateid Or Me.dirtyparmid Or Me.dirtysource Or Me.dirtydestination Or Me.dirtydatatype
        End Get
    End Property

    ''' <summary>
    ''' The collection loader calls this after filling each row; otherwise the flags are cleared
    ''' only when a caller calls it.
    ''' </summary>
    Public Sub ResetDirty()
        Me.dirtytemplateid = False
        Me.dirtyparmid = False
        Me.dirtysource = False
        Me.dirtydestination = False
        Me.dirtydatatype = False
    End Sub

    ''' <summary>
    ''' parmid is not sent. The first column of the first row the procedure returns is taken as the
    ''' new parmid. Example: a row with templateid 7 whose insert returns 15 ends with parmid 15 and
    ''' templateid 7, with its dirty flags unchanged. If no row comes back, reading column 0 throws,
    ''' parmid keeps its old value and the exception is stored.
    ''' </summary>
    Public Sub Insert()
        Me.[Exception] = Nothing
        Dim MyCon As SqlClient.SqlConnection = Nothing
        Dim sqlda As SqlClient.SqlDataReader = Nothing
        Dim sqlprm As SqlClient.SqlParameter = Nothing

        Try
            MyCon = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Me.[Exception])
            If MyCon.State <> ConnectionState.Open Then Throw New System.Exception("Can not connect to the database.")

            Dim sqlcmd As SqlClient.SqlCommand = MyCon.CreateCommand

            sqlprm = New SqlClient.SqlParameter
            sqlprm.ParameterName = "templateid"
            sqlprm.SqlDbType = SqlDbType.Int
            sqlprm.SqlValue = Me.protemplateid
            sqlcmd.Parameters.Add(sqlprm)

            sqlprm = New SqlClient.SqlParameter
            sqlprm.ParameterName = "source"
            sqlprm.SqlDbType = SqlDbType.NVarChar
            sqlprm.SqlValue = Me.prosource
            sqlcmd.Parameters.Add(sqlprm)

            sqlprm = New SqlClient.SqlParameter
            sqlprm.ParameterName = "destination"
            sqlprm.SqlDbType = SqlDbType.NVarChar
            sqlprm.SqlValue = Me.prodestination
            sqlcmd.Parameters.Add(sqlprm)

            sqlprm = New SqlClient.SqlParameter
            sqlprm.ParameterName = "datatype"
            sqlprm.SqlDbType = SqlDbType.Int
            sqlprm.SqlValue = Me.prodatatype
            sqlcmd.Parameters.Add(sqlprm)

            sqlcmd.CommandTimeout = 120
            sqlcmd.CommandText = "efs_INStblTemplateParameter"
            sqlcmd.CommandType = CommandType.StoredProcedure
            sqlda = sqlcmd.ExecuteReader

            sqlda.Read()
            Me.proparmid = sqlda(0)

        Catch ex As System.Exception
            Me.[Exception] = ex
        Finally
            Try
                sqlda.Close()
            Catch ex As System.Exception
            End Try
            Try
                MyCon.Close()
            Catch ex As System.Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' All five fields are sent whatever the dirty flags say, so an unset field goes out with its
    ''' default of -1 or an empty string; the flags are not cleared afterwards.
    ''' </summary>
    Public Sub Update()
        Me.[Exception] = Nothing
        Dim MyCon As SqlClient.SqlConnection = Nothing
        Dim sqlprm As SqlClient.SqlParameter = Nothing

        Try
            MyCon = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Me.[Exception])
            If MyCon.State <> ConnectionState.Open Then Throw New System.Exception("Can not connect to the database.")

            Dim sqlcmd As SqlClient.SqlCommand = MyCon.CreateCommand

            sqlprm = New SqlClient.SqlParameter
            sqlprm.ParameterName = "templateid"
            sqlprm.SqlDbType = SqlDbType.Int
            sqlprm.SqlValue = Me.protemplateid
            sqlcmd.Parameters.Add(sqlprm)

            sqlprm = New SqlClient.SqlParameter
            sqlprm.ParameterName = "parmid"
            sqlprm.SqlDbType = SqlDbType.Int
            sqlprm.SqlValue = Me.proparmid
            sqlcmd.Parameters.Add(sqlprm)

            sqlprm = New SqlClient.SqlParameter
            sqlprm.ParameterName = "source"
            sqlprm.SqlDbType = SqlDbType.NVarChar
            sqlprm.SqlValue = Me.prosource
            sqlcmd.Parameters.Add(sqlprm)

            sqlprm = New SqlClient.SqlParameter
            sqlprm.ParameterName = "destination"
            sqlprm.SqlDbType = SqlDbType.NVarChar
            sqlprm.SqlValue = Me.prodestination
            sqlcmd.Parameters.Add(sqlprm)

            sqlprm = New SqlClient.SqlParameter
            sqlprm.ParameterName = "datatype"
            sqlprm.SqlDbType = SqlDbType.Int
            sqlprm.SqlValue = Me.prodatatype
            sqlcmd.Parameters.Add(sqlprm)

            sqlcmd.CommandTimeout = 120
            sqlcmd.CommandText = "efs_UPDtblTemplateParameter"
            sqlcmd.CommandType = CommandType.StoredProcedure
            ' The affected-row count is ignored, so a parmid that matches nothing finishes with
            ' Exception still Nothing.
            sqlcmd.ExecuteNonQuery()

        Catch ex As System.Exception
            Me.[Exception] = ex
        Finally
            Try
                MyCon.Close()
            Catch ex As System.Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Only parmid identifies the row, and templateid is not sent. A row that was never loaded or
    ''' inserted sends -1, and the object keeps its values after the delete.
    ''' </summary>
    Public Sub Delete()
        Me.[Exception] = Nothing
        Dim MyCon As SqlClient.SqlConnection = Nothing
        Dim sqlprm As SqlClient.SqlParameter = Nothing

        Try
            MyCon = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Me.[Exception])
            If MyCon.State <> ConnectionState.Open Then Throw New System.Exception("Can not connect to the database.")

            Dim sqlcmd As SqlClient.SqlCommand = MyCon.CreateCommand

            sqlprm = New SqlClient.SqlParameter
            sqlprm.ParameterName = "parmid"
            sqlprm.SqlDbType = SqlDbType.Int
            sqlprm.SqlValue = Me.proparmid
            sqlcmd.Parameters.Add(sqlprm)

            sqlcmd.CommandTimeout = 120
            sqlcmd.CommandText = "efs_DELtblTemplateParameter"
            sqlcmd.CommandType = CommandType.StoredProcedure
            sqlcmd.ExecuteNonQuery()

        Catch ex As System.Exception
            Me.[Exception] = ex
        Finally
            ' Only the connection is opened here, so it is the only thing closed; any failure
            ' while closing is absorbed so that it never replaces an exception already stored.
            Try
                MyCon.Close()
            Catch ex As System.Exception
            End Try
        End Try
    End Sub

End Class
