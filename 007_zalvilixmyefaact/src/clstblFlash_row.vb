' Holds the display settings of one Flash object tied to a schedule, loads them from the support
' database by schedule id, and saves or removes them through stored procedures. Loading happens in
' the constructor that takes a schedule id. The parameterless constructor leaves every field at
' its default so that a new row can be filled through properties and then inserted. Three
' collections of attributes, parameters and variables hang off the row and are rebuilt whenever a
' schedule id is read or assigned. Every database call opens its own connection and reports
' failure through the public Exception field instead of throwing.
Imports zalvilix
Imports System.Data.SqlClient
Imports SqlParameter = System.Data.SqlClient.SqlParameter
Imports zalvilix.sql


Public Class clstblFlash_row
    ''' <summary>
    ''' Holds the error from the last load, insert, update or delete, or Nothing when it succeeded.
    ''' It is reset at the start of each of those calls.
    ''' </summary>
    Public Exception As Exception = Nothing
    ''' <summary>
    ''' These three collections stay Nothing until a schedule id is loaded or assigned. Insert,
    ''' Update and Delete here never save or remove their contents.
    ''' </summary>
    Public Attributes As clstblFlashCollection = Nothing
    Public Parameters As clstblFlashCollection = Nothing
    Public Variables As clstblFlashCollection = Nothing

    Private proCollectionType As clstblFlash.FlashCollection
    ''' <summary>
    ''' The -1 defaults on the integer fields mark values that were never loaded or set. When
    ''' saving, only the three border fields turn -1 into a database NULL; the rest send -1 as a
    ''' number.
    ''' </summary>
    Private proScheduleId As Int32 = -1
    Private proBackColor As Int32 = -1
    Private proBorderColor As Int32 = -1
    Private proBorderStyle As Int32 = -1
    Private proBorderWidth As Int32 = -1
    Private proFlashUrl As String = String.Empty
    Private proHeight As Int32 = -1
    Private proLoop As Boolean = False
    Private proMenu As Boolean = False
    Private proPlay As Boolean = False
    Private proQuaility As Int32 = -1
    Private proRequiredFlashVersion As String = String.Empty
    Private proShowGetFlashPlayer As Boolean = False
    Private proUseExpressInstall As Boolean = False
    Private proWidth As Int32 = -1
    Private proWMode As Int32 = -1
    ''' <summary>
    ''' Starts at 1 rather than -1, and it is the only loaded field read without a null check.
    ''' </summary>
    Private proSecurityLevel As Integer = 1

    ''' <summary>
    ''' Leaves all fields at their defaults and the collections at Nothing. Setting ScheduleId is
    ''' what creates the collections.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Loads the row for the given schedule id by running efs_GETtblFlash. On any failure the
    ''' object is still constructed and the error is left in Exception, so callers must test it
    ''' before trusting the fields.
    ''' </summary>
    Public Sub New(ScheduleId As Int32)
        ' Reset before loading. It stays Nothing only when the connection, the query and every
        ' field read all succeed.
        Me.Exception = Nothing

        Dim oConnection As SqlConnection = Nothing
        Dim oDataReader As SqlDataReader = Nothing
        Dim oParameter As SqlParameter = Nothing
        Try
            oConnection = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Me.Exception)

            ' A connection that is not in the Open state is turned into an exception, so it
            ' follows the same path to Exception as a query failure.
            If oConnection.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            Dim oCommand As SqlCommand = oConnection.CreateCommand

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "ScheduleId"
            oParameter.SqlDbType = SqlDbType.Int
            ' The argument is used only to select the row. proScheduleId is later set from the
            ' returned column, not from this value.
            oParameter.SqlValue = ScheduleId
            oCommand.Parameters.Add(oParameter)


            oCommand.CommandTimeout = 120
            oCommand.CommandText = "efs_GETtblFlash"
            oCommand.CommandType = CommandType.StoredProcedure
            oDataReader = oCommand.ExecuteReader

            ' Only the first returned row is read. When the procedure returns no rows, every field
            ' keeps its default and the collections stay Nothing.
            If oDataReader.HasRows Then
                oDataReader.Read()


                ' The collections are created only when the row has a schedule id. They are built
                ' from the id read from the row, not from the argument passed in.
                If Not oDataReader.IsDBNull(oDataReader.GetOrdinal("ScheduleId")) Then
                    ' The reader returns each value as Object, and it is converted implicitly to
                    ' the field's type. A column value that cannot convert raises an exception,
                    ' which ends up in Exception with the fields read so far already set.
                    Me.proScheduleId = oDataReader(oDataReader.GetOrdinal("ScheduleId"))
                    Me.Attributes = New clstblFlashCollection(clstblFlash.FlashCollection.Attribute, Me.proScheduleId)
                    Me.Parameters = New clstblFlashCollection(clstblFlash.FlashCollection.Parameter, Me.proScheduleId)
                    Me.Variables = New clstblFlashCollection(clstblFlash.FlashCollection.Variable, Me.proScheduleId)
                End If
                ' Each nullable column is checked separately, so a NULL leaves that field at its
                ' default. For example, a NULL Height keeps proHeight at -1.
                If Not oDataReader.IsDBNull(oDataReader.GetOrdinal("BackColor")) Then
                    Me.proBackColor = oDataReader(oDataReader.GetOrdinal("BackColor"))
                End If
                If Not oDataReader.IsDBNull(oDataReader.GetOrdinal("BorderColor")) Then
                    Me.proBorderColor = oDataReader(oDataReader.GetOrdinal("BorderColor"))
                End If
                If Not oDataReader.IsDBNull(oDataReader.GetOrdinal("BorderStyle")) Then
                    Me.proBorderStyle = oDataReader(oDataReader.GetOrdinal("BorderStyle"))
                End If
                If Not oDataReader.IsDBNull(oDataReader.GetOrdinal("BorderWidth")) Then
                    Me.proBorderWidth = oDataReader(oDataReader.GetOrdinal("BorderWidth"))
                End If
                If Not oDataReader.IsDBNull(oDataReader.GetOrdinal("FlashUrl")) Then
                    Me.proFlashUrl = oDataReader(oDataReader.GetOrdinal("FlashUrl"))
                End If
                If Not oDataReader.IsDBNull(oDataReader.GetOrdinal("Height")) Then
                    Me.proHeight = oDataReader(oDataReader.GetOrdinal("Height"))
                End If
                If Not oDataReader.IsDBNull(oDataReader.GetOrdinal("Loop")) Then
                    Me.proLoop = oDataReader(oDataReader.GetOrdinal("Loop"))
                End If
                If Not oDataReader.IsDBNull(oDataReader.GetOrdinal("Menu")) Then
                    Me.proMenu = oDataReader(oDataReader.GetOrdinal("Menu"))
                End If
                If Not oDataReader.IsDBNull(oDataReader.GetOrdinal("Play")) Then
                    Me.proPlay = oDataReader(oDataReader.GetOrdinal("Play"))
                End If
                ' GetOrdinal looks the column up by this exact spelling and throws if the result
                ' set has no column of that name, so the name here must match the database.
                If Not oDataReader.IsDBNull(oDataReader.GetOrdinal("Quaility")) Then
                    Me.proQuaility = oDataReader(oDataReader.GetOrdinal("Quaility"))
                End If
                If Not oDataReader.IsDBNull(oDataReader.GetOrdinal("RequiredFlashVersion")) Then
                    Me.proRequiredFlashVersion = oDataReader(oDataReader.GetOrdinal("RequiredFlashVersion"))
                End If
                If Not oDataReader.IsDBNull(oDataReader.GetOrdinal("ShowGetFlashPlayer")) Then
                    Me.proShowGetFlashPlayer = oDataReader(oDataReader.GetOrdinal("ShowGetFlashPlayer"))
                End If
                If Not oDataReader.IsDBNull(oDataReader.GetOrdinal("UseExpressInstall")) Then
                    Me.proUseExpressInstall = oDataReader(oDataReader.GetOrdinal("UseExpressInstall"))
                End If
                If Not oDataReader.IsDBNull(oDataReader.GetOrdinal("Width")) Then
                    Me.proWidth = oDataReader(oDataReader.GetOrdinal("Width"))
                End If
                If Not oDataReader.IsDBNull(oDataReader.GetOrdinal("WMode")) Then
                    Me.proWMode = oDataReader(oDataReader.GetOrdinal("WMode"))
                End If

                ' Read without an IsDBNull test, so a NULL SecurityLevel makes the conversion
                ' throw after all earlier fields are filled. That leaves a partly loaded object,
                ' with the error in Exception.
                Me.proSecurityLevel = oDataReader(oDataReader.GetOrdinal("SecurityLevel"))
            End If
        Catch ex As Exception
            Me.Exception = ex
        Finally
            ' The reader is closed before the connection. Each close is wrapped so that a reader
            ' or connection that was never created, because an earlier step failed, cannot raise a
            ' new exception here.
            Try
                oDataReader.Close()
            Catch ex As Exception

            End Try
            Try
                oConnection.Close()
            Catch ex As Exception

            End Try
        End Try
    End Sub

    Public Property SecurityLevel As Integer
        Get
            Return Me.proSecurityLevel
        End Get
        Set(value As Integer)
            Me.proSecurityLevel = value
        End Set
    End Property

    ''' <summary>
    ''' Assigning a schedule id always builds three new collections for it, even when the id is
    ''' unchanged, and replaces any collection objects the row held before.
    ''' </summary>
    Public Property ScheduleId As Int32
        Get
            Return proScheduleId
        End Get
        Set(value As Int32)
            proScheduleId = value
            Me.Attributes = New clstblFlashCollection(clstblFlash.FlashCollection.Attribute, Me.proScheduleId)
            Me.Parameters = New clstblFlashCollection(clstblFlash.FlashCollection.Parameter, Me.proScheduleId)
            Me.Variables = New clstblFlashCollection(clstblFlash.FlashCollection.Variable, Me.proScheduleId)
        End Set
    End Property
    Public Property BackColor As Int32
        Get
            Return proBackColor
        End Get
        Set(value As Int32)
            proBackColor = value
        End Set
    End Property
    Public Property BorderColor As Int32
        Get
            Return proBorderColor
        End Get
        Set(value As Int32)
            proBorderColor = value
        End Set
    End Property
    Public Property BorderStyle As Int32
        Get
            Return proBorderStyle
        End Get
        Set(value As Int32)
            proBorderStyle = value
        End Set
    End Property
    Public Property BorderWidth As Int32
        Get
            Return proBorderWidth
        End Get
        Set(value As Int32)
            proBorderWidth = value
        End Set
    End Property
    Public Property FlashUrl As String
        Get
            Return proFlashUrl
        End Get
        Set(value As String)
            proFlashUrl = value
        End Set
    End Property
    Public Property Height As Int32
        Get
            Return proHeight
        End Get
        Set(value As Int32)
            proHeight = value
        End Set
    End Property
    ''' <summary>
    ''' Backed by the same field that is loaded from, and saved to, the Loop column.
    ''' </summary>
    Public Property LoopVideo As Boolean
        Get
            Return proLoop
        End Get
        Set(value As Boolean)
            proLoop = value
        End Set
    End Property
    Public Property Menu As Boolean
        Get
            Return proMenu
        End Get
        Set(value As Boolean)
            proMenu = value
        End Set
    End Property
    Public Property Play As Boolean
        Get
            Return proPlay
        End Get
        Set(value As Boolean)
            proPlay = value
        End Set
    End Property
    Public Property Quaility As Int32
        Get
            Return proQuaility
        End Get
        Set(value As Int32)
            proQuaility = value
        End Set
    End Property
    Public Property RequiredFlashVersion As String
        Get
            Return proRequiredFlashVersion
        End Get
        Set(value As String)
            proRequiredFlashVersion = value
        End Set
    End Property
    Public Property ShowGetFlashPlayer As Boolean
        Get
            Return proShowGetFlashPlayer
        End Get
        Set(value As Boolean)
            proShowGetFlashPlayer = value
        End Set
    End Property
    Public Property UseExpressInstall As Boolean
        Get
            Return proUseExpressInstall
        End Get
        Set(value As Boolean)
            proUseExpressInstall = value
        End Set
    End Property
    Public Property Width As Int32
        Get
            Return proWidth
        End Get
        Set(value As Int32)
            proWidth = value
        End Set
    End Property
    Public Property WMode As Int32
        Get
            Return proWMode
        End Get
        Set(value As Int32)
            proWMode = value
        End Set
    End Property

    ''' <summary>
    ''' Sends all seventeen fields as parameters to efs_INStblFlash in one call. The three
    ''' collections are not part of the insert.
    ''' </summary>
    Public Sub Insert()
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
            oParameter.ParameterName = "ScheduleId"
            oParameter.SqlDbType = SqlDbType.Int
            ' The schedule id is sent even if it is still -1, since nothing here checks that one
            ' was assigned.
            oParameter.SqlValue = Me.proScheduleId
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "BackColor"
            oParameter.SqlDbType = SqlDbType.Int
            oParameter.SqlValue = Me.proBackColor
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            With oParameter
                .ParameterName = "BorderColor"
                .SqlDbType = SqlDbType.Int
                ' A border value left at -1 is sent as NULL. For example, BorderColor -1 becomes
                ' DBNull, while BorderColor 0 is sent as 0.
                If Me.proBorderColor = -1 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = Me.proBorderColor
                End If
            End With
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            With oParameter
                .ParameterName = "BorderStyle"
                .SqlDbType = SqlDbType.Int
                If Me.proBorderStyle = -1 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = Me.proBorderStyle
                End If
            End With
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            With oParameter
                .ParameterName = "BorderWidth"
                .SqlDbType = SqlDbType.Int
                If Me.proBorderWidth = -1 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = Me.proBorderWidth
                End If
            End With
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "FlashUrl"
            oParameter.SqlDbType = SqlDbType.NVarChar
            oParameter.SqlValue = Me.proFlashUrl
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "Height"
            oParameter.SqlDbType = SqlDbType.Int
            ' Unlike the border fields, Height, BackColor, Width, WMode and Quaility pass -1
            ' through unchanged when they were never set.
            oParameter.SqlValue = Me.proHeight
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "Loop"
            ' Boolean fields are sent as Bit, so their False defaults are saved as 0.
            oParameter.SqlDbType = SqlDbType.Bit
            oParameter.SqlValue = Me.proLoop
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "Menu"
            oParameter.SqlDbType = SqlDbType.Bit
            oParameter.SqlValue = Me.proMenu
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "Play"
            oParameter.SqlDbType = SqlDbType.Bit
            oParameter.SqlValue = Me.proPlay
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "Quaility"
            oParameter.SqlDbType = SqlDbType.Int
            oParameter.SqlValue = Me.proQuaility
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "RequiredFlashVersion"
            oParameter.SqlDbType = SqlDbType.NVarChar
            oParameter.SqlValue = Me.proRequiredFlashVersion
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "ShowGetFlashPlayer"
            oParameter.SqlDbType = SqlDbType.Bit
            oParameter.SqlValue = Me.proShowGetFlashPlayer
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "UseExpressInstall"
            oParameter.SqlDbType = SqlDbType.Bit
            oParameter.SqlValue = Me.proUseExpressInstall
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "Width"
            oParameter.SqlDbType = SqlDbType.Int
            oParameter.SqlValue = Me.proWidth
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "WMode"
            oParameter.SqlDbType = SqlDbType.Int
            oParameter.SqlValue = Me.proWMode
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "SecurityLevel"
            oParameter.SqlDbType = SqlDbType.Int
            oParameter.SqlValue = Me.proSecurityLevel
            oCommand.Parameters.Add(oParameter)

            ' Gives the procedure up to 120 seconds before the command times out.
            oCommand.CommandTimeout = 120
            oCommand.CommandText = "efs_INStblFlash"
            oCommand.CommandType = CommandType.StoredProcedure
            oCommand.ExecuteNonQuery()
        Catch ex As Exception
            Me.Exception = ex
        Finally
            ' Closing is wrapped so that a failure there, or a connection that was never created,
            ' does not overwrite the error stored by the Catch.
            Try
                oConnection.Close()
            Catch ex As Exception

            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Sends exactly the same seventeen parameters as Insert; only the procedure name differs. A
    ''' change to one parameter list must therefore be made in both methods.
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
            oParameter.ParameterName = "ScheduleId"
            oParameter.SqlDbType = SqlDbType.Int
            oParameter.SqlValue = Me.proScheduleId
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "BackColor"
            oParameter.SqlDbType = SqlDbType.Int
            oParameter.SqlValue = Me.proBackColor
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            With oParameter
                .ParameterName = "BorderColor"
                .SqlDbType = SqlDbType.Int
                ' The same -1 to NULL rule as in Insert applies, so a border value set back to -1
                ' is written as NULL.
                If Me.proBorderColor = -1 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = Me.proBorderColor
                End If
            End With
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            With oParameter
                .ParameterName = "BorderStyle"
                .SqlDbType = SqlDbType.Int
                If Me.proBorderStyle = -1 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = Me.proBorderStyle
                End If
            End With
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            With oParameter
                .ParameterName = "BorderWidth"
                .SqlDbType = SqlDbType.Int
                If Me.proBorderWidth = -1 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = Me.proBorderWidth
                End If
            End With
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "FlashUrl"
            oParameter.SqlDbType = SqlDbType.NVarChar
            oParameter.SqlValue = Me.proFlashUrl
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "Height"
            oParameter.SqlDbType = SqlDbType.Int
            oParameter.SqlValue = Me.proHeight
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "Loop"
            oParameter.SqlDbType = SqlDbType.Bit
            oParameter.SqlValue = Me.proLoop
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "Menu"
            oParameter.SqlDbType = SqlDbType.Bit
            oParameter.SqlValue = Me.proMenu
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "Play"
            oParameter.SqlDbType = SqlDbType.Bit
            oParameter.SqlValue = Me.proPlay
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "Quaility"
            oParameter.SqlDbType = SqlDbType.Int
            oParameter.SqlValue = Me.proQuaility
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "RequiredFlashVersion"
            oParameter.SqlDbType = SqlDbType.NVarChar
            oParameter.SqlValue = Me.proRequiredFlashVersion
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "ShowGetFlashPlayer"
            oParameter.SqlDbType = SqlDbType.Bit
            oParameter.SqlValue = Me.proShowGetFlashPlayer
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "UseExpressInstall"
            oParameter.SqlDbType = SqlDbType.Bit
            oParameter.SqlValue = Me.proUseExpressInstall
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "Width"
            oParameter.SqlDbType = SqlDbType.Int
            oParameter.SqlValue = Me.proWidth
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "WMode"
            oParameter.SqlDbType = SqlDbType.Int
            oParameter.SqlValue = Me.proWMode
            oCommand.Parameters.Add(oParameter)

            oParameter = New SqlClient.SqlParameter
            oParameter.ParameterName = "SecurityLevel"
            oParameter.SqlDbType = SqlDbType.Int
            oParameter.SqlValue = Me.proSecurityLevel
            oCommand.Parameters.Add(oParameter)

            oCommand.CommandTimeout = 120
            oCommand.CommandText = "efs_UPDtblFlash"
            oCommand.CommandType = CommandType.StoredProcedure
            ' Any failure is stored in Exception and nothing is rethrown, so the caller can tell
            ' whether the row was written only by checking that field.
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
    ''' Sends only the schedule id to efs_DELtblFlash. The row's other fields and its collections
    ''' are not passed.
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
            oParameter.ParameterName = "ScheduleId"
            oParameter.SqlDbType = SqlDbType.Int
            oParameter.SqlValue = Me.proScheduleId
            oCommand.Parameters.Add(oParameter)

            oCommand.CommandTimeout = 120
            oCommand.CommandText = "efs_DELtblFlash"
            oCommand.CommandType = CommandType.StoredProcedure
            oCommand.ExecuteNonQuery()
        Catch ex As Exception
            ' As with the other calls, the error is kept rather than thrown, and the object's
            ' fields are left unchanged whether or not the delete succeeded.
            Me.Exception = ex
        Finally
            Try
                oConnection.Close()
            Catch ex As Exception

            End Try
        End Try
    End Sub

End Class
