' Represents one event type record and moves it between the object and the support database
' through stored procedures. The Integer constructor fills the fields from the get procedure, and
' the property setters change fields and raise one dirty flag per field. Insert, Update, Delete
' and AssociateProduct each open their own connection, send the current field values as
' parameters, and close it again. None of these methods throws to the caller: each first clears
' the public Exception field and stores any caught failure there, so callers must check Exception
' after every call.
Option Explicit On

Imports Microsoft.VisualBasic
Imports zalvilix.sql

Public Class clstblEventType_row

    ''' <summary>
    ''' Holds the error from the most recent constructor or database call; Nothing means that call
    ''' finished without a caught exception.
    ''' </summary>
    Public Exception As Exception = Nothing

    ''' <summary>
    ''' -1 marks a record not yet loaded or inserted; it stays -1 when the get procedure returns no
    ''' rows, and Update, Delete and AssociateProduct then send -1 as the id.
    ''' </summary>
    Private proEventTypeId As Integer = -1
    Private proEventType As String = String.Empty
    Private proResourceUrl As String = String.Empty
    Private proEventDesc As String = String.Empty
    ''' <summary>
    ''' The default is built by formatting the literal date with the current culture's short date
    ''' pattern, appending a fixed clock time and parsing the text back, so the result is that date
    ''' at 08:00; the end time below is built the same way with 05:00 PM, giving 17:00.
    ''' </summary>
    Private proDefaultStartTime As DateTime = DateTime.Parse(#1/1/1990#.Date.ToShortDateString & " 08:00:00 AM")
    Private proDefaultEndTime As DateTime = DateTime.Parse(#1/1/1990#.Date.ToShortDateString & " 05:00:00 PM")
    Private proRmdrThreshold As Integer = 0
    Private proRmdrActive As Boolean = False

    ''' <summary>
    ''' Each flag is set by its property setter even when the new value equals the old one; Insert
    ''' reads the ResourceUrl and EventDesc flags to choose between NULL and the field value.
    ''' </summary>
    Private dirtyEventTypeId As Boolean = False
    Private dirtyEventType As Boolean = False
    Private dirtyResourceUrl As Boolean = False
    Private dirtyEventDesc As Boolean = False
    Private dirtyDefaultStartTime As Boolean = False
    Private dirtyDefaultEndTime As Boolean = False
    Private dirtyRmdrThreshold As Boolean = False
    Private dirtyRmdrActive As Boolean = False

    Sub New()
    End Sub

    ''' <summary>
    ''' Loads the record for EventTypeId by writing the fields directly, not through the properties,
    ''' so the dirty flags stay False after loading; if no row comes back, every field keeps its
    ''' initializer value and Exception stays Nothing, leaving EventTypeId at -1.
    ''' </summary>
    Sub New(EventTypeId As Integer)
        Exception = Nothing
        Dim Conn As SqlClient.SqlConnection = Nothing
        Dim SqlReader As SqlClient.SqlDataReader = Nothing
        Dim Param As SqlClient.SqlParameter
        Try
            'open the database connection
            Conn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            ' A connection that is not open is turned into an exception, so the Catch below
            ' records it in Exception and no command runs.
            If Conn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            'build the select command object and parameters
            Dim cmd As SqlClient.SqlCommand = Conn.CreateCommand
            Param = New SqlClient.SqlParameter
            Param.ParameterName = "EventTypeId"
            Param.SqlDbType = SqlDbType.Int
            Param.SqlValue = EventTypeId
            cmd.Parameters.Add(Param)

            'initialize command object properties
            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_GETtblEventType"
            cmd.CommandType = CommandType.StoredProcedure

            'execute command
            SqlReader = cmd.ExecuteReader
            ' Only the first row is read; any further rows from the procedure are ignored.
            If SqlReader.HasRows = True Then
                SqlReader.Read()
                ' These four columns are copied only when not NULL, so a NULL leaves the field at
                ' its initializer value: -1 for the id and an empty string for the text fields.
                If SqlReader.IsDBNull(SqlReader.GetOrdinal("EventTypeId")) = False Then proEventTypeId = SqlReader.Item(SqlReader.GetOrdinal("EventTypeId"))
                If SqlReader.IsDBNull(SqlReader.GetOrdinal("EventType")) = False Then proEventType = SqlReader.Item(SqlReader.GetOrdinal("EventType"))
                If SqlReader.IsDBNull(SqlReader.GetOrdinal("ResourceUrl")) = False Then proResourceUrl = SqlReader.Item(SqlReader.GetOrdinal("ResourceUrl"))
                If SqlReader.IsDBNull(SqlReader.GetOrdinal("EventDesc")) = False Then proEventDesc = SqlReader.Item(SqlReader.GetOrdinal("EventDesc"))
                ' The time, threshold and active columns are assigned without a NULL check, so the
                ' get procedure has to return values for them.
                proDefaultStartTime = SqlReader.Item(SqlReader.GetOrdinal("DefaultStartTime"))
                proDefaultEndTime = SqlReader.Item(SqlReader.GetOrdinal("DefaultEndTime"))
                proRmdrThreshold = SqlReader.Item(SqlReader.GetOrdinal("RmdrThreshold"))
                proRmdrActive = SqlReader.Item(SqlReader.GetOrdinal("RmdrActive"))
            End If

        Catch ex As Exception
            'handle any error that may have occurred.
            Exception = ex
        Finally
            'cleanup
            Try : SqlReader.Close() : Catch : End Try
            ' The connection close has its own Try, separate from the reader close above, so a
            ' reader that is still Nothing after an early failure does not stop the connection
            ' from closing.
            Try : Conn.Close() : Catch : End Try
        End Try
    End Sub

    Public Property EventTypeId() As Integer
        Get
            Return proEventTypeId
        End Get
        Set(value As Integer)
            proEventTypeId = value
            dirtyEventTypeId = True
        End Set
    End Property

    Public Property EventType() As String
        Get
            Return proEventType
        End Get
        Set(value As String)
            proEventType = value
            dirtyEventType = True
        End Set
    End Property

    Public Property ResourceUrl() As String
        Get
            Return proResourceUrl
        End Get
        Set(value As String)
            proResourceUrl = value
            dirtyResourceUrl = True
        End Set
    End Property

    Public Property EventDesc() As String
        Get
            Return proEventDesc
        End Get
        Set(value As String)
            proEventDesc = value
            dirtyEventDesc = True
        End Set
    End Property

    Public Property DefaultStartTime() As DateTime
        Get
            Return proDefaultStartTime
        End Get
        Set(value As DateTime)
            proDefaultStartTime = value
            dirtyDefaultStartTime = True
        End Set
    End Property

    Public Property DefaultEndTime() As DateTime
        Get
            Return proDefaultEndTime
        End Get
        Set(value As DateTime)
            proDefaultEndTime = value
            dirtyDefaultEndTime = True
        End Set
    End Property

    Public Property RmdrThreshold() As Integer
        Get
            Return proRmdrThreshold
        End Get
        Set(value As Integer)
            proRmdrThreshold = value
            dirtyRmdrThreshold = True
        End Set
    End Property

    Public Property RmdrActive() As Boolean
        Get
            Return proRmdrActive
        End Get
        Set(value As Boolean)
            proRmdrActive = value
            dirtyRmdrActive = True
        End Set
    End Property

    ''' <summary>
    ''' True when any setter has run since construction or the last ResetDirty; the flags are
    ''' combined with Or, so one edited field is enough.
    ''' </summary>
    Public ReadOnly Property IsDirty() As Boolean
        Get
            Return dirtyEventTypeId Or dirtyEventType Or dirtyResourceUrl Or dirtyEventDesc Or dirtyDefaultStartTime Or dirtyDefaultEndTime Or dirtyRmdrThreshold Or dirtyRmdrActive
        End Get
    End Property

    ''' <summary>
    ''' Clears all eight flags; Insert and Update do not clear them, so call this after a save if
    ''' IsDirty should report only later edits.
    ''' </summary>
    Public Sub ResetDirty()
        dirtyEventTypeId = False
        dirtyEventType = False
        dirtyResourceUrl = False
        dirtyEventDesc = False
        dirtyDefaultStartTime = False
        dirtyDefaultEndTime = False
        dirtyRmdrThreshold = False
        dirtyRmdrActive = False
    End Sub

    ''' <summary>
    ''' Creates a new record from the current fields; EventTypeId is not sent, and the new id is
    ''' read afterwards from the first column of the first result row.
    ''' </summary>
    Public Sub Insert()
        Exception = Nothing
        Dim Conn As SqlClient.SqlConnection = Nothing
        Dim SqlReader As SqlClient.SqlDataReader = Nothing
        Dim Param As SqlClient.SqlParameter = Nothing
        Try
            'open the database connection
            Conn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If Conn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            'build the insert command object and parameters
            Dim cmd As SqlClient.SqlCommand = Conn.CreateCommand
            Param = New SqlClient.SqlParameter
            Param.ParameterName = "EventType"
            Param.SqlDbType = SqlDbType.NVarChar
            Param.SqlValue = proEventType
            cmd.Parameters.Add(Param)
            Param = New SqlClient.SqlParameter
            With Param
                .ParameterName = "ResourceUrl"
                .SqlDbType = SqlDbType.NVarChar
                ' ResourceUrl is sent as NULL unless its setter has been called. For example,
                ' setting ResourceUrl to an empty string sends an empty string here, while Update
                ' sends NULL for the same value because it checks the length instead.
                If dirtyResourceUrl = False Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proResourceUrl
                End If
            End With
            cmd.Parameters.Add(Param)
            Param = New SqlClient.SqlParameter
            With Param
                .ParameterName = "EventDesc"
                .SqlDbType = SqlDbType.NVarChar
                ' EventDesc follows the same dirty-flag rule as ResourceUrl.
                If dirtyEventDesc = False Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proEventDesc
                End If
            End With
            cmd.Parameters.Add(Param)
            Param = New SqlClient.SqlParameter
            Param.ParameterName = "DefaultStartTime"
            Param.SqlDbType = SqlDbType.DateTime
            ' The times, RmdrThreshold and RmdrActive are always sent, so an untouched object
            ' inserts the initializer defaults: 08:00, 17:00, 0 and False.
            Param.SqlValue = proDefaultStartTime
            cmd.Parameters.Add(Param)
            Param = New SqlClient.SqlParameter
            Param.ParameterName = "DefaultEndTime"
            Param.SqlDbType = SqlDbType.DateTime
            Param.SqlValue = proDefaultEndTime
            cmd.Parameters.Add(Param)
            Param = New SqlClient.SqlParameter
            Param.ParameterName = "RmdrThreshold"
            Param.SqlDbType = SqlDbType.Int
            Param.SqlValue = proRmdrThreshold
            cmd.Parameters.Add(Param)
            Param = New SqlClient.SqlParameter
            Param.ParameterName = "RmdrActive"
            Param.SqlDbType = SqlDbType.Bit
            Param.SqlValue = proRmdrActive
            cmd.Parameters.Add(Param)

            'initialize command object properties
            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_INStblEventType"
            cmd.CommandType = CommandType.StoredProcedure

            'execute command and read the new id
            SqlReader = cmd.ExecuteReader
            SqlReader.Read()
            ' The new id is written to the field directly, so dirtyEventTypeId is unchanged and
            ' the insert does not by itself make IsDirty True.
            proEventTypeId = SqlReader.Item(0)

        Catch ex As Exception
            'handle any error that may have occurred.
            Exception = ex
        Finally
            'cleanup
            Try : SqlReader.Close() : Catch : End Try
            Try : Conn.Close() : Catch : End Try
        End Try
    End Sub

    ''' <summary>
    ''' Overwrites the record identified by the current EventTypeId with every field, whether or not
    ''' it is dirty; the dirty flags are neither read nor cleared.
    ''' </summary>
    Public Sub Update()
        Exception = Nothing
        Dim Conn As SqlClient.SqlConnection = Nothing
        Dim Param As SqlClient.SqlParameter = Nothing
        Try
            'open the database connection
            Conn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If Conn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            'build the update command object and parameters
            Dim cmd As SqlClient.SqlCommand = Conn.CreateCommand
            Param = New SqlClient.SqlParameter
            Param.ParameterName = "EventTypeId"
            Param.SqlDbType = SqlDbType.Int
            Param.SqlValue = proEventTypeId
            cmd.Parameters.Add(Param)
            Param = New SqlClient.SqlParameter
            Param.ParameterName = "EventType"
            Param.SqlDbType = SqlDbType.NVarChar
            Param.SqlValue = proEventType
            cmd.Parameters.Add(Param)
            Param = New SqlClient.SqlParameter
            With Param
                .ParameterName = "ResourceUrl"
                .SqlDbType = SqlDbType.NVarChar
                ' An empty string is sent as NULL whatever the dirty state is: ResourceUrl set to
                ' an empty string stores NULL, and any non-empty value is sent as it is.
                If proResourceUrl.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proResourceUrl
                End If
            End With
            cmd.Parameters.Add(Param)
            Param = New SqlClient.SqlParameter
            With Param
                .ParameterName = "EventDesc"
                .SqlDbType = SqlDbType.NVarChar
                ' EventDesc uses the same empty-to-NULL rule.
                If proEventDesc.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proEventDesc
                End If
            End With
            cmd.Parameters.Add(Param)
            Param = New SqlClient.SqlParameter
            Param.ParameterName = "DefaultStartTime"
            Param.SqlDbType = SqlDbType.DateTime
            Param.SqlValue = proDefaultStartTime
            cmd.Parameters.Add(Param)
            Param = New SqlClient.SqlParameter
            Param.ParameterName = "DefaultEndTime"
            Param.SqlDbType = SqlDbType.DateTime
            Param.SqlValue = proDefaultEndTime
            cmd.Parameters.Add(Param)
            Param = New SqlClient.SqlParameter
            Param.ParameterName = "RmdrThreshold"
            Param.SqlDbType = SqlDbType.Int
            Param.SqlValue = proRmdrThreshold
            cmd.Parameters.Add(Param)
            Param = New SqlClient.SqlParameter
            Param.ParameterName = "RmdrActive"
            Param.SqlDbType = SqlDbType.Bit
            Param.SqlValue = proRmdrActive
            cmd.Parameters.Add(Param)

            'initialize command object properties
            cmd.CommandTimeout = 120
            ' The procedure runs through ExecuteNonQuery below, and its affected-row count is not
            ' checked, so an id that matches no record does not by itself set Exception.
            cmd.CommandText = "efs_UPDtblEventType"
            cmd.CommandType = CommandType.StoredProcedure

            'execute command
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            'handle any error that may have occurred.
            Exception = ex
        Finally
            'cleanup
            Try : Conn.Close() : Catch : End Try
        End Try
    End Sub

    ''' <summary>
    ''' Deletes by the current EventTypeId only; the field values remain in the object afterwards
    ''' and are not reset.
    ''' </summary>
    Public Sub Delete()
        Exception = Nothing
        Dim Conn As SqlClient.SqlConnection = Nothing
        Dim Param As SqlClient.SqlParameter = Nothing
        Try
            'open the database connection
            Conn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If Conn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            'build the delete command object and parameters
            Dim cmd As SqlClient.SqlCommand = Conn.CreateCommand
            Param = New SqlClient.SqlParameter
            Param.ParameterName = "EventTypeId"
            Param.SqlDbType = SqlDbType.Int
            Param.SqlValue = proEventTypeId
            cmd.Parameters.Add(Param)

            'initialize command object properties
            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_DELtblEventType"
            cmd.CommandType = CommandType.StoredProcedure

            'execute command
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            'handle any error that may have occurred.
            Exception = ex
        Finally
            'cleanup
            Try : Conn.Close() : Catch : End Try
        End Try
    End Sub


#Region "Row level event code"
    '------------------------------------------------------------------------
    '   Code above this line is generated
    '------------------------------------------------------------------------

    Public Sub AssociateProduct(ProductID As Integer)
        ' Links this event type to ProductID by passing both ids to the product-event insert
        ' procedure; the event type id should come from a load or an Insert, because it is -1
        ' otherwise.
        Exception = Nothing
        Dim Conn As SqlClient.SqlConnection = Nothing
        Dim Param As SqlClient.SqlParameter = Nothing
        Try
            'open the database connection
            Conn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If Conn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            'build the insert command object and parameters
            Dim cmd As SqlClient.SqlCommand = Conn.CreateCommand
            Param = New SqlClient.SqlParameter
            Param.ParameterName = "EventTypeId"
            Param.SqlDbType = SqlDbType.Int
            Param.SqlValue = proEventTypeId
            cmd.Parameters.Add(Param)
            Param = New SqlClient.SqlParameter
            Param.ParameterName = "ProductID"
            Param.SqlDbType = SqlDbType.Int
            Param.SqlValue = ProductID
            cmd.Parameters.Add(Param)

            'initialize command object properties
            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_INStblProductEvent"
            cmd.CommandType = CommandType.StoredProcedure

            'execute command
            cmd.ExecuteNonQuery()


        Catch ex As Exception
            'handle any error that may have occurred.
            Exception = ex
        Finally
            'cleanup
            Try : Conn.Close() : Catch : End Try
        End Try
    End Sub

#End Region

End Class
