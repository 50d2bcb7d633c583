''' <summary>
''' Holds one template record and moves it between memory and the database through stored
''' procedures. The constructor that takes an id loads the first matching row, Insert writes a new
''' row and takes back the generated id, Update rewrites the row for the current id, and Delete
''' removes it. Each data call opens its own connection and does not throw on failure; it clears the
''' public Exception field first and stores any error there, so callers must check it after every
''' call. The parameter collection is rebuilt whenever an id is read from the database or assigned
''' through the templateid property. Four setters raise dirty flags that IsDirty combines and
''' ResetDirty clears.
''' </summary>
Public Class clstblTemplate_row
    Public Exception As System.Exception = Nothing
    ''' <summary>
    ''' Starts as the instance built by the parameterless constructor of clstblTemplateParameter. It
    ''' is replaced only when a template id is read from the database or assigned through
    ''' templateid, so a template that was never loaded keeps this instance.
    ''' </summary>
    Public tblTemplateParameters As New zalvilix.myefaact.clstblTemplateParameter
    ''' <summary>
    ''' -1 means no row has been loaded or inserted yet. It stays -1 when the lookup finds nothing,
    ''' and Update or Delete would then send -1 as the key.
    ''' </summary>
    Private protemplateid As Integer = -1
    Private protemplate As String = String.Empty
    Private protemplatedesc As String = String.Empty
    ''' <summary>
    ''' -1 stands for no category: Insert and Update send DBNull instead of the number while it is
    ''' still -1.
    ''' </summary>
    Private procategoryid As Integer = -1
    ''' <summary>
    ''' -1 is not a CommandType member and is used here as "unset"; Insert and Update turn it into
    ''' DBNull.
    ''' </summary>
    Private procommandtype As System.Data.CommandType = -1
    ''' <summary>
    ''' An empty string is written as DBNull. A null column is never loaded and leaves this empty,
    ''' so after a round trip empty text and null look the same.
    ''' </summary>
    Private procommandtext As String = String.Empty
    ''' <summary>
    ''' Follows the same empty-to-DBNull rule as commandtext on Insert and Update.
    ''' </summary>
    Private proemailsubject As String = String.Empty
    ''' <summary>
    ''' Unlike the subject, this is sent exactly as it is, even when empty.
    ''' </summary>
    Private proemailformat As String = String.Empty
    Sub New()

    End Sub
    ''' <summary>
    ''' Loads the template with the given id through efs_GETtblTemplate. Only the first row of the
    ''' result is read. When there is no row, every field keeps its initial value, so templateid
    ''' still being -1 is the sign that nothing was found.
    ''' </summary>
    Sub New(templateid As Integer)
        Exception = Nothing
        Dim SQLConn As System.Data.SqlClient.SqlConnection = Nothing
        Dim SQLDR As System.Data.SqlClient.SqlDataReader = Nothing
        Try
            SQLConn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If SQLConn.State <> ConnectionState.Open Then Throw New Exception("Can not connect to the database.")
            Dim SQLCmd As System.Data.SqlClient.SqlCommand = SQLConn.CreateCommand
            Dim SQLParam As New System.Data.SqlClient.SqlParameter
            SQLParam.ParameterName = "templateid"
            SQLParam.SqlDbType = SqlDbType.Int
            SQLParam.SqlValue = templateid
            SQLCmd.Parameters.Add(SQLParam)
            ' Gives the procedure up to 120 seconds; every command in this class uses the same
            ' limit.
            SQLCmd.CommandTimeout = 120
            SQLCmd.CommandText = "efs_GETtblTemplate"
            SQLCmd.CommandType = CommandType.StoredProcedure
            SQLDR = SQLCmd.ExecuteReader
            If SQLDR.HasRows Then
                SQLDR.Read()
                ' The parameter list is reloaded only when the row carries a non-null templateid.
                ' For id 42 the query text becomes "SELECT * FROM tblTemplateParameter WHERE
                ' templateid = 42".
                If Not SQLDR.IsDBNull(SQLDR.GetOrdinal("templateid")) Then
                    protemplateid = SQLDR.Item(SQLDR.GetOrdinal("templateid"))
                    'And get the Parameters
                    tblTemplateParameters = New zalvilix.myefaact.clstblTemplateParameter("SELECT * FROM tblTemplateParameter " & _
                                                                "WHERE templateid = " & protemplateid.ToString)
                End If
                ' Each nullable column is copied only when it is not null, so a null leaves the
                ' field at its initial -1 or empty string.
                If Not SQLDR.IsDBNull(SQLDR.GetOrdinal("template")) Then protemplate = SQLDR.Item(SQLDR.GetOrdinal("template"))
                If Not SQLDR.IsDBNull(SQLDR.GetOrdinal("templatedesc")) Then protemplatedesc = SQLDR.Item(SQLDR.GetOrdinal("templatedesc"))
                If Not SQLDR.IsDBNull(SQLDR.GetOrdinal("categoryid")) Then procategoryid = SQLDR.Item(SQLDR.GetOrdinal("categoryid"))
                ' The stored integer is converted to the enum; for example 1 becomes
                ' CommandType.Text and 4 becomes CommandType.StoredProcedure.
                If Not SQLDR.IsDBNull(SQLDR.GetOrdinal("commandtype")) Then procommandtype = SQLDR.Item(SQLDR.GetOrdinal("commandtype"))
                If Not SQLDR.IsDBNull(SQLDR.GetOrdinal("commandtext")) Then procommandtext = SQLDR.Item(SQLDR.GetOrdinal("commandtext"))
                If Not SQLDR.IsDBNull(SQLDR.GetOrdinal("emailsubject")) Then proemailsubject = SQLDR.Item(SQLDR.GetOrdinal("emailsubject"))
                proemailformat = SQLDR.Item(SQLDR.GetOrdinal("emailformat"))
            End If
        Catch ex As Exception
            Exception = ex
        Finally
            ' If the connection or command failed before ExecuteReader, SQLDR is still Nothing and
            ' Close throws. The empty Catch absorbs that, so the connection below is still closed.
            Try
                SQLDR.Close()
            Catch ex As Exception
            End Try
            Try
                SQLConn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' The setters for commandtype, commandtext, eMailSubject and eMailFormat raise no dirty flag,
    ''' so changing only these leaves IsDirty False.
    ''' </summary>
    Public Property commandtype() As System.Data.CommandType
        Get
            Return procommandtype
        End Get
        Set(ByVal value As System.Data.CommandType)
            procommandtype = value
        End Set
    End Property

    Public Property commandtext() As String
        Get
            Return procommandtext
        End Get
        Set(ByVal value As String)
            procommandtext = value
        End Set
    End Property
    Public Property templateid() As Integer
        Get
            Return protemplateid
        End Get
        Set(ByVal Value As Integer)
            ' Assigning the id at once rebuilds the parameter collection from the database and
            ' then marks the object dirty. The constructor and Insert write the private field
            ' directly, so those paths set no dirty flag.
            protemplateid = Value
            'And get the Parameters
            tblTemplateParameters = New zalvilix.myefaact.clstblTemplateParameter("SELECT * FROM tblTemplateParameter " & _
                                                        "WHERE templateid = " & protemplateid.ToString)
            dirtytemplateid = True
        End Set

    End Property
    Public Property template() As String
        Get
            Return protemplate
        End Get
        Set(ByVal Value As String)
            protemplate = Value
            dirtytemplate = True
        End Set
    End Property
    Public Property templatedesc() As String
        Get
            Return protemplatedesc
        End Get
        Set(ByVal Value As String)
            protemplatedesc = Value
            dirtytemplatedesc = True
        End Set
    End Property
    Public Property categoryid() As Integer
        Get
            Return procategoryid
        End Get
        Set(ByVal Value As Integer)
            procategoryid = Value
            dirtycategoryid = True
        End Set
    End Property

    Public Property eMailSubject() As String
        Get
            Return proemailsubject
        End Get
        Set(ByVal value As String)
            proemailsubject = value
        End Set
    End Property
    Public Property eMailFormat() As String
        Get
            Return proemailformat
        End Get
        Set(ByVal value As String)
            proemailformat = value
        End Set
    End Property

    Dim dirtytemplateid As Boolean = False
    Dim dirtytemplate As Boolean = False
    Dim dirtytemplatedesc As Boolean = False
    Dim dirtycategoryid As Boolean = False
    ''' <summary>
    ''' True when any of the four tracked setters has run since construction or the last ResetDirty.
    ''' Loading from the database writes the private fields directly, so a freshly loaded object
    ''' reports False.
    ''' </summary>
    Public ReadOnly Property IsDirty() As Boolean
        Get
            IsDirty = dirtytemplateid Or dirtytemplate Or dirtytemplatedesc Or dirtycategoryid
        End Get
    End Property
    ''' <summary>
    ''' Clears all four flags. No method in this class calls it, so callers decide when changes
    ''' count as saved.
    ''' </summary>
    Public Sub ResetDirty()
        dirtytemplateid = False
        dirtytemplate = False
        dirtytemplatedesc = False
        dirtycategoryid = False
    End Sub

    ''' <summary>
    ''' Writes the current fields as a new row through efs_INStblTemplate. protemplateid is not
    ''' sent; the first column of the row the procedure returns is taken as the new id.
    ''' </summary>
    Public Sub Insert()
        Exception = Nothing
        'Do the insert
        Dim SQLConn As System.Data.SqlClient.SqlConnection = Nothing
        Dim SQLDR As System.Data.SqlClient.SqlDataReader = Nothing
        Dim SQLParam As System.Data.SqlClient.SqlParameter = Nothing
        Try
            SQLConn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If SQLConn.State <> ConnectionState.Open Then Throw New Exception("Can not connect to the database.")
            Dim SQLCmd As System.Data.SqlClient.SqlCommand = SQLConn.CreateCommand
            SQLParam = New System.Data.SqlClient.SqlParameter
            SQLParam.ParameterName = "template"
            SQLParam.SqlDbType = SqlDbType.NText
            SQLParam.SqlValue = protemplate
            SQLCmd.Parameters.Add(SQLParam)
            SQLParam = New System.Data.SqlClient.SqlParameter
            SQLParam.ParameterName = "templatedesc"
            SQLParam.SqlDbType = SqlDbType.NVarChar
            SQLParam.SqlValue = protemplatedesc
            SQLCmd.Parameters.Add(SQLParam)
            SQLParam = New System.Data.SqlClient.SqlParameter
            With SQLParam
                .ParameterName = "categoryid"
                .SqlDbType = SqlDbType.Int
                ' Here and in the blocks below, -1 or empty text becomes DBNull, so a template
                ' without a category, command type, command text or subject stores nulls rather
                ' than -1 or "".
                If procategoryid = -1 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = procategoryid
                End If
            End With
            SQLCmd.Parameters.Add(SQLParam)
            SQLParam = New System.Data.SqlClient.SqlParameter
            With SQLParam
                .ParameterName = "commandtype"
                .SqlDbType = SqlDbType.Int
                If procommandtype = -1 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = procommandtype
                End If
            End With
            SQLCmd.Parameters.Add(SQLParam)
            SQLParam = New System.Data.SqlClient.SqlParameter
            With SQLParam
                .ParameterName = "commandtext"
                .SqlDbType = SqlDbType.NVarChar
                If procommandtext.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = procommandtext
                End If
            End With
            SQLCmd.Parameters.Add(SQLParam)
            SQLParam = New System.Data.SqlClient.SqlParameter
            With SQLParam
                .ParameterName = "emailsubject"
                .SqlDbType = SqlDbType.NVarChar
                If proemailsubject.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proemailsubject
                End If
            End With
            SQLCmd.Parameters.Add(SQLParam)
            SQLParam = New System.Data.SqlClient.SqlParameter
            SQLParam.ParameterName = "emailformat"
            SQLParam.SqlDbType = SqlDbType.NVarChar
            SQLParam.SqlValue = proemailformat
            SQLCmd.Parameters.Add(SQLParam)

            SQLCmd.CommandTimeout = 120
            SQLCmd.CommandText = "efs_INStblTemplate"
            SQLCmd.CommandType = CommandType.StoredProcedure
            SQLDR = SQLCmd.ExecuteReader()
            SQLDR.Read()
            ' The new id goes straight into the private field, so tblTemplateParameters is not
            ' reloaded and no dirty flag is set. If the procedure returns no row, Item(0) throws,
            ' the error lands in Exception and the id keeps its old value.
            protemplateid = SQLDR.Item(0)
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                SQLDR.Close()
            Catch ex As Exception
            End Try
            Try
                SQLConn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Sends every field, including the current id, to efs_UPDtblTemplate, using the same -1 and
    ''' empty-to-DBNull mapping as Insert, and reads no result. If templateid is still -1, -1 is
    ''' passed as the key.
    ''' </summary>
    Public Sub Update()
        Exception = Nothing
        'Do the Update
        Dim SQLConn As System.Data.SqlClient.SqlConnection = Nothing
        Dim SQLParam As System.Data.SqlClient.SqlParameter = Nothing
        Try
            SQLConn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If SQLConn.State <> ConnectionState.Open Then Throw New Exception("Can not connect to the database.")
            Dim SQLCmd As System.Data.SqlClient.SqlCommand = SQLConn.CreateCommand
            SQLParam = New System.Data.SqlClient.SqlParameter
            SQLParam.ParameterName = "templateid"
            SQLParam.SqlDbType = SqlDbType.Int
            SQLParam.SqlValue = protemplateid
            SQLCmd.Parameters.Add(SQLParam)

            SQLParam = New System.Data.SqlClient.SqlParameter
            SQLParam.ParameterName = "template"
            SQLParam.SqlDbType = SqlDbType.NText
            SQLParam.SqlValue = protemplate
            SQLCmd.Parameters.Add(SQLParam)

            SQLParam = New System.Data.SqlClient.SqlParameter
            SQLParam.ParameterName = "templatedesc"
            SQLParam.SqlDbType = SqlDbType.NVarChar
            SQLParam.SqlValue = protemplatedesc
            SQLCmd.Parameters.Add(SQLParam)

            SQLParam = New System.Data.SqlClient.SqlParameter
            With SQLParam
                .ParameterName = "categoryid"
                .SqlDbType = SqlDbType.Int
                If procategoryid = -1 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = procategoryid
                End If
            End With
            SQLCmd.Parameters.Add(SQLParam)
            SQLParam = New System.Data.SqlClient.SqlParameter
            With SQLParam
                .ParameterName = "commandtype"
                .SqlDbType = SqlDbType.Int
                If procommandtype = -1 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = procommandtype
                End If
            End With
            SQLCmd.Parameters.Add(SQLParam)
            SQLParam = New System.Data.SqlClient.SqlParameter
            With SQLParam
                .ParameterName = "commandtext"
                .SqlDbType = SqlDbType.NVarChar
                If procommandtext.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = procommandtext
                End If
            End With
            SQLCmd.Parameters.Add(SQLParam)

            SQLParam = New System.Data.SqlClient.SqlParameter
            With SQLParam
                .ParameterName = "emailsubject"
                .SqlDbType = SqlDbType.NVarChar
                If proemailsubject.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proemailsubject
                End If
            End With
            SQLCmd.Parameters.Add(SQLParam)

            SQLParam = New System.Data.SqlClient.SqlParameter
            SQLParam.ParameterName = "emailformat"
            SQLParam.SqlDbType = SqlDbType.NVarChar
            SQLParam.SqlValue = proemailformat
            SQLCmd.Parameters.Add(SQLParam)

            SQLCmd.CommandTimeout = 120
            SQLCmd.CommandText = "efs_UPDtblTemplate"
            SQLCmd.CommandType = CommandType.StoredProcedure
            SQLCmd.ExecuteNonQuery()
        Catch ex As Exception
            Exception = ex
        Finally
            ' No reader is opened here, so only the connection needs closing.
            Try
                SQLConn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Removes the row for the current id through efs_DELtblTemplate. The fields and the parameter
    ''' collection in memory are left as they were.
    ''' </summary>
    Sub Delete()
        Exception = Nothing
        'Delete a record
        Dim SQLConn As System.Data.SqlClient.SqlConnection = Nothing
        Dim SQLParam As System.Data.SqlClient.SqlParameter = Nothing
        Try
            SQLConn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If SQLConn.State <> ConnectionState.Open Then Throw New Exception("Can not connect to the database.")
            Dim SQLCmd As System.Data.SqlClient.SqlCommand = SQLConn.CreateCommand
            SQLParam = New System.Data.SqlClient.SqlParameter
            SQLParam.ParameterName = "templateid"
            SQLParam.SqlDbType = SqlDbType.Int
            SQLParam.SqlValue = protemplateid
            SQLCmd.Parameters.Add(SQLParam)
            SQLCmd.CommandTimeout = 120
            SQLCmd.CommandText = "efs_DELtblTemplate"
            SQLCmd.CommandType = CommandType.StoredProcedure
            SQLCmd.ExecuteNonQuery()
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                SQLConn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub
End Class
