' Loads, updates and inserts a single transaction row through three stored procedures, holding its
' columns in private fields exposed as plain properties. The TransID constructor fills the fields
' from the first row the read procedure returns. Update writes the action, status, visibility and
' extra-info fields back for the current TransID. Insert creates a row and stores the returned id
' in TransID, so Update can follow it on the same object. The constructor, Update and Insert each
' catch their errors into the public Exception field, which callers have to inspect afterwards. An
' EventTypeId of -1 stands for a database null in both directions.
Imports System.Data.SqlClient
Imports SqlParameter = System.Data.SqlClient.SqlParameter
Imports Zalvilix.sql


Imports zalvilix.security

Public Class clstblTransaction_row
    'local variable(s) to hold property value(s)
    Private proTransID As Integer = -1  'local copy
    Private proTransTypeID As Integer = -1 'local copy
    ''' <summary>
    ''' Nothing for a Date is DateTime.MinValue, which is what the two string outputs show for a
    ''' date that was never loaded.
    ''' </summary>
    Private proTransCreateDate As Date = Nothing 'local copy
    ''' <summary>
    ''' Stays at the minimum date when the stored action date is null; Update never sends this field
    ''' and sends the current time instead.
    ''' </summary>
    Private proTransActionDate As Date = Nothing 'local copy
    ''' <summary>
    ''' Kept at -1, and TransAccepted at False, when the loaded row has no action date, because
    ''' those columns are then not read.
    ''' </summary>
    Private proTransActionBy As Integer = -1 'local copy
    Private proTransAccepted As Boolean = False  'local copy
    Private proTransComplete As Boolean = False  'local copy
    Private proOrigCustomerID As Integer = -1 'local copy
    Private proDestCustomerID As Integer = -1 'local copy
    Private proOrigName As String = String.Empty
    Private proDestName As String = String.Empty
    Private proIsPrimaryContact As Boolean = False
    Private proTransType As String = String.Empty
    Private proTransDesc As String = String.Empty
    Private proDirectionToUser As String = String.Empty

    ''' <summary>
    ''' -1 means no event type: the constructor leaves it at -1 for a null column, and Update and
    ''' Insert send -1 as a database null.
    ''' </summary>
    Private proEventTypeId As Integer = -1 'local copy
    Private proVisible As Boolean = True
    Private proOtherInfo As String = String.Empty

    ''' <summary>
    ''' Receives the error from a failing load, update or insert instead of it being thrown; it is
    ''' also passed to the connection helper. Only failures assign it in this class, so it keeps a
    ''' value left by an earlier call.
    ''' </summary>
    Public Exception As Exception = Nothing 'local copy

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Each transaction row is unique.
    ''' </summary>
    Public Sub New(ByVal TransID As Integer)
        Dim SQLClientConnection As SqlConnection = Nothing
        Dim SQLReader As SqlDataReader = Nothing
        Dim SQLParam As SqlParameter = Nothing

        Try
            SQLClientConnection = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            ' A connection that is not open is turned into an exception, so the command is never
            ' run on it and the Catch records the failure.
            If SQLClientConnection.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database...")
            End If
            With SQLClientConnection.CreateCommand
                SQLParam = New SqlParameter
                SQLParam.ParameterName = "TransID"
                SQLParam.SqlDbType = SqlDbType.Int
                SQLParam.SqlValue = TransID
                .Parameters.Add(SQLParam)

                .CommandTimeout = 120
                .CommandText = "efs_GettblTransaction_1"
                .CommandType = CommandType.StoredProcedure
                SQLReader = .ExecuteReader
            End With

            ' Only the first returned row is used; any further rows are ignored.
            SQLReader.Read()
            proTransID = SQLReader.Item(SQLReader.GetOrdinal("TransID"))
            proTransTypeID = SQLReader.Item(SQLReader.GetOrdinal("TransTypeID"))
            proTransCreateDate = SQLReader.Item(SQLReader.GetOrdinal("TransCreateDate"))
            ' Action date, accepted flag and action-by are read together only when the action date
            ' is present, so a null date leaves the other two at their defaults even if their
            ' columns hold values.
            If SQLReader.IsDBNull(SQLReader.GetOrdinal("TransActionDate")) = False Then
                proTransActionDate = SQLReader.Item(SQLReader.GetOrdinal("TransActionDate"))
                proTransAccepted = SQLReader.Item(SQLReader.GetOrdinal("TransAccepted"))
                proTransActionBy = SQLReader.Item(SQLReader.GetOrdinal("TransActionBy"))
            End If
            proTransComplete = SQLReader.Item(SQLReader.GetOrdinal("TransComplete"))
            proOrigCustomerID = SQLReader.Item(SQLReader.GetOrdinal("OrigCustomerID"))
            ' These string columns are assigned without a null check, so a null name, type,
            ' description or direction stops the load at that column, with the earlier fields
            ' already set.
            proOrigName = SQLReader.Item(SQLReader.GetOrdinal("OrigName"))
            proDestCustomerID = SQLReader.Item(SQLReader.GetOrdinal("DestCustomerID"))
            proDestName = SQLReader.Item(SQLReader.GetOrdinal("DestName"))
            proIsPrimaryContact = SQLReader.Item(SQLReader.GetOrdinal("IsPrimary"))
            proTransType = SQLReader.Item(SQLReader.GetOrdinal("TransType"))
            proTransDesc = SQLReader.Item(SQLReader.GetOrdinal("TransDesc"))
            proDirectionToUser = SQLReader.Item(SQLReader.GetOrdinal("DirectionToUser"))

            If SQLReader.IsDBNull(SQLReader.GetOrdinal("EventTypeId")) = False Then
                proEventTypeId = SQLReader.Item(SQLReader.GetOrdinal("EventTypeId"))
            End If
            proVisible = SQLReader.Item(SQLReader.GetOrdinal("Visible"))

            ' A null OtherInfo leaves the empty string, which Update and Insert later send as an
            ' empty string rather than null.
            If SQLReader.IsDBNull(SQLReader.GetOrdinal("OtherInfo")) = False Then
                proOtherInfo = SQLReader.Item(SQLReader.GetOrdinal("OtherInfo"))
            End If

        Catch ex As Exception
            Exception = ex
        Finally
            ' Each close has its own Try, so a Nothing reader after a connection failure does not
            ' keep the connection from being closed; both errors are ignored.
            Try
                SQLReader.Close()
            Catch ex As Exception

            End Try
            Try
                SQLClientConnection.Close()
            Catch ex As Exception

            End Try
        End Try
    End Sub

    Public Property OtherInfo As String
        Get
            Return proOtherInfo
        End Get
        Set(ByVal value As String)
            proOtherInfo = value
        End Set
    End Property

    Public Property TransDesc As String
        Get
            Return proTransDesc
        End Get
        Set(ByVal value As String)
            proTransDesc = value
        End Set
    End Property
    Public Property DirectionToUser As String
        Get
            Return proDirectionToUser
        End Get
        Set(ByVal value As String)
            proDirectionToUser = value
        End Set
    End Property
    Public Property TransType As String
        Get
            Return proTransType
        End Get
        Set(ByVal value As String)
            proTransType = value
        End Set
    End Property

    Public Property IsPrimaryContact As Boolean
        Get
            Return proIsPrimaryContact
        End Get
        Set(ByVal value As Boolean)
            proIsPrimaryContact = value
        End Set
    End Property
    ''' <summary>
    ''' Changing this retargets the next Update to another row; Insert overwrites it with the new
    ''' id.
    ''' </summary>
    Public Property TransID As Integer
        Get
            Return proTransID
        End Get
        Set(ByVal value As Integer)
            proTransID = value
        End Set
    End Property
    Public Property TransTypeID As Integer
        Get
            Return proTransTypeID
        End Get
        Set(ByVal value As Integer)
            proTransTypeID = value
        End Set
    End Property
    Public Property TransCreateDate As Date
        Get
            Return proTransCreateDate
        End Get
        Set(ByVal value As Date)
            proTransCreateDate = value
        End Set
    End Property
    ''' <summary>
    ''' Setting this does not change what Update stores, which is always the time of the call.
    ''' </summary>
    Public Property TransActionDate As Date
        Get
            Return proTransActionDate
        End Get
        Set(ByVal value As Date)
            proTransActionDate = value
        End Set
    End Property
    Public Property TransActionBy As Integer
        Get
            Return proTransActionBy
        End Get
        Set(ByVal value As Integer)
            proTransActionBy = value
        End Set
    End Property

    Public Property TransAccepted As Boolean
        Get
            Return proTransAccepted
        End Get
        Set(ByVal value As Boolean)
            proTransAccepted = value
        End Set
    End Property
    Public Property TransComplete As Boolean
        Get
            Return proTransComplete
        End Get
        Set(ByVal value As Boolean)
            proTransComplete = value
        End Set
    End Property
    Public Property OrigCustomerID As Integer
        Get
            Return proOrigCustomerID
        End Get
        Set(ByVal value As Integer)
            proOrigCustomerID = value
        End Set
    End Property
    Public Property OrigName As String
        Get
            Return proOrigName
        End Get
        Set(ByVal value As String)
            proOrigName = value
        End Set
    End Property

    Public Property DestCustomerID As Integer
        Get
            Return proDestCustomerID
        End Get
        Set(ByVal value As Integer)
            proDestCustomerID = value
        End Set
    End Property
    Public Property DestName As String
        Get
            Return proDestName
        End Get
        Set(ByVal value As String)
            proDestName = value
        End Set
    End Property

    ''' <summary>
    ''' Set to -1 to store a null event type on the next Update or Insert.
    ''' </summary>
    Public Property EventTypeId As Integer
        Get
            Return proEventTypeId
        End Get
        Set(ByVal value As Integer)
            proEventTypeId = value
        End Set
    End Property
    Public Property Visible As Boolean
        Get
            Return proVisible
        End Get
        Set(ByVal value As Boolean)
            proVisible = value
        End Set
    End Property


    ''' <summary>
    ''' Writes the action, status, event type, visibility and other-info fields to the row keyed by
    ''' proTransID. The type and customer ids are not sent, so changing them on the object has no
    ''' effect here.
    ''' </summary>
    Public Sub Update()
        Dim SQLClientConnection As SqlConnection = Nothing
        Dim SQLParam As SqlParameter = Nothing
        Try
            SQLClientConnection = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If SQLClientConnection.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database...")
            End If
            With SQLClientConnection.CreateCommand
                SQLParam = New SqlParameter
                SQLParam.ParameterName = "TransActionDate"
                SQLParam.SqlDbType = SqlDbType.DateTime
                ' The stored action date is the local time of the call, not the TransActionDate
                ' property, and the local field is not updated to match.
                SQLParam.SqlValue = DateTime.Now
                .Parameters.Add(SQLParam)

                SQLParam = New SqlParameter
                SQLParam.ParameterName = "TransActionBy"
                SQLParam.SqlDbType = SqlDbType.Int
                SQLParam.SqlValue = proTransActionBy
                .Parameters.Add(SQLParam)

                SQLParam = New SqlParameter
                SQLParam.ParameterName = "TransAccepted"
                SQLParam.SqlDbType = SqlDbType.Bit
                SQLParam.SqlValue = proTransAccepted
                .Parameters.Add(SQLParam)

                SQLParam = New SqlParameter
                SQLParam.ParameterName = "TransComplete"
                SQLParam.SqlDbType = SqlDbType.Bit
                SQLParam.SqlValue = proTransComplete
                .Parameters.Add(SQLParam)

                SQLParam = New SqlParameter
                SQLParam.ParameterName = "TransID"
                SQLParam.SqlDbType = SqlDbType.Int
                SQLParam.SqlValue = proTransID
                .Parameters.Add(SQLParam)


                SQLParam = New SqlParameter 'Nullable field
                With SQLParam
                    .ParameterName = "EventTypeId"
                    .SqlDbType = SqlDbType.Int
                    ' Same sentinel rule as in Insert: -1 becomes DBNull so the column is stored
                    ' as null, and any other value is sent unchanged.
                    If proEventTypeId = -1 Then
                        .SqlValue = DBNull.Value
                    Else
                        .SqlValue = proEventTypeId
                    End If
                End With
                .Parameters.Add(SQLParam)

                SQLParam = New SqlParameter
                SQLParam.ParameterName = "Visible"
                SQLParam.SqlDbType = SqlDbType.Bit
                SQLParam.SqlValue = proVisible
                .Parameters.Add(SQLParam)

                SQLParam = New SqlParameter
                SQLParam.ParameterName = "OtherInfo"
                SQLParam.SqlDbType = SqlDbType.NVarChar
                SQLParam.SqlValue = proOtherInfo
                .Parameters.Add(SQLParam)

                .CommandTimeout = 120
                .CommandText = "efs_UPDtblTransaction_1"
                .CommandType = CommandType.StoredProcedure
                .ExecuteNonQuery()
            End With
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                ' Only the connection needs closing, since ExecuteNonQuery leaves no reader open.
                SQLClientConnection.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Creates a row from the type, both customer ids, event type, visibility and other info;
    ''' dates, action fields and completion are not sent. The procedure must return the new id as
    ''' the first column of its first row, so a TransID of -1 becomes, say, 57, and a later Update
    ''' on this object changes row 57.
    ''' </summary>
    Public Sub Insert()
        Dim SQLClientConnection As SqlConnection = Nothing
        Dim SQLReader As SqlDataReader = Nothing
        Dim SQLParam As SqlParameter = Nothing

        Try
            SQLClientConnection = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If SQLClientConnection.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database...")
            End If
            With SQLClientConnection.CreateCommand
                SQLParam = New SqlParameter
                SQLParam.ParameterName = "TransTypeID"
                SQLParam.SqlDbType = SqlDbType.Int
                SQLParam.SqlValue = proTransTypeID
                .Parameters.Add(SQLParam)

                SQLParam = New SqlParameter
                SQLParam.ParameterName = "OrigCustomerID"
                SQLParam.SqlDbType = SqlDbType.Int
                SQLParam.SqlValue = proOrigCustomerID
                .Parameters.Add(SQLParam)

                SQLParam = New SqlParameter
                SQLParam.ParameterName = "DestCustomerID"
                SQLParam.SqlDbType = SqlDbType.Int
                SQLParam.SqlValue = proDestCustomerID
                .Parameters.Add(SQLParam)

                SQLParam = New SqlParameter 'Nullable field
                With SQLParam
                    .ParameterName = "EventTypeId"
                    .SqlDbType = SqlDbType.Int
                    If proEventTypeId = -1 Then
                        .SqlValue = DBNull.Value
                    Else
                        .SqlValue = proEventTypeId
                    End If
                End With
                .Parameters.Add(SQLParam)

                SQLParam = New SqlParameter
                SQLParam.ParameterName = "Visible"
                SQLParam.SqlDbType = SqlDbType.Bit
                SQLParam.SqlValue = proVisible
                .Parameters.Add(SQLParam)

                SQLParam = New SqlParameter
                SQLParam.ParameterName = "OtherInfo"
                SQLParam.SqlDbType = SqlDbType.NVarChar
                SQLParam.SqlValue = proOtherInfo
                .Parameters.Add(SQLParam)

                .CommandTimeout = 120
                .CommandText = "efs_INStblTransaction_1"
                .CommandType = CommandType.StoredProcedure
                SQLReader = .ExecuteReader
            End With

            SQLReader.Read()
            ' If no row comes back, Item throws, TransID keeps its old value and the error lands
            ' in Exception.
            proTransID = SQLReader.Item(0)

        Catch ex As Exception
            Exception = ex
        Finally
            Try
                SQLReader.Close()
            Catch ex As Exception

            End Try
            Try
                SQLClientConnection.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub


    ''' <summary>
    ''' Multi-line dump with one padded label per field, each line ending in CRLF; names,
    ''' descriptions, visibility and other info are left out. Unloaded dates print as the minimum
    ''' date in the current culture.
    ''' </summary>
    Public Function ToString_formatted() As String
        Return String.Empty & _
           "TransID        : " & proTransID.ToString & vbCrLf & _
           "TransTypeID    : " & proTransTypeID.ToString & vbCrLf & _
           "TransCreateDate: " & proTransCreateDate.ToString & vbCrLf & _
           "TransActionDate: " & proTransActionDate.ToString & vbCrLf & _
           "TransActionBy  : " & proTransActionBy.ToString & vbCrLf & _
           "TransAccepted  : " & proTransAccepted.ToString & vbCrLf & _
           "TransComplete  : " & proTransComplete.ToString & vbCrLf & _
           "OrigCustomerID : " & proOrigCustomerID.ToString & vbCrLf & _
           "DestCustomerID : " & proDestCustomerID.ToString & vbCrLf & _
           "EventTypeId : " & proEventTypeId.ToString & vbCrLf
    End Function

    ''' <summary>
    ''' Compact form of the same ten fields as Name,value pairs joined by semicolons with none at
    ''' the end, e.g. TransID,57;TransTypeID,3;...;EventTypeId,-1. Dates follow the current culture,
    ''' so the text is not culture-independent.
    ''' </summary>
    Public Overrides Function ToString() As String

        Return String.Empty & _
           "TransID," & proTransID.ToString & ";" & _
           "TransTypeID," & proTransTypeID.ToString & ";" & _
           "TransCreateDate," & proTransCreateDate.ToString & ";" & _
           "TransActionDate," & proTransActionDate.ToString & ";" & _
           "TransActionBy," & proTransActionBy.ToString & ";" & _
           "TransAccepted," & proTransAccepted.ToString & ";" & _
           "TransComplete," & proTransComplete.ToString & ";" & _
           "OrigCustomerID," & proOrigCustomerID.ToString & ";" & _
           "DestCustomerID," & proDestCustomerID.ToString & ";" & _
           "EventTypeId," & proEventTypeId.ToString
    End Function
End Class
