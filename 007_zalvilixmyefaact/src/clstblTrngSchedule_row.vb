' Maps one row of the tblTrngSchedule table to an in-memory object that can be loaded, inserted,
' updated and deleted through stored procedures, and can be marked reserved with a direct UPDATE
' statement. The ScheduleId constructor fills the fields from a reader and then loads the related
' customer purchases, which SetStatus counts to work out the training status. Insert and Update
' both call SetStatus while they build their parameters, so the status they save is always
' recomputed and never taken as the caller set it. Every database method reports failure by
' storing the caught exception in the public Exception field instead of throwing. Callers
' therefore need to check that field after each call.
Option Strict Off
Option Explicit On

Imports System.Data
Imports zalvilix.sql

''' <summary>
''' A typical cycle is to construct with an id, or with no arguments and then set properties, then
''' call Insert or Update and check Exception. Unset fields are marked by sentinel values rather
''' than nulls. Insert and Update turn most of those sentinels into DBNull before the values reach
''' the database.
''' </summary>
Public Class clstblTrngSchedule_row
    '   Object for interacting with tblTrngSchedule table

    '***************************************************************
    '   Work fields
    '***************************************************************
    Public Exception As Exception = Nothing

    ''' <summary>
    ''' Purchases is only replaced by LoadPurchases, which the ScheduleId constructor calls after
    ''' the row is read. An object built with the parameterless constructor keeps this freshly
    ''' constructed collection. SetStatus decides between Registering, Full and Open from its Count.
    ''' </summary>
    Public Purchases As New clstblCustomerPurchases()
    ''' <summary>
    ''' Flash is rebuilt with the current ScheduleId by the loading constructor and by the
    ''' ScheduleId setter. Until one of those runs, it is a default instance that is not tied to any
    ''' schedule.
    ''' </summary>
    Public Flash As New clstblFlash_row()


    '***************************************************************
    '   Field values
    '***************************************************************
    Private proScheduleId As Integer = -1
    ''' <summary>
    ''' -1 is the "not set" sentinel for every integer id and user field. Insert and Update send
    ''' DBNull in place of -1 for EventTypeId (Insert only), the instructors, and the modified-by
    ''' and assigned-by fields.
    ''' </summary>
    Private proEventTypeId As Integer = -1
    ''' <summary>
    ''' 1/1/1990 is the "not set" sentinel for dates. Insert and Update compare only the date part
    ''' against it, so 1/1/1990 at any time of day is also treated as unset for the modified and
    ''' assigned dates.
    ''' </summary>
    Private proStartDate As Date = #1/1/1990 12:00:00AM#
    Private proEndDate As Date = #1/1/1990 12:00:00AM#
    ''' <summary>
    ''' An empty string is the "not set" value for text fields. Note, StoreUrl and NavigationUrl are
    ''' sent as DBNull when empty, while Location is sent as an empty string.
    ''' </summary>
    Private proLocation As String = String.Empty
    ''' <summary>
    ''' "##" marks an unset State and is converted to DBNull on insert and update. Any other value,
    ''' including an empty string, is written as given.
    ''' </summary>
    Private proState As String = "##"
    Private proTrngTypeId As Integer = -1
    Private proTrngStatusId As Integer = -1
    Private proPrimaryInstructor As Integer = -1
    Private proAlternateInstructor As Integer = -1
    Private proNote As String = String.Empty
    Private proStoreUrl As String = String.Empty
    Private proEventCreatedBy As Integer = -1
    Private proEventCreatedDate As Date = #1/1/1990 12:00:00AM#
    Private proEventModifiedBy As Integer = -1
    Private proEventModifiedDate As Date = #1/1/1990 12:00:00AM#
    Private proInstAssignedBy As Integer = -1
    Private proInstAssignedDate As Date = #1/1/1990 12:00:00AM#
    Private proInstModifiedBy As Integer = -1
    Private proInstModifiedDate As Date = #1/1/1990 12:00:00AM#
    Private proNavigationUrl As String = String.Empty
    Private proExportDate As Date = #1/1/1990 12:00:00AM#
    ''' <summary>
    ''' ActualPrice defaults to zero rather than a sentinel, so an unset price is saved as 0.
    ''' </summary>
    Private proActualPrice As Double = 0.0
    ''' <summary>
    ''' StatusModifiedDate has no dirty flag and is not sent by Insert or Update. It is filled only
    ''' from the database. SetStatus uses it to time the streaming window.
    ''' </summary>
    Private proStatusModifiedDate As Date = #1/1/1990 12:00:00AM#


    '***************************************************************
    '   Field dirty flags
    '***************************************************************
    Private dirtyScheduleId As Boolean = False
    ''' <summary>
    ''' Each setter raises its flag, IsDirty ORs all of them, and ResetDirty clears them. Insert and
    ''' Update send every field whatever the flags say, so the flags only tell callers whether
    ''' anything changed.
    ''' </summary>
    Private dirtyEventTypeId As Boolean = False
    Private dirtyStartDate As Boolean = False
    Private dirtyEndDate As Boolean = False
    Private dirtyLocation As Boolean = False
    Private dirtyState As Boolean = False
    Private dirtyTrngTypeId As Boolean = False
    Private dirtyTrngStatusId As Boolean = False
    Private dirtyPrimaryInstructor As Boolean = False
    Private dirtyAlternateInstructor As Boolean = False
    Private dirtyNote As Boolean = False
    Private dirtyStoreUrl As Boolean = False
    Private dirtyEventCreatedBy As Boolean = False
    Private dirtyEventCreatedDate As Boolean = False
    Private dirtyEventModifiedBy As Boolean = False
    Private dirtyEventModifiedDate As Boolean = False
    Private dirtyInstAssignedBy As Boolean = False
    Private dirtyInstAssignedDate As Boolean = False
    Private dirtyInstModifiedBy As Boolean = False
    Private dirtyInstModifiedDate As Boolean = False
    Private dirtyNavigationUrl As Boolean = False
    Private dirtyExportDate As Boolean = False
    Private dirtyActualPrice As Boolean = False


    '***************************************************************
    '   Public Methods, Properties, and Variables
    '***************************************************************
    '***************************************************************
    '   Constructor with populate
    '***************************************************************
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Loads the row for ScheduleId through efs_GETtblTrngSchedule. When no row comes back, every
    ''' field keeps its sentinel, Flash stays at its default and Purchases is not reloaded, and
    ''' Exception stays Nothing. A lookup that finds nothing therefore looks like success unless
    ''' ScheduleId is checked against -1 afterwards.
    ''' </summary>
    Public Sub New(ScheduleId As Integer)

        ' Cleared first so that a value left from an earlier call is not mistaken for a failure of
        ' this one.
        Exception = Nothing
        Dim cn As SqlClient.SqlConnection = Nothing
        Dim rd As SqlClient.SqlDataReader = Nothing
        Try
            '   Create connection and command
            cn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)

            ' A connection that is not open is turned into an exception, so the Catch block
            ' records it in Exception like any other failure. If cn comes back Nothing, reading
            ' State throws and is recorded the same way.
            If cn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            Dim cmd As SqlClient.SqlCommand = cn.CreateCommand()

            ' The procedure takes a single integer parameter with the id to fetch.
            Dim prm As New SqlClient.SqlParameter
            prm.ParameterName = "ScheduleId"
            prm.SqlDbType = SqlDbType.Int
            prm.SqlValue = ScheduleId
            cmd.Parameters.Add(prm)
            ' The 120-second timeout is set on every command in this class.
            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_GETtblTrngSchedule"
            cmd.CommandType = CommandType.StoredProcedure

            ' The reader is kept open on its connection until the Finally block closes both.
            rd = cmd.ExecuteReader

            '   Populate class properties with table data
            If rd.HasRows = True Then
                ' Only the first row is read; any further rows the procedure returns are ignored.
                rd.Read()


                ' Every column except ActualPrice is copied only when it is not DBNull, so a null
                ' column leaves that field at its sentinel instead of failing the load.
                If Not rd.IsDBNull(rd.GetOrdinal("ScheduleId")) Then
                    ' With Option Strict Off, the Object returned by Item is converted implicitly
                    ' to the field's type.
                    proScheduleId = rd.Item(rd.GetOrdinal("ScheduleId"))
                    ' Flash is built here so that it follows the loaded id. If the ScheduleId
                    ' column is null, Flash stays the default instance.
                    Flash = New clstblFlash_row(proScheduleId)
                End If

                If Not rd.IsDBNull(rd.GetOrdinal("EventTypeId")) Then
                    proEventTypeId = rd.Item(rd.GetOrdinal("EventTypeId"))
                End If

                If Not rd.IsDBNull(rd.GetOrdinal("StartDate")) Then
                    proStartDate = rd.Item(rd.GetOrdinal("StartDate"))
                End If

                If Not rd.IsDBNull(rd.GetOrdinal("EndDate")) Then
                    proEndDate = rd.Item(rd.GetOrdinal("EndDate"))
                End If

                If Not rd.IsDBNull(rd.GetOrdinal("Location")) Then
                    proLocation = rd.Item(rd.GetOrdinal("Location"))
                End If

                If Not rd.IsDBNull(rd.GetOrdinal("State")) Then
                    ' A null State column leaves "##", which Insert and Update turn back into
                    ' DBNull, so a null State keeps a round trip through the class.
                    proState = rd.Item(rd.GetOrdinal("State"))
                End If

                If Not rd.IsDBNull(rd.GetOrdinal("TrngTypeId")) Then
                    proTrngTypeId = rd.Item(rd.GetOrdinal("TrngTypeId"))
                End If

                If Not rd.IsDBNull(rd.GetOrdinal("TrngStatusId")) Then
                    proTrngStatusId = rd.Item(rd.GetOrdinal("TrngStatusId"))
                End If

                If Not rd.IsDBNull(rd.GetOrdinal("PrimaryInstructor")) Then
                    proPrimaryInstructor = rd.Item(rd.GetOrdinal("PrimaryInstructor"))
                End If

                If Not rd.IsDBNull(rd.GetOrdinal("AlternateInstructor")) Then
                    proAlternateInstructor = rd.Item(rd.GetOrdinal("AlternateInstructor"))
                End If

                If Not rd.IsDBNull(rd.GetOrdinal("Note")) Then
                    proNote = rd.Item(rd.GetOrdinal("Note"))
                End If

                If Not rd.IsDBNull(rd.GetOrdinal("StoreUrl")) Then
                    proStoreUrl = rd.Item(rd.GetOrdinal("StoreUrl"))
                End If

                If Not rd.IsDBNull(rd.GetOrdinal("NavigationUrl")) Then
                    proNavigationUrl = rd.Item(rd.GetOrdinal("NavigationUrl"))
                End If

                If Not rd.IsDBNull(rd.GetOrdinal("EventCreatedBy")) Then
                    proEventCreatedBy = rd.Item(rd.GetOrdinal("EventCreatedBy"))
                End If

                If Not rd.IsDBNull(rd.GetOrdinal("EventCreatedDate")) Then
                    proEventCreatedDate = rd.Item(rd.GetOrdinal("EventCreatedDate"))
                End If

                If Not rd.IsDBNull(rd.GetOrdinal("EventModifiedBy")) Then
                    proEventModifiedBy = rd.Item(rd.GetOrdinal("EventModifiedBy"))
                End If

                If Not rd.IsDBNull(rd.GetOrdinal("EventModifiedDate")) Then
                    proEventModifiedDate = rd.Item(rd.GetOrdinal("EventModifiedDate"))
                End If

                If Not rd.IsDBNull(rd.GetOrdinal("InstAssignedBy")) Then
                    proInstAssignedBy = rd.Item(rd.GetOrdinal("InstAssignedBy"))
                End If

                If Not rd.IsDBNull(rd.GetOrdinal("InstAssignedDate")) Then
                    proInstAssignedDate = rd.Item(rd.GetOrdinal("InstAssignedDate"))
                End If

                If Not rd.IsDBNull(rd.GetOrdinal("InstModifiedBy")) Then
                    proInstModifiedBy = rd.Item(rd.GetOrdinal("InstModifiedBy"))
                End If

                If Not rd.IsDBNull(rd.GetOrdinal("InstModifiedDate")) Then
                    proInstModifiedDate = rd.Item(rd.GetOrdinal("InstModifiedDate"))
                End If
                If Not rd.IsDBNull(rd.GetOrdinal("ExportDate")) Then
                    proExportDate = rd.Item(rd.GetOrdinal("ExportDate"))
                End If
                ' Unlike the columns around it, ActualPrice has no IsDBNull guard. The column
                ' value is assigned straight to the Double field.
                proActualPrice = rd.Item(rd.GetOrdinal("ActualPrice"))

                ' The stored StatusModifiedDate is loaded so that SetStatus can measure how long a
                ' streaming status has been in place.
                If Not rd.IsDBNull(rd.GetOrdinal("StatusModifiedDate")) Then
                    proStatusModifiedDate = rd.Item(rd.GetOrdinal("StatusModifiedDate"))
                End If

                ' This call must come after the fields are filled. It builds its query from
                ' proTrngTypeId and proScheduleId, which are still at their sentinels before the
                ' row is read.
                LoadPurchases()
            End If

        Catch ex As Exception
            ' Any failure, including a missing column name that GetOrdinal cannot find, ends the
            ' load here. Fields assigned before the failing line keep their new values.
            Exception = ex
        Finally
            ' Both closes are wrapped separately so that a Nothing reader or connection does not
            ' stop the other from closing. The empty Catch blocks swallow those cases.
            Try
                rd.Close()
            Catch ex As Exception
                '   Generated when rd is null
            End Try
            Try
                cn.Close()
            Catch ex As Exception
                '   Generated when cn is null
            End Try
        End Try

    End Sub
    ''' <summary>
    ''' The setter changes only the in-memory value and raises no dirty flag. Because neither Insert
    ''' nor Update sends this field, the value set here affects only SetStatus on this instance.
    ''' </summary>
    Public Property StatusModifiedDate As Date
        Get
            Return proStatusModifiedDate
        End Get
        Set(value As Date)
            proStatusModifiedDate = value
        End Set
    End Property
    Public Property ExportDate As Date
        Get
            Return proExportDate
        End Get
        Set(value As Date)
            proExportDate = value
            ' The flag is raised, but ExportDate is not among the parameters that Insert or Update
            ' send.
            dirtyExportDate = True
        End Set
    End Property
    Public Property ScheduleId As Integer
        Get
            Return proScheduleId
        End Get
        Set(value As Integer)
            proScheduleId = value
            ' Each assignment creates a new Flash for the new id, replacing the previous one.
            Flash = New clstblFlash_row(proScheduleId)
            ' Insert sends no ScheduleId parameter. Update and Delete use this value to choose the
            ' row they act on.
            dirtyScheduleId = True
        End Set
    End Property
    Public Property EventTypeId As Integer
        Get
            Return proEventTypeId
        End Get
        Set(value As Integer)
            proEventTypeId = value
            dirtyEventTypeId = True
        End Set
    End Property
    Public Property StartDate As Date
        Get
            Return proStartDate
        End Get
        Set(value As Date)
            proStartDate = value
            dirtyStartDate = True
        End Set
    End Property
    Public Property EndDate As Date
        Get
            Return proEndDate
        End Get
        Set(value As Date)
            proEndDate = value
            dirtyEndDate = True
        End Set
    End Property
    Public Property Location As String
        Get
            Return proLocation
        End Get
        Set(value As String)
            proLocation = value
            dirtyLocation = True
        End Set
    End Property
    Public Property State As String
        Get
            Return proState
        End Get
        Set(value As String)
            proState = value
            dirtyState = True
        End Set
    End Property
    Public Property TrngTypeId As Integer
        Get
            Return proTrngTypeId
        End Get
        Set(value As Integer)
            proTrngTypeId = value
            dirtyTrngTypeId = True
        End Set
    End Property
    Public Property TrngStatusId As Integer
        Get
            Return proTrngStatusId
        End Get
        Set(value As Integer)
            ' Insert and Update overwrite this field through SetStatus before sending it, so a
            ' value assigned here is not what gets saved.
            proTrngStatusId = value
            dirtyTrngStatusId = True
        End Set
    End Property
    Public Property PrimaryInstructor As Integer
        Get
            Return proPrimaryInstructor
        End Get
        Set(value As Integer)
            ' SetStatus treats any value above zero as an assigned instructor. The -1 sentinel, or
            ' zero, leads to status 4.
            proPrimaryInstructor = value
            dirtyPrimaryInstructor = True
        End Set
    End Property
    Public Property AlternateInstructor As Integer
        Get
            Return proAlternateInstructor
        End Get
        Set(value As Integer)
            proAlternateInstructor = value
            dirtyAlternateInstructor = True
        End Set
    End Property
    Public Property Note As String
        Get
            Return proNote
        End Get
        Set(value As String)
            proNote = value
            dirtyNote = True
        End Set
    End Property
    Public Property StoreUrl As String
        Get
            Return proStoreUrl
        End Get
        Set(value As String)
            proStoreUrl = value
            dirtyStoreUrl = True
        End Set
    End Property
    Public Property EventCreatedBy As Integer
        Get
            Return proEventCreatedBy
        End Get
        Set(value As Integer)
            proEventCreatedBy = value
            dirtyEventCreatedBy = True
        End Set
    End Property
    Public Property EventCreatedDate As Date
        Get
            Return proEventCreatedDate
        End Get
        Set(value As Date)
            proEventCreatedDate = value
            dirtyEventCreatedDate = True
        End Set
    End Property
    Public Property EventModifiedBy As Integer
        Get
            Return proEventModifiedBy
        End Get
        Set(value As Integer)
            proEventModifiedBy = value
            dirtyEventModifiedBy = True
        End Set
    End Property
    Public Property EventModifiedDate As Date
        Get
            Return proEventModifiedDate
        End Get
        Set(value As Date)
            proEventModifiedDate = value
            dirtyEventModifiedDate = True
        End Set
    End Property
    Public Property InstAssignedBy As Integer
        Get
            Return proInstAssignedBy
        End Get
        Set(value As Integer)
            proInstAssignedBy = value
            dirtyInstAssignedBy = True
        End Set
    End Property
    Public Property InstAssignedDate As Date
        Get
            Return proInstAssignedDate
        End Get
        Set(value As Date)
            proInstAssignedDate = value
            dirtyInstAssignedDate = True
        End Set
    End Property
    Public Property InstModifiedBy As Integer
        Get
            Return proInstModifiedBy
        End Get
        Set(value As Integer)
            proInstModifiedBy = value
            dirtyInstModifiedBy = True
        End Set
    End Property
    Public Property InstModifiedDate As Date
        Get
            Return proInstModifiedDate
        End Get
        Set(value As Date)
            proInstModifiedDate = value
            dirtyInstModifiedDate = True
        End Set
    End Property
    Public Property NavigationUrl As String
        Get
            Return proNavigationUrl
        End Get
        Set(value As String)
            proNavigationUrl = value
            dirtyNavigationUrl = True
        End Set
    End Property
    Public Property ActualPrice As Double
        Get
            Return proActualPrice
        End Get
        Set(value As Double)
            proActualPrice = value
            dirtyActualPrice = True
        End Set
    End Property
    '***************************************************************
    '   Return true if class properties have been modified
    '***************************************************************
    Public ReadOnly Property IsDirty As Boolean
        Get
            ' True when at least one setter has run since construction or the last ResetDirty. The
            ' ScheduleId constructor fills the private fields directly, so a freshly loaded object
            ' reports False.
            Return dirtyScheduleId Or dirtyEventTypeId Or dirtyStartDate Or dirtyEndDate Or dirtyLocation Or dirtyState Or
                   dirtyTrngTypeId Or dirtyTrngStatusId Or dirtyPrimaryInstructor Or dirtyAlternateInstructor Or
                   dirtyNote Or dirtyStoreUrl Or dirtyEventCreatedBy Or dirtyEventCreatedDate Or
                   dirtyEventModifiedBy Or dirtyEventModifiedDate Or dirtyInstAssignedBy Or
                   dirtyInstAssignedDate Or dirtyInstModifiedBy Or dirtyInstModifiedDate Or
                   dirtyNavigationUrl Or dirtyExportDate Or
                   dirtyActualPrice
        End Get
    End Property
    '***************************************************************
    '   Clear all dirty flags.  Generally used afterupdate, insert or
    '   poulate methods.
    '***************************************************************
    Public Sub ResetDirty()
        ' Insert and Update do not call this, so callers that rely on IsDirty must call it
        ' themselves after a successful save.
        dirtyScheduleId = False
        dirtyEventTypeId = False
        dirtyStartDate = False
        dirtyEndDate = False
        dirtyLocation = False
        dirtyState = False
        dirtyTrngTypeId = False
        dirtyTrngStatusId = False
        dirtyPrimaryInstructor = False
        dirtyAlternateInstructor = False
        dirtyNote = False
        dirtyStoreUrl = False
        dirtyEventCreatedBy = False
        dirtyEventCreatedDate = False
        dirtyEventModifiedBy = False
        dirtyEventModifiedDate = False
        dirtyInstAssignedBy = False
        dirtyInstAssignedDate = False
        dirtyInstModifiedBy = False
        dirtyInstModifiedDate = False
        dirtyNavigationUrl = False
        dirtyExportDate = False
        dirtyActualPrice = False
    End Sub
    '***************************************************************
    '   Called to insert a new record into table
    '***************************************************************
    Public Sub Insert()
        ' Adds a new row through efs_INStblTrngSchedule and stores the id that comes back in
        ' proScheduleId. The procedure receives TrngStatusId from SetStatus rather than the stored
        ' field. Dirty flags and Flash are left as they were.
        Exception = Nothing
        Dim cn As SqlClient.SqlConnection = Nothing
        Dim rd As SqlClient.SqlDataReader = Nothing
        Dim pmt As SqlClient.SqlParameter = Nothing

        Try
            '   Create connection and command
            cn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If cn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If
            Dim cmd As SqlClient.SqlCommand = cn.CreateCommand()

            '   Setup parameters for stored procedure
            pmt = New SqlClient.SqlParameter
            With pmt
                .ParameterName = "EventTypeId"
                .SqlDbType = SqlDbType.Int
                ' Here -1 becomes DBNull. Update, by contrast, sends EventTypeId as it stands.
                If proEventTypeId = -1 Then
                    .SqlValue = System.DBNull.Value
                Else
                    .SqlValue = proEventTypeId
                End If
            End With
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            pmt.ParameterName = "StartDate"
            pmt.SqlDbType = SqlDbType.DateTime
            ' Start and end dates have no sentinel check, so an unset date is saved as 1/1/1990.
            pmt.SqlValue = proStartDate
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            pmt.ParameterName = "EndDate"
            pmt.SqlDbType = SqlDbType.DateTime
            pmt.SqlValue = proEndDate
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            pmt.ParameterName = "Location"
            pmt.SqlDbType = SqlDbType.NVarChar
            pmt.SqlValue = proLocation
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            pmt.ParameterName = "TrngTypeId"
            pmt.SqlDbType = SqlDbType.Int
            ' TrngTypeId is sent as it stands, including -1.
            pmt.SqlValue = proTrngTypeId
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            pmt.ParameterName = "TrngStatusId"
            pmt.SqlDbType = SqlDbType.Int
            ' SetStatus also assigns the result to proTrngStatusId, so after this line the object
            ' holds the status that is being saved. It counts Purchases, which on a new object has
            ' not been loaded by LoadPurchases.
            pmt.SqlValue = SetStatus()
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            With pmt
                .ParameterName = "PrimaryInstructor"
                .SqlDbType = SqlDbType.Int
                If proPrimaryInstructor = -1 Then
                    .SqlValue = System.DBNull.Value
                Else
                    .SqlValue = proPrimaryInstructor
                End If
            End With
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            With pmt
                .ParameterName = "AlternateInstructor"
                .SqlDbType = SqlDbType.Int
                If proAlternateInstructor = -1 Then
                    .SqlValue = System.DBNull.Value
                Else
                    .SqlValue = proAlternateInstructor
                End If
            End With
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            With pmt
                .ParameterName = "Note"
                .SqlDbType = SqlDbType.NVarChar
                ' An empty Note is stored as NULL rather than as an empty string.
                If proNote.Length = 0 Then
                    .SqlValue = System.DBNull.Value
                Else
                    .SqlValue = proNote
                End If
            End With
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            With pmt
                .ParameterName = "StoreUrl"
                .SqlDbType = SqlDbType.NVarChar
                If proStoreUrl.Length = 0 Then
                    .SqlValue = System.DBNull.Value
                Else
                    .SqlValue = proStoreUrl
                End If
            End With
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            pmt.ParameterName = "EventCreatedBy"
            pmt.SqlDbType = SqlDbType.Int
            ' EventCreatedBy and EventCreatedDate are sent without sentinel checks, so -1 and
            ' 1/1/1990 reach the procedure unchanged when they were not set.
            pmt.SqlValue = proEventCreatedBy
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            pmt.ParameterName = "EventCreatedDate"
            pmt.SqlDbType = SqlDbType.DateTime
            pmt.SqlValue = proEventCreatedDate
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            With pmt
                .ParameterName = "EventModifiedBy"
                .SqlDbType = SqlDbType.Int
                If proEventModifiedBy = -1 Then
                    .SqlValue = System.DBNull.Value
                Else
                    .SqlValue = proEventModifiedBy
                End If
            End With
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            With pmt
                .ParameterName = "EventModifiedDate"
                .SqlDbType = SqlDbType.DateTime
                ' Only the date part is compared. For example, 1/1/1990 at 3:00 PM still counts as
                ' unset and is sent as DBNull.
                If proEventModifiedDate.Date = #1/1/1990# Then
                    .SqlValue = System.DBNull.Value
                Else
                    .SqlValue = proEventModifiedDate
                End If
            End With
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            With pmt
                .ParameterName = "InstAssignedBy"
                .SqlDbType = SqlDbType.Int
                If proInstAssignedBy = -1 Then
                    .SqlValue = System.DBNull.Value
                Else
                    .SqlValue = proInstAssignedBy
                End If
            End With
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            With pmt
                .ParameterName = "InstAssignedDate"
                .SqlDbType = SqlDbType.DateTime
                If proInstAssignedDate.Date = #1/1/1990# Then
                    .SqlValue = System.DBNull.Value
                Else
                    .SqlValue = proInstAssignedDate
                End If
            End With
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            With pmt
                .ParameterName = "InstModifiedBy"
                .SqlDbType = SqlDbType.Int
                If proInstModifiedBy = -1 Then
                    .SqlValue = System.DBNull.Value
                Else
                    .SqlValue = proInstModifiedBy
                End If
            End With
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            With pmt
                .ParameterName = "InstModifiedDate"
                .SqlDbType = SqlDbType.DateTime
                If proInstModifiedDate.Date = #1/1/1990# Then
                    .SqlValue = System.DBNull.Value
                Else
                    .SqlValue = proInstModifiedDate
                End If
            End With
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            With pmt
                .ParameterName = "NavigationUrl"
                ' NavigationUrl and State go as VarChar, while the other text fields go as
                ' NVarChar.
                .SqlDbType = SqlDbType.VarChar
                If proNavigationUrl.Length = 0 Then
                    .SqlValue = System.DBNull.Value
                Else
                    .SqlValue = proNavigationUrl
                End If
            End With
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            With pmt
                .ParameterName = "State"
                .SqlDbType = SqlDbType.VarChar
                ' The "##" sentinel becomes DBNull. An empty string does not match the sentinel
                ' and is sent as an empty value.
                If proState = "##" Then
                    .SqlValue = System.DBNull.Value
                Else
                    .SqlValue = proState
                End If
            End With
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            pmt.ParameterName = "ActualPrice"
            ' The Double price is passed with the Money type. For example, 49.5 is sent as 49.50.
            pmt.SqlDbType = SqlDbType.Money
            pmt.SqlValue = proActualPrice
            cmd.Parameters.Add(pmt)

            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_INStblTrngSchedule"
            cmd.CommandType = CommandType.StoredProcedure

            ' A reader is used instead of ExecuteNonQuery because the procedure is expected to
            ' return the new id as a result row.
            rd = cmd.ExecuteReader

            rd.Read()
            ' The first column of the first row becomes the new id. If no row comes back, this
            ' line throws, the error lands in Exception and proScheduleId keeps its old value.
            proScheduleId = rd.Item(0)

        Catch ex As Exception
            ' A failure part-way leaves proTrngStatusId already changed by SetStatus, even though
            ' nothing was saved.
            Exception = ex
        Finally
            Try
                rd.Close()
            Catch ex As Exception
                '   Generated when rd is null
            End Try
            Try
                cn.Close()
            Catch ex As Exception
                '   Generated when cn is null
            End Try
        End Try

    End Sub
    '***************************************************************
    '   Called to update existing record in table
    '***************************************************************
    Public Sub Update()
        ' Writes every field to the row named by proScheduleId through efs_UPDtblTrngSchedule. If
        ' the object was neither loaded nor inserted, that id is -1. Whether any row was affected
        ' is not checked.
        Exception = Nothing
        Dim cn As SqlClient.SqlConnection = Nothing
        Dim pmt As SqlClient.SqlParameter = Nothing
        Try
            '   Create connection and command
            cn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If cn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If
            Dim cmd As SqlClient.SqlCommand = cn.CreateCommand()

            '   Setup parameters for stored procedure
            pmt = New SqlClient.SqlParameter
            pmt.ParameterName = "ScheduleId"
            pmt.SqlDbType = SqlDbType.Int
            ' The row key. It comes from the loading constructor, from Insert or from the
            ' ScheduleId setter.
            pmt.SqlValue = proScheduleId
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            pmt.ParameterName = "EventTypeId"
            pmt.SqlDbType = SqlDbType.Int
            ' Unlike Insert, Update sends EventTypeId without mapping -1 to DBNull.
            pmt.SqlValue = proEventTypeId
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            pmt.ParameterName = "StartDate"
            pmt.SqlDbType = SqlDbType.DateTime
            pmt.SqlValue = proStartDate
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            pmt.ParameterName = "EndDate"
            pmt.SqlDbType = SqlDbType.DateTime
            pmt.SqlValue = proEndDate
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            pmt.ParameterName = "Location"
            pmt.SqlDbType = SqlDbType.NVarChar
            pmt.SqlValue = proLocation
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            pmt.ParameterName = "TrngTypeId"
            pmt.SqlDbType = SqlDbType.Int
            pmt.SqlValue = proTrngTypeId
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            pmt.ParameterName = "TrngStatusId"
            pmt.SqlDbType = SqlDbType.Int
            ' As in Insert, the status is recomputed from the instructor, Purchases and the
            ' training type before it is saved, and the result is kept in proTrngStatusId.
            pmt.SqlValue = SetStatus()
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            With pmt
                .ParameterName = "PrimaryInstructor"
                .SqlDbType = SqlDbType.Int
                If proPrimaryInstructor = -1 Then
                    .SqlValue = System.DBNull.Value
                Else
                    .SqlValue = proPrimaryInstructor
                End If
            End With
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            With pmt
                .ParameterName = "AlternateInstructor"
                .SqlDbType = SqlDbType.Int
                If proAlternateInstructor = -1 Then
                    .SqlValue = System.DBNull.Value
                Else
                    .SqlValue = proAlternateInstructor
                End If
            End With
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            With pmt
                .ParameterName = "Note"
                .SqlDbType = SqlDbType.NVarChar
                If proNote.Length = 0 Then
                    .SqlValue = System.DBNull.Value
                Else
                    .SqlValue = proNote
                End If
            End With
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            With pmt
                .ParameterName = "StoreUrl"
                .SqlDbType = SqlDbType.NVarChar
                If proStoreUrl.Length = 0 Then
                    .SqlValue = System.DBNull.Value
                Else
                    .SqlValue = proStoreUrl
                End If
            End With
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            pmt.ParameterName = "EventCreatedBy"
            pmt.SqlDbType = SqlDbType.Int
            pmt.SqlValue = proEventCreatedBy
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            pmt.ParameterName = "EventCreatedDate"
            pmt.SqlDbType = SqlDbType.DateTime
            pmt.SqlValue = proEventCreatedDate
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            With pmt
                .ParameterName = "EventModifiedBy"
                .SqlDbType = SqlDbType.Int
                If proEventModifiedBy = -1 Then
                    .SqlValue = System.DBNull.Value
                Else
                    .SqlValue = proEventModifiedBy
                End If
            End With
            cmd.Parameters.Add(pmt)


            pmt = New SqlClient.SqlParameter
            With pmt
                .ParameterName = "EventModifiedDate"
                .SqlDbType = SqlDbType.DateTime
                If proEventModifiedDate.Date = #1/1/1990# Then
                    .SqlValue = System.DBNull.Value
                Else
                    .SqlValue = proEventModifiedDate
                End If
            End With
            cmd.Parameters.Add(pmt)


            pmt = New SqlClient.SqlParameter
            With pmt
                .ParameterName = "InstAssignedBy"
                .SqlDbType = SqlDbType.Int
                If proInstAssignedBy = -1 Then
                    .SqlValue = System.DBNull.Value
                Else
                    .SqlValue = proInstAssignedBy
                End If
            End With
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            With pmt
                .ParameterName = "InstAssignedDate"
                .SqlDbType = SqlDbType.DateTime
                If proInstAssignedDate.Date = #1/1/1990# Then
                    .SqlValue = System.DBNull.Value
                Else
                    .SqlValue = proInstAssignedDate
                End If
            End With
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            With pmt
                .ParameterName = "InstModifiedBy"
                .SqlDbType = SqlDbType.Int
                If proInstModifiedBy = -1 Then
                    .SqlValue = System.DBNull.Value
                Else
                    .SqlValue = proInstModifiedBy
                End If
            End With
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            With pmt
                .ParameterName = "InstModifiedDate"
                .SqlDbType = SqlDbType.DateTime
                If proInstModifiedDate.Date = #1/1/1990# Then
                    .SqlValue = System.DBNull.Value
                Else
                    .SqlValue = proInstModifiedDate
                End If
            End With
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            With pmt
                .ParameterName = "NavigationUrl"
                .SqlDbType = SqlDbType.VarChar
                If proNavigationUrl.Length = 0 Then
                    .SqlValue = System.DBNull.Value
                Else
                    .SqlValue = proNavigationUrl
                End If
            End With
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            With pmt
                .ParameterName = "State"
                .SqlDbType = SqlDbType.VarChar
                If proState = "##" Then
                    .SqlValue = System.DBNull.Value
                Else
                    .SqlValue = proState
                End If
            End With
            cmd.Parameters.Add(pmt)

            pmt = New SqlClient.SqlParameter
            pmt.ParameterName = "ActualPrice"
            pmt.SqlDbType = SqlDbType.Money
            pmt.SqlValue = proActualPrice
            cmd.Parameters.Add(pmt)

            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_UPDtblTrngSchedule"
            cmd.CommandType = CommandType.StoredProcedure

            ' No reader is opened, so only the connection needs closing in Finally.
            cmd.ExecuteNonQuery()


        Catch ex As Exception
            Exception = ex
        Finally
            Try
                cn.Close()
            Catch ex As Exception
                '   Generated when cn is null
            End Try
        End Try

    End Sub
    '***************************************************************
    '   Called to delete record from table
    '***************************************************************
    Public Sub Delete()
        ' Removes the row named by proScheduleId through efs_DELtblTrngSchedule. The in-memory
        ' fields are left unchanged, so the object still holds the deleted row's values.
        Exception = Nothing
        Dim cn As SqlClient.SqlConnection = Nothing
        Dim pmt As SqlClient.SqlParameter = Nothing
        Try
            '   Create connection and command
            cn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If cn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If
            Dim cmd As SqlClient.SqlCommand = cn.CreateCommand()

            '   Setup parameters for stored procedure
            pmt = New SqlClient.SqlParameter
            pmt.ParameterName = "ScheduleId"
            pmt.SqlDbType = SqlDbType.Int
            ' Only the key is sent. With the -1 sentinel, the procedure is asked to delete id -1.
            pmt.SqlValue = proScheduleId
            cmd.Parameters.Add(pmt)


            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_DELtblTrngSchedule"
            cmd.CommandType = CommandType.StoredProcedure

            cmd.ExecuteNonQuery()

        Catch ex As Exception
            Exception = ex
        Finally
            Try
                cn.Close()
            Catch ex As Exception
                '   Generated when cn is null
            End Try
        End Try

    End Sub
    ''' <summary>
    ''' Works out the training status from the current fields and Purchases, stores it in
    ''' proTrngStatusId and returns it. No dirty flag is set. Insert and Update call it, and callers
    ''' may also call it to preview the status that will be saved.
    ''' </summary>
    Public Function SetStatus() As Integer
        ' Zero and the -1 sentinel both fall through to status 4 at the bottom.
        If proPrimaryInstructor > 0 Then 'the classes has an instructor
            If Purchases.Count > 0 Then 'there are customers that have purchased this class
                ' The training type is looked up by proTrngTypeId through the default indexer of
                ' clstblTrngType. The lookup is done twice below.
                Dim myttyp As New clstblTrngType()
                ' A MaxStudents of zero or less means the class has no cap, which leads to status
                ' 2 however many purchases exist.
                If myttyp(proTrngTypeId).MaxStudents > 0 Then 'class has maximum number of customers allowed
                    ' For example, with MaxStudents 12, 11 purchases give 2 and 12 or 13 purchases
                    ' give 3.
                    If Purchases.Count < myttyp(proTrngTypeId).MaxStudents Then
                        'meaning that customers can still register for the class
                        'so set to Registering
                        proTrngStatusId = 2
                    Else ' no more room
                        proTrngStatusId = 3 'set to Full
                    End If
                Else 'no max
                    proTrngStatusId = 2 'so set to Registering cause any # welcome
                End If
            Else 'no customers have purchased this class
                ' The streaming branch applies only to TrngTypeId 3 with no purchases. Every other
                ' type with no purchases goes to 1.
                If proTrngTypeId = 3 Then 'it is a video
                    'we need to set the stats to "Streaming" (5) only
                    'if the status it is in is "Streaming" (5) and the Status was last modified
                    'in the last hour - we want to give anyone that may have the video up a 
                    'chance to finish the video.
                    If proTrngStatusId = 5 Then
                        ' DateDiff counts minute boundaries crossed between the stored time and
                        ' now. A status set 90 minutes ago gives 90 and is released to 1, while 60
                        ' minutes gives 60 and stays 5. SetReserved writes status 5 and this
                        ' timestamp to the database, so an object loaded after that reservation
                        ' sees the window.
                        If DateDiff(DateInterval.Minute, proStatusModifiedDate, Date.Now) > 60 Then
                            proTrngStatusId = 1
                        Else
                            proTrngStatusId = 5
                        End If
                    Else
                        ' Any status other than 5, including a stale 3 or 4, drops to 1 once an
                        ' instructor is set and no purchases exist.
                        proTrngStatusId = 1
                    End If
                Else
                    proTrngStatusId = 1 'set to Open for Registration - but needs a customer to Purchase the class
                End If
            End If

        Else 'the class does not have an instructor
            ' The instructor check comes before the purchase count, so a class with purchases but
            ' no instructor still gets 4.
            proTrngStatusId = 4 'Unassigned Instructor
        End If

        ' The same value is also kept in proTrngStatusId, which is what the TrngStatusId property
        ' returns afterwards.
        Return proTrngStatusId
    End Function
    ''' <summary>
    ''' Replaces Purchases with the rows of tblCustomerPurchases for this schedule. It needs
    ''' proTrngTypeId and proScheduleId set first, because the ProductID comes from the training
    ''' type and EID comes from the schedule id.
    ''' </summary>
    Public Sub LoadPurchases()
        '   tblCustomerPurchases
        Dim ttyp As New clstblTrngType()

        ' For example, a type whose ProductID is 42 and a schedule id of 17 give "... WHERE
        ' ProductID = 42 AND EID = 17 ORDER BY ProductID, PurchaseDate". The numbers are joined
        ' into the SQL text rather than passed as parameters.
        Purchases = New clstblCustomerPurchases("SELECT * FROM tblCustomerPurchases WHERE ProductID = " +
                                    ttyp(proTrngTypeId).ProductID.ToString() + " AND EID = " + proScheduleId.ToString() +
                                    " ORDER BY ProductID, PurchaseDate")

    End Sub
    ''' <summary>
    ''' Returns one "Name: value" line per field, each ending in vbCrLf. Dates use the default
    ''' ToString format, and the price uses a currency mask, so 1234.5 shows as "$1,234.50" and 0 as
    ''' "$0.00". StatusModifiedDate is not included.
    ''' </summary>
    Public Function ToString_Formatted() As String
        '   Produce a formatted string containing tblTrngSchedule data.

        Return String.Empty + "ScheduleId: " + proScheduleId.ToString + vbCrLf +
                "EventTypeId: " + proEventTypeId.ToString + vbCrLf +
                "StartDate: " + proStartDate.ToString + vbCrLf +
                "EndDate: " + proEndDate.ToString + vbCrLf +
                "Location: " + proLocation + vbCrLf +
                "State: " + proState + vbCrLf +
                "TrngTypeId: " + proTrngTypeId.ToString + vbCrLf +
                "TrngStatusId: " + proTrngStatusId.ToString + vbCrLf +
                "PrimaryInstructor: " + proPrimaryInstructor.ToString + vbCrLf +
                "AlternateInstructor: " + proAlternateInstructor.ToString + vbCrLf +
                "Note: " + proNote + vbCrLf +
                "StoreUrl: " + proStoreUrl + vbCrLf +
                "EventCreatedBy: " + proEventCreatedBy.ToString + vbCrLf +
                "EventCreatedDate: " + proEventCreatedDate.ToString + vbCrLf +
                "EventModifiedBy: " + proEventModifiedBy.ToString + vbCrLf +
                "EventModifiedDate: " + proEventModifiedDate.ToString + vbCrLf +
                "InstAssignedBy: " + proInstAssignedBy.ToString + vbCrLf +
                "InstAssignedDate: " + proInstAssignedDate.ToString + vbCrLf +
                "InstModifiedBy: " + proInstModifiedBy.ToString + vbCrLf +
                "InstModifiedDate: " + proInstModifiedDate.ToString + vbCrLf +
                "NavigationUrl: " + proNavigationUrl + vbCrLf +
                "ExportDate: " + proExportDate.ToString + vbCrLf +
                "ActualPrice: " + Format(proActualPrice, "$###,##0.00") + vbCrLf

    End Function

    ''' <summary>
    ''' Writes status 5 and the current time straight to the table for proScheduleId. The in-memory
    ''' proTrngStatusId and proStatusModifiedDate are not updated. A later Insert or Update from
    ''' this same object recomputes the status from the old in-memory timestamp, not from the one
    ''' saved here.
    ''' </summary>
    Public Sub SetReserved()
        'this sets the status to "Reserved" (TrngStatusId 5)
        'and records the time the status was set so that there is a limit 
        'on how long the reservation/access is open. 
        Exception = Nothing
        Dim cn As SqlClient.SqlConnection = Nothing
        Try
            '   Create connection and command
            cn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If cn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            Dim cmd As SqlClient.SqlCommand = cn.CreateCommand()

            cmd.CommandTimeout = 120
            ' Plain SQL is used here instead of a stored procedure, and only these two columns are
            ' changed.
            cmd.CommandText = "UPDATE tblTrngSchedule " & _
                                "SET TrngStatusId = 5, " & _
                                "StatusModifiedDate = @StatusModifiedDate " & _
                                "WHERE ScheduleId = @ScheduleId"
            ' The parameters are named and both values are bound as parameters. Date.Now is the
            ' local time of the machine running this code, which SetStatus later compares with
            ' Date.Now.
            cmd.Parameters.Add("@StatusModifiedDate", SqlDbType.DateTime).Value = Date.Now
            cmd.Parameters.Add("@ScheduleId", SqlDbType.Int).Value = proScheduleId
            cmd.CommandType = CommandType.Text

            ' The number of rows affected is not checked, so an id that matches no row completes
            ' without setting Exception.
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            ' As in the other methods, the error is recorded and not thrown, and the connection is
            ' still closed in Finally.
            Exception = ex
        Finally
            Try
                cn.Close()
            Catch ex As Exception
                '   Generated when cn is null
            End Try
        End Try
    End Sub
End Class
