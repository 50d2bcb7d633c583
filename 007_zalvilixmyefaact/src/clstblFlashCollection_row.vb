' Stores one name/value item that belongs to a schedule within a collection of a given kind, and
' writes it to the support database through three stored procedures. The collection kind is fixed
' when the object is constructed. The schedule id, name and value are set through properties
' before Insert, Update or Delete is called. Each of those methods opens its own connection,
' builds typed parameters from the current fields, runs one procedure and closes the connection,
' so no connection is held between calls. None of them throws; a failure is left in the public
' Exception field.
Imports zalvilix
Imports System.Data.SqlClient
Imports SqlParameter = System.Data.SqlClient.SqlParameter
Imports zalvilix.sql


Public Class clstblFlashCollection_row
    ''' <summary>
    ''' Holds the error from the most recent Insert, Update or Delete, or Nothing when that call
    ''' succeeded. The methods never rethrow, so callers must check this field after each call.
    ''' </summary>
    Public Exception As Exception = Nothing

    ''' <summary>
    ''' Stays -1 until it is assigned, and -1 is then passed to the procedures as it is.
    ''' </summary>
    Private proScheduleId As Int32 = -1
    Private proName As String = String.Empty
    Private proValue As String = String.Empty
    ''' <summary>
    ''' Set only by the constructor, so an item cannot be moved to another collection kind after it
    ''' is created.
    ''' </summary>
    Private proCollectionType As clstblFlash.FlashCollection

    Public Sub New(CollectionType As clstblFlash.FlashCollection)
        proCollectionType = CollectionType
    End Sub

    Public Property ScheduleId As Int32
        Get
            Return proScheduleId
        End Get
        Set(value As Int32)
            proScheduleId = value
        End Set
    End Property
    Public Property Name As String
        Get
            Return proName
        End Get
        Set(value As String)
            proName = value
        End Set
    End Property
    Public Property Value As String
        Get
            Return proValue
        End Get
        Set(value As String)
            proValue = value
        End Set
    End Property

    Public Sub Insert()
        ' Cleared first so that an error left by an earlier call is not mistaken for one from this
        ' call.
        Me.Exception = Nothing

        Dim oConnection As SqlConnection = Nothing
        Dim oParameter As SqlParameter = Nothing

        Try
            oConnection = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Me.Exception)

            ' A connection that did not open is turned into an exception so it takes the same path
            ' as any other failure. If no connection object came back, reading State throws and is
            ' caught the same way.
            If oConnection.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            Dim oCommand As SqlCommand = oConnection.CreateCommand

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "CollectionType"
            oParameter.SqlDbType = SqlDbType.Int
            ' The enumeration member is sent as its underlying integer to match the Int parameter
            ' type.
            oParameter.SqlValue = Me.proCollectionType
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "ScheduleId"
            oParameter.SqlDbType = SqlDbType.Int
            oParameter.SqlValue = Me.proScheduleId
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "Name"
            oParameter.SqlDbType = SqlDbType.NVarChar
            oParameter.SqlValue = Me.proName
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "Value"
            oParameter.SqlDbType = SqlDbType.NVarChar
            oParameter.SqlValue = Me.proValue
            oCommand.Parameters.Add(oParameter)

            ' Gives the procedure up to 120 seconds before the command times out.
            oCommand.CommandTimeout = 120
            oCommand.CommandText = "efs_INSFlashCollectionItem"
            oCommand.CommandType = CommandType.StoredProcedure
            oCommand.ExecuteNonQuery()
        Catch ex As Exception
            Me.Exception = ex
        Finally
            ' Close runs in its own Try so that a failure there, including a connection that was
            ' never created, does not replace the error already stored.
            Try
                oConnection.Close()
            Catch ex As Exception

            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Sends the same four parameters as Insert, with only the procedure name differing, so the two
    ''' lists must be changed together.
    ''' </summary>
    Public Sub Update()
        Me.Exception = Nothing

        Dim oConnection As SqlConnection = Nothing
        Dim oParameter As SqlParameter = Nothing

        Try
            oConnection = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Me.Exception)

            If oConnection.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            Dim oCommand As SqlCommand = oConnection.CreateCommand

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "CollectionType"
            oParameter.SqlDbType = SqlDbType.Int
            oParameter.SqlValue = Me.proCollectionType
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "ScheduleId"
            oParameter.SqlDbType = SqlDbType.Int
            oParameter.SqlValue = Me.proScheduleId
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "Name"
            oParameter.SqlDbType = SqlDbType.NVarChar
            oParameter.SqlValue = Me.proName
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "Value"
            oParameter.SqlDbType = SqlDbType.NVarChar
            oParameter.SqlValue = Me.proValue
            oCommand.Parameters.Add(oParameter)

            oCommand.CommandTimeout = 120
            oCommand.CommandText = "efs_UPDFlashCollectionItem"
            oCommand.CommandType = CommandType.StoredProcedure
            oCommand.ExecuteNonQuery()
        Catch ex As Exception
            Me.Exception = ex
        Finally
            Try
                oConnection.Close()
            Catch ex As Exception

            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Sends only the collection type, schedule id and name; the item's Value is not passed to the
    ''' delete procedure.
    ''' </summary>
    Public Sub Delete()
        Me.Exception = Nothing

        Dim oConnection As SqlConnection = Nothing
        Dim oParameter As SqlParameter = Nothing

        Try
            oConnection = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Me.Exception)

            If oConnection.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            Dim oCommand As SqlCommand = oConnection.CreateCommand

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "CollectionType"
            oParameter.SqlDbType = SqlDbType.Int
            oParameter.SqlValue = Me.proCollectionType
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "ScheduleId"
            oParameter.SqlDbType = SqlDbType.Int
            oParameter.SqlValue = Me.proScheduleId
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "Name"
            oParameter.SqlDbType = SqlDbType.NVarChar
            oParameter.SqlValue = Me.proName
            oCommand.Parameters.Add(oParameter)


            oCommand.CommandTimeout = 120
            oCommand.CommandText = "efs_DELFlashCollectionItem"
            oCommand.CommandType = CommandType.StoredProcedure
            oCommand.ExecuteNonQuery()
        Catch ex As Exception
            Me.Exception = ex
        Finally
            Try
                oConnection.Close()
            Catch ex As Exception

            End Try
        End Try
    End Sub


End Class
