''' <summary>
''' Loads activation-workstation and authorized-entity records from the support database into keyed
''' dictionaries and per-record objects, and writes single records back through stored procedures or
''' SQL text. Each dictionary class fills itself in its constructor (and, for authorized entities,
''' also in LoadAssigned) by reading a result set and creating one row object per record, while the
''' row classes carry their own Load, Insert, Update and Delete calls. Every database method opens
''' its own connection, stores a caught error in a public Exception field instead of throwing, and
''' closes its reader and connection in Finally. Row fields start at sentinel defaults such as -1,
''' "N\A" and 1 January 1990 for values the database did not supply, and some of these are turned
''' back into NULL or empty values when written.
''' </summary>
Public Class clstblActivationWorkstation
    Inherits Dictionary(Of String, clstblActivationWorkstation_row)
    ''' <summary>
    ''' Holds the error caught by the loading constructor, which does not rethrow, so callers check
    ''' it after construction before trusting the contents.
    ''' </summary>
    Public Exception As Exception
    Sub New()
    End Sub
    ''' <summary>
    ''' Runs Stmt, or the full-table SELECT when Stmt is empty, and adds one row object per record.
    ''' Any custom statement must return the CustomerID, ComputerName, UserName and ActivationDate
    ''' columns, since GetOrdinal fails on a missing name and ends the load with the error stored.
    ''' </summary>
    Sub New(ByVal Stmt As String)
        Dim SC As SqlClient.SqlConnection = Nothing
        Dim SDR As SqlClient.SqlDataReader = Nothing
        Try
            ' Exception is passed to the connection helper as well; the State check below turns
            ' any connection that is not open into a stored error.
            SC = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If SC.State <> ConnectionState.Open Then
                Exception = New Exception("Can not connect to the database.")
                ' Throwing here jumps to the Catch, which stores the same object again, so the
                ' caller sees the connection message.
                Throw Exception
            End If
            Dim SCM As SqlClient.SqlCommand = SC.CreateCommand
            ' CommandTimeout is in seconds, so the query may run up to two minutes.
            SCM.CommandTimeout = 120

            If Stmt.Length = 0 Then
                SCM.CommandText = "SELECT * FROM tblActivationWorkstation"
            Else
                SCM.CommandText = Stmt
            End If
            SCM.CommandType = CommandType.Text


            SDR = SCM.ExecuteReader
            SCM = Nothing
            If SDR.HasRows = True Then
                Do While SDR.Read
                    Dim ROW As New clstblActivationWorkstation_row
                    With ROW
                        ' NULL columns are skipped, so the row keeps its defaults: CustomerID -1,
                        ' empty ComputerName, UserName "N\A" and 1 January 1990.
                        If SDR.IsDBNull(SDR.GetOrdinal("CustomerID")) = False Then .CustomerID = SDR.Item(SDR.GetOrdinal("CustomerID"))
                        If SDR.IsDBNull(SDR.GetOrdinal("ComputerName")) = False Then .ComputerName = SDR.Item(SDR.GetOrdinal("ComputerName"))
                        If SDR.IsDBNull(SDR.GetOrdinal("UserName")) = False Then .UserName = SDR.Item(SDR.GetOrdinal("UserName"))
                        If SDR.IsDBNull(SDR.GetOrdinal("ActivationDate")) = False Then .ActivationDate = SDR.Item(SDR.GetOrdinal("ActivationDate"))
                    End With
                    ' For ComputerName "WS1" and UserName "user1" the key is "WS1_user1"; a NULL
                    ' user name gives "WS1_N\A". A second record with the same pair makes Add
                    ' throw, which stops the loop, keeps the rows read so far and leaves the error
                    ' in Exception.
                    Me.Add(ROW.ComputerName & "_" & ROW.UserName, ROW)
                Loop
            End If

        Catch EX As Exception
            Exception = EX
        Finally
            ' Each close has its own Try, so a failure in the first (for example SDR still Nothing
            ' because the connection failed) does not skip closing the connection, and nothing
            ' from cleanup reaches the caller.
            Try
                SDR.Close()
            Catch ex As Exception
            End Try
            Try
                SC.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub
End Class
''' <summary>
''' One workstation activation record; fields hold sentinel defaults until loaded or set, and
''' Exception receives errors from Load and Delete.
''' </summary>
Public Class clstblActivationWorkstation_row

    Private proCustomerID As Integer = -1
    Private proComputerName As String = String.Empty
    Private proUserName As String = "N\A"
    Private proActivationDate As Date = New DateTime(1990, 1, 1)

    Public Exception As Exception
    Public Property CustomerID As Integer
        Get
            Return proCustomerID
        End Get
        Set(value As Integer)
            proCustomerID = value
        End Set
    End Property
    Public Property ComputerName As String
        Get
            Return proComputerName
        End Get
        Set(value As String)
            proComputerName = value
        End Set
    End Property
    Public Property UserName As String
        Get
            Return proUserName
        End Get
        Set(value As String)
            proUserName = value
        End Set
    End Property
    Public Property ActivationDate As Date
        Get
            Return proActivationDate
        End Get
        Set(value As Date)
            proActivationDate = value
        End Set
    End Property

    ''' <summary>
    ''' Fills this object from the first record that efs_GettblActivationWorkstation returns for the
    ''' current CustomerID, so CustomerID must be set first; with the default, -1 is what gets sent.
    ''' If no record comes back the fields stay as they were.
    ''' </summary>
    Sub Load()
        Dim SC As SqlClient.SqlConnection = Nothing
        Dim SDR As SqlClient.SqlDataReader = Nothing
        Try
            SC = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If SC.State <> ConnectionState.Open Then
                Exception = New Exception("Can not connect to the database.")
                Throw Exception
            End If
            Dim SCM As SqlClient.SqlCommand = SC.CreateCommand
            Dim p0 As New SqlClient.SqlParameter
            p0.ParameterName = "CustomerID"
            p0.SqlDbType = SqlDbType.Int
            p0.SqlValue = proCustomerID
            SCM.Parameters.Add(p0)
            SCM.CommandTimeout = 120
            SCM.CommandText = "efs_GettblActivationWorkstation"
            SCM.CommandType = CommandType.StoredProcedure
            SDR = SCM.ExecuteReader
            If SDR.HasRows Then
                ' Only the first record is read; any further records are ignored.
                SDR.Read()
                If SDR.IsDBNull(SDR.GetOrdinal("CustomerID")) = False Then proCustomerID = SDR.Item(SDR.GetOrdinal("CustomerID"))
                If SDR.IsDBNull(SDR.GetOrdinal("ComputerName")) = False Then proComputerName = SDR.Item(SDR.GetOrdinal("ComputerName"))
                If SDR.IsDBNull(SDR.GetOrdinal("UserName")) = False Then proUserName = SDR.Item(SDR.GetOrdinal("UserName"))
                If SDR.IsDBNull(SDR.GetOrdinal("ActivationDate")) = False Then proActivationDate = SDR.Item(SDR.GetOrdinal("ActivationDate"))

            End If

        Catch ex As Exception
            Exception = ex
        Finally
            Try
                SDR.Close()
            Catch ex As Exception
            End Try
            Try
                SC.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Deletes records matching all three of CustomerID, ComputerName and UserName, so a row whose
    ''' UserName was never set still holds "N\A" and matches records with an empty user name.
    ''' Exception is cleared first, so afterwards it holds only this call's error.
    ''' </summary>
    Sub Delete()
        Exception = Nothing
        Dim SC As SqlClient.SqlConnection = Nothing
        Try
            SC = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If SC.State <> ConnectionState.Open Then
                Exception = New Exception("Can not connect to the database.")
                Throw Exception
            End If

            Dim SCM As SqlClient.SqlCommand = SC.CreateCommand
            SCM.CommandTimeout = 120

            SCM.CommandText = "DELETE FROM tblActivationWorkstation WHERE CustomerID = @CustomerID AND ComputerName = @ComputerName AND UserName = @UserName"
            SCM.Parameters.AddWithValue("@CustomerID", proCustomerID)
            ' If() returns the second argument when the first is Nothing, so a missing computer
            ' name is sent as an empty string.
            SCM.Parameters.AddWithValue("@ComputerName", If(proComputerName, String.Empty))
            ' A user name of "N\A" is sent as an empty string, and so is Nothing.
            SCM.Parameters.AddWithValue("@UserName", IIf(proUserName = "N\A", "", If(proUserName, String.Empty)))
            SCM.CommandType = CommandType.Text
            SCM.ExecuteNonQuery()
            SCM = Nothing

        Catch ex As Exception
            Exception = ex
        Finally
            Try

                SC.Close()

            Catch ex As Exception

            End Try
        End Try

    End Sub
End Class
''' <summary>
''' Authorized entities of one customer keyed by UniqueID, with the same result also kept as a
''' DataTable for GetDataTable.
''' </summary>
Public Class clstblAuthorizedEntity
    Inherits Dictionary(Of Integer, clstblAuthorizedEntity_row)
    ''' <summary>
    ''' Cleared at the start of each load; afterwards holds the error that stopped it, if any.
    ''' </summary>
    Public Exception As Exception = Nothing
    ''' <summary>
    ''' Stays Nothing until a load returns at least one record, since the table is only filled
    ''' inside the HasRows branch.
    ''' </summary>
    Private DT As DataTable = Nothing

    Sub New()


    End Sub
    ''' <summary>
    ''' Runs efs_GettblAuthorizedEntity for CustomerID twice on one connection: the first reader
    ''' builds the row objects, and, only when it returned rows, a second command runs the same
    ''' procedure again so DataTable.Load can consume a fresh result set. A customer with no records
    ''' leaves the dictionary empty and the table Nothing.
    ''' </summary>
    Sub New(ByVal CustomerID As Integer)
        Dim SC As SqlClient.SqlConnection = Nothing
        Dim SDR As SqlClient.SqlDataReader = Nothing
        Dim SCM2 As SqlClient.SqlCommand = Nothing
        Dim SDR2 As SqlClient.SqlDataReader = Nothing
        Dim p0 As SqlClient.SqlParameter = Nothing
        Exception = Nothing

        Try

            SC = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If SC.State <> ConnectionState.Open Then Throw New Exception("Can't connect to the database...")
            Dim SCM As SqlClient.SqlCommand = SC.CreateCommand
            SCM2 = SC.CreateCommand

            p0 = New SqlClient.SqlParameter
            p0.ParameterName = "CustomerID"
            p0.SqlDbType = SqlDbType.Int
            p0.SqlValue = CustomerID
            SCM.Parameters.Add(p0)
            SCM.CommandTimeout = 120
            SCM.CommandText = "efs_GettblAuthorizedEntity"
            SCM.CommandType = CommandType.StoredProcedure
            SDR = SCM.ExecuteReader
            If SDR.HasRows = True Then
                Do While SDR.Read
                    Dim Row As New clstblAuthorizedEntity_row
                    With Row
                        ' Every column except AuthEndDate is assigned without a NULL check, so
                        ' these columns must hold values; a NULL fails the conversion and ends the
                        ' load with the error stored.
                        .UniqueID = SDR.Item(SDR.GetOrdinal("UniqueID"))
                        .AuthorizedEntitityID = SDR.Item(SDR.GetOrdinal("AuthorizedEntityID"))
                        .AuthorizedEntityName = SDR.Item(SDR.GetOrdinal("Name"))
                        .CustomerID = SDR.Item(SDR.GetOrdinal("CustomerID"))
                        .AuthStart = SDR.Item(SDR.GetOrdinal("AuthStartDate"))
                        ' A NULL end date leaves the 1 January 1990 default, which Insert and
                        ' Update turn back into NULL.
                        If SDR.IsDBNull(SDR.GetOrdinal("AuthEndDate")) = False Then .AuthEnd = SDR.Item(SDR.GetOrdinal("AuthEndDate"))
                        ' Setting AuthAuthorizedBy also builds a new clstblContact_row for the
                        ' AuthorizedBy field, once per record read.
                        .AuthAuthorizedBy = SDR.Item(SDR.GetOrdinal("AuthAuthorizedBy"))
                        .AuthCreate = SDR.Item(SDR.GetOrdinal("AuthCreateDate"))
                        .EntityType = SDR.Item(SDR.GetOrdinal("EntityType"))
                    End With
                    ' A duplicate UniqueID makes Add throw and ends the load with the error
                    ' stored.
                    Me.Add(Row.UniqueID, Row)
                Loop

                ' A new parameter object is built for SCM2 rather than reusing p0, because a
                ' SqlParameter can belong to only one parameter collection at a time.
                p0 = New SqlClient.SqlParameter
                p0.ParameterName = "CustomerID"
                p0.SqlDbType = SqlDbType.Int
                p0.SqlValue = CustomerID
                SCM2.Parameters.Add(p0)
                SCM2.CommandTimeout = 120
                SCM2.CommandText = "efs_GettblAuthorizedEntity"
                SCM2.CommandType = CommandType.StoredProcedure
                SDR2 = SCM2.ExecuteReader
                DT = New DataTable
                DT.Load(SDR2)


            End If

        Catch ex As Exception
            Exception = ex
        Finally
            Try
                SDR.Close()
            Catch ex As Exception
            End Try
            Try
                SC.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Returns the table from the last load that returned rows, or Nothing if there has been none.
    ''' </summary>
    Public ReadOnly Property GetDataTable As DataTable
        Get
            Return DT
        End Get
    End Property

    ''' <summary>
    ''' Same two-pass load as the constructor but with efs_GettblAuthorizedEntity_Assigned. It adds
    ''' to whatever the dictionary already holds instead of clearing it, so calling it after the
    ''' constructor with overlapping UniqueIDs ends in a duplicate-key error. DT is replaced only
    ''' when this procedure returns rows.
    ''' </summary>
    Sub LoadAssigned(ByVal CustomerID As Integer)
        Dim SC As SqlClient.SqlConnection = Nothing
        Dim SDR As SqlClient.SqlDataReader = Nothing
        Dim SCM2 As SqlClient.SqlCommand = Nothing
        Dim SDR2 As SqlClient.SqlDataReader = Nothing
        Dim p0 As SqlClient.SqlParameter = Nothing
        Exception = Nothing

        Try

            SC = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If SC.State <> ConnectionState.Open Then Throw New Exception("Can't connect to the database...")
            Dim SCM As SqlClient.SqlCommand = SC.CreateCommand
            SCM2 = SC.CreateCommand

            p0 = New SqlClient.SqlParameter
            p0.ParameterName = "CustomerID"
            p0.SqlDbType = SqlDbType.Int
            p0.SqlValue = CustomerID
            SCM.Parameters.Add(p0)
            SCM.CommandTimeout = 120
            SCM.CommandText = "efs_GettblAuthorizedEntity_Assigned"
            SCM.CommandType = CommandType.StoredProcedure
            SDR = SCM.ExecuteReader
            If SDR.HasRows = True Then
                Do While SDR.Read
                    Dim Row As New clstblAuthorizedEntity_row
                    With Row
                        .UniqueID = SDR.Item(SDR.GetOrdinal("UniqueID"))
                        .AuthorizedEntitityID = SDR.Item(SDR.GetOrdinal("AuthorizedEntityID"))
                        .AuthorizedEntityName = SDR.Item(SDR.GetOrdinal("Name"))
                        .CustomerID = SDR.Item(SDR.GetOrdinal("CustomerID"))
                        .AuthStart = SDR.Item(SDR.GetOrdinal("AuthStartDate"))
                        If SDR.IsDBNull(SDR.GetOrdinal("AuthEndDate")) = False Then .AuthEnd = SDR.Item(SDR.GetOrdinal("AuthEndDate"))
                        .AuthAuthorizedBy = SDR.Item(SDR.GetOrdinal("AuthAuthorizedBy"))
                        .AuthCreate = SDR.Item(SDR.GetOrdinal("AuthCreateDate"))
                        .EntityType = SDR.Item(SDR.GetOrdinal("EntityType"))
                    End With
                    Me.Add(Row.UniqueID, Row)
                Loop

                p0 = New SqlClient.SqlParameter
                p0.ParameterName = "CustomerID"
                p0.SqlDbType = SqlDbType.Int
                p0.SqlValue = CustomerID
                SCM2.Parameters.Add(p0)
                SCM2.CommandTimeout = 120
                SCM2.CommandText = "efs_GettblAuthorizedEntity_Assigned"
                SCM2.CommandType = CommandType.StoredProcedure
                SDR2 = SCM2.ExecuteReader
                DT = New DataTable
                DT.Load(SDR2)


            End If

        Catch ex As Exception
            Exception = ex
        Finally
            Try
                SDR.Close()
            Catch ex As Exception
            End Try
            Try
                SC.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Scans the rows until one has an EntityType equal to the argument and stops there; an empty
    ''' collection gives False.
    ''' </summary>
    Public Function ContainsEntityType(ByVal EntityType As String) As Boolean
        Dim ReturnValue As Boolean = False
        For Each key As Integer In MyBase.Keys
            If MyBase.Item(key).EntityType = EntityType Then
                ReturnValue = True
                Exit For
            End If
        Next
        Return ReturnValue
    End Function

End Class

''' <summary>
''' One authorization of an entity for a customer, with Insert, Update and Delete acting on the
''' table; the dates default to 1 January 1990 as a marker for no value.
''' </summary>
Public Class clstblAuthorizedEntity_row
    Private proUniqueID As Integer = -1
    Private proAuthorizedEntityID As Integer = -1
    Private proAuthorizedEntityName As String = String.Empty
    Private proCustomerID As Integer = -1
    Private proAuthStartDate As Date = New DateTime(1990, 1, 1)
    Private proAuthEndDate As Date = New DateTime(1990, 1, 1)
    Private proAuthCreateDate As Date = New DateTime(1990, 1, 1)
    Private proAuthAuthorizedBy As Integer = -1
    Private proEntityType As String = String.Empty
    ''' <summary>
    ''' Nothing until AuthAuthorizedBy is first set, then replaced on each set.
    ''' </summary>
    Public AuthorizedBy As clstblContact_row = Nothing
    Public Exception As Exception = Nothing

    Public Property UniqueID As Integer
        Get
            Return proUniqueID
        End Get
        Set(value As Integer)
            proUniqueID = value
        End Set
    End Property
    Public Property AuthorizedEntitityID As Integer
        Get
            Return proAuthorizedEntityID
        End Get
        Set(value As Integer)
            proAuthorizedEntityID = value
        End Set
    End Property
    Public Property AuthorizedEntityName As String
        Get
            Return proAuthorizedEntityName
        End Get
        Set(value As String)
            proAuthorizedEntityName = value
        End Set
    End Property
    Public Property CustomerID As Integer
        Get
            Return proCustomerID
        End Get
        Set(value As Integer)
            proCustomerID = value
        End Set
    End Property
    Public Property AuthAuthorizedBy As Integer
        Get
            Return proAuthAuthorizedBy
        End Get
        Set(value As Integer)
            proAuthAuthorizedBy = value
            ' Every assignment creates a new contact row from the id, including -1 if that value
            ' is assigned.
            AuthorizedBy = New clstblContact_row(proAuthAuthorizedBy)
        End Set
    End Property
    Public Property AuthStart As Date
        Get
            Return proAuthStartDate
        End Get
        Set(value As Date)
            proAuthStartDate = value
        End Set
    End Property
    Public Property AuthEnd As Date
        Get
            Return proAuthEndDate
        End Get
        Set(value As Date)
            proAuthEndDate = value
        End Set
    End Property
    Public Property AuthCreate As Date
        Get
            Return proAuthCreateDate
        End Get
        Set(value As Date)
            proAuthCreateDate = value
        End Set
    End Property
    Public Property EntityType As String
        Get
            Return proEntityType
        End Get
        Set(value As String)
            proEntityType = value
        End Set
    End Property

    ''' <summary>
    ''' Adds this authorization through efs_INStblAuthorizedEntity, sending entity id, customer id,
    ''' dates, authorizer and entity type but not UniqueID or name. The procedure's first result row
    ''' supplies both, and they overwrite the local values.
    ''' </summary>
    Sub Insert()

        Dim SC As SqlClient.SqlConnection = Nothing
        Dim SDR As SqlClient.SqlDataReader = Nothing
        Dim p0 As SqlClient.SqlParameter = Nothing

        Exception = Nothing

        Try

            SC = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If SC.State <> ConnectionState.Open Then Throw New Exception("Can't connect to the database...")
            Dim SCM As SqlClient.SqlCommand = SC.CreateCommand

            p0 = New SqlClient.SqlParameter
            p0.ParameterName = "AuthorizedEntityID"
            p0.SqlDbType = SqlDbType.Int
            p0.SqlValue = proAuthorizedEntityID
            SCM.Parameters.Add(p0)
            p0 = New SqlClient.SqlParameter
            p0.ParameterName = "CustomerID"
            p0.SqlDbType = SqlDbType.Int
            p0.SqlValue = proCustomerID
            SCM.Parameters.Add(p0)

            p0 = New SqlClient.SqlParameter
            p0.ParameterName = "AuthStartDate"
            p0.SqlDbType = SqlDbType.DateTime
            p0.SqlValue = proAuthStartDate
            SCM.Parameters.Add(p0)
            p0 = New SqlClient.SqlParameter
            With p0
                .ParameterName = "AuthEndDate"
                .SqlDbType = SqlDbType.DateTime
                ' Comparing .Date means any time on 1 January 1990 counts as the marker; for
                ' example 1990-01-01 08:30 is also sent as NULL.
                If proAuthEndDate.Date = New DateTime(1990, 1, 1) Then
                    .SqlValue = System.DBNull.Value
                Else
                    .SqlValue = proAuthEndDate
                End If
            End With
            SCM.Parameters.Add(p0)

            p0 = New SqlClient.SqlParameter
            p0.ParameterName = "AuthAuthorizedBy"
            p0.SqlDbType = SqlDbType.Int
            p0.SqlValue = proAuthAuthorizedBy
            SCM.Parameters.Add(p0)

            p0 = New SqlClient.SqlParameter
            p0.ParameterName = "EntityType"
            p0.SqlDbType = SqlDbType.VarChar
            p0.SqlValue = proEntityType
            SCM.Parameters.Add(p0)

            SCM.CommandTimeout = 120
            SCM.CommandText = "efs_INStblAuthorizedEntity"
            SCM.CommandType = CommandType.StoredProcedure
            SDR = SCM.ExecuteReader
            ' Read's result is not checked, so the procedure must return a row with the new id in
            ' column 0 and the entity name in column 1; otherwise Item throws, the error lands in
            ' Exception and UniqueID keeps its old value.
            SDR.Read()
            proUniqueID = SDR.Item(0)
            proAuthorizedEntityName = SDR.Item(1)

        Catch ex As Exception
            Exception = ex
        Finally
            Try
                SDR.Close()
            Catch ex As Exception
            End Try
            Try
                SC.Close()
            Catch ex As Exception
            End Try
        End Try

    End Sub
    ''' <summary>
    ''' Changes only the start and end dates of the record with this UniqueID; other fields are not
    ''' sent, so edits to them are not saved by this call.
    ''' </summary>
    Sub Update()

        Dim SC As SqlClient.SqlConnection = Nothing
        Dim p0 As SqlClient.SqlParameter = Nothing
        Exception = Nothing

        Try

            SC = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If SC.State <> ConnectionState.Open Then Throw New Exception("Can't connect to the database...")
            Dim SCM As SqlClient.SqlCommand = SC.CreateCommand

            p0 = New SqlClient.SqlParameter
            p0.ParameterName = "UniqueID"
            p0.SqlDbType = SqlDbType.Int
            p0.SqlValue = proUniqueID
            SCM.Parameters.Add(p0)

            p0 = New SqlClient.SqlParameter
            p0.ParameterName = "AuthStartDate"
            p0.SqlDbType = SqlDbType.DateTime
            p0.SqlValue = proAuthStartDate
            SCM.Parameters.Add(p0)
            p0 = New SqlClient.SqlParameter
            With p0
                .ParameterName = "AuthEndDate"
                .SqlDbType = SqlDbType.DateTime
                ' As in Insert, the marker date is sent as NULL so an unset end date stays empty
                ' in the table.
                If proAuthEndDate.Date = New DateTime(1990, 1, 1) Then
                    .SqlValue = System.DBNull.Value
                Else
                    .SqlValue = proAuthEndDate
                End If
            End With
            SCM.Parameters.Add(p0)

            SCM.CommandTimeout = 120
            SCM.CommandText = "efs_UPDtblAuthorizedEntity"
            SCM.CommandType = CommandType.StoredProcedure
            SCM.ExecuteNonQuery()

        Catch ex As Exception
            Exception = ex
        Finally
            Try
                SC.Close()
            Catch ex As Exception
            End Try
        End Try


    End Sub
    ''' <summary>
    ''' Removes the record with this UniqueID; with the default, the statement targets UniqueID -1.
    ''' </summary>
    Sub Delete()

        Dim SC As SqlClient.SqlConnection = Nothing
        Exception = Nothing

        Try

            SC = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If SC.State <> ConnectionState.Open Then Throw New Exception("Can't connect to the database...")
            Dim SCM As SqlClient.SqlCommand = SC.CreateCommand
            SCM.CommandTimeout = 120
            ' The integer is formatted into the text, so UniqueID 42 gives "WHERE UniqueID = 42".
            SCM.CommandText = "DELETE FROM tblAuthorizedEntity WHERE UniqueID = " & proUniqueID.ToString
            SCM.CommandType = CommandType.Text
            SCM.ExecuteNonQuery()
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                SC.Close()
            Catch ex As Exception
            End Try
        End Try

    End Sub
End Class
