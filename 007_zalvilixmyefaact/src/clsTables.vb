''' <summary>
''' Loads, holds and inserts rows of the agent-update and event-type tables in the support database.
''' Each constructor and Insert opens its own connection through
''' sql.Connection.GetSQLClientConnectionToSupport and closes it in Finally. clstbleFAACTAgentUpdate
''' and clstblEventType are dictionaries filled row by row in their constructors and keyed by each
''' row's id. clstbleFAACTAgentUpdate_row loads one record by id through a stored procedure, or
''' writes itself through another. The constructors and Insert never pass database errors to the
''' caller; they store them in the public Exception field, which callers must check, and rows read
''' before a failure stay in the dictionary.
''' </summary>
Public Class clstbleFAACTAgentUpdate

    Inherits Dictionary(Of Integer, clstbleFAACTAgentUpdate_row)

    ''' <summary>
    ''' Holds the error caught while loading. Nothing after the constructor means the query ran,
    ''' even if it found no rows.
    ''' </summary>
    Public Exception As Exception = Nothing
    ''' <summary>
    ''' Stays -1 when no row was read, which GetCurrentVersion then cannot find.
    ''' </summary>
    Private proCurrentVersionKey As Integer = -1 ' key for the most current agent version
    '------------------------------------------------------------------------------------------

    Public Sub New()

    End Sub
    '------------------------------------------------------------------------------------------

    Public Sub New(MajorVersion As Integer)

        Me.Exception = Nothing

        ' Declared outside the Try so Finally can reach them, though either may still be Nothing
        ' there if an earlier step failed.
        Dim cnn As SqlClient.SqlConnection = Nothing
        Dim rdr As SqlClient.SqlDataReader = Nothing

        Try
            ' If this returns Nothing, cnn.State throws NullReferenceException, which the Catch
            ' stores like any other failure.
            cnn = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If cnn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            Dim cmd As SqlClient.SqlCommand = cnn.CreateCommand
            cmd.CommandTimeout = 120
            ' Ascending VersionID order is what lets the last row read stand for the current
            ' version.
            cmd.CommandText = "SELECT * FROM tbleFAACTAgentUpdate WHERE VersionMajor = " & MajorVersion.ToString() & " ORDER BY VersionID"
            cmd.CommandType = CommandType.Text
            rdr = cmd.ExecuteReader()

            ' With no rows the dictionary stays empty and proCurrentVersionKey stays -1.
            If rdr.HasRows Then
                Do While rdr.Read
                    Dim row As New clstbleFAACTAgentUpdate_row

                    ' Each Object from the reader is converted implicitly. A DBNull in any of
                    ' these columns raises InvalidCastException, which ends the loop and keeps the
                    ' rows added so far.
                    row.VersionId = rdr.Item(rdr.GetOrdinal("VersionId"))
                    row.Version = rdr.Item(rdr.GetOrdinal("Version"))
                    row.VersionMajor = rdr.Item(rdr.GetOrdinal("VersionMajor"))
                    row.VersionMinor1 = rdr.Item(rdr.GetOrdinal("VersionMinor1"))
                    row.VersionMinor2 = rdr.Item(rdr.GetOrdinal("VersionMinor2"))
                    row.VersionMinor3 = rdr.Item(rdr.GetOrdinal("VersionMinor3"))
                    row.Released = rdr.Item(rdr.GetOrdinal("Released"))

                    ' A repeated VersionId makes Add throw ArgumentException, which stops loading
                    ' the same way.
                    Me.Add(row.VersionId, row)

                    ' This is overwritten on every pass, so it ends at the last id read. Example:
                    ' ids 3, 7, 12 leave 12.
                    proCurrentVersionKey = row.VersionId ' the latest version of the agent
                Loop
            End If

        Catch ex As Exception
            Me.Exception = ex

        Finally
            ' rdr is Nothing when the connection or query failed. Close then throws
            ' NullReferenceException, and this inner Try swallows it so cnn.Close still runs.
            Try
                rdr.Close()
            Catch ex As Exception
            End Try
            Try
                cnn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub
    '------------------------------------------------------------------------------------------

    Public Function GetCurrentVersion() As clstbleFAACTAgentUpdate_row

        ' When no rows loaded, the key is -1 and Item throws KeyNotFoundException to the caller.
        ' The Exception field is left unchanged.
        Return Me.Item(proCurrentVersionKey)
    End Function

End Class

'--------------------------------------------------------------------------------------------
Public Class clstbleFAACTAgentUpdate_row

    Public Exception As Exception = Nothing
    ''' <summary>
    ''' A value of -1 after the id constructor means the procedure returned no row. The other
    ''' defaults below mark the same unloaded state.
    ''' </summary>
    Private proVersionId As Integer = -1
    Private proVersion As String = String.Empty
    Private proVersionMajor As Integer = -1
    Private proVersionMinor1 As Integer = -1
    Private proVersionMinor2 As Integer = -1
    Private proVersionMinor3 As Integer = -1
    Private proReleased As Date = #1/1/1990#
    '--------------------------------------------------------------------------------
    Public Sub New()
    End Sub
    '--------------------------------------------------------------------------------
    Public Sub New(VersionId As Integer)
        '-------------------------------------------------------------------------------------------------
        Me.Exception = Nothing

        Dim cnn As SqlClient.SqlConnection = Nothing
        Dim rdr As SqlClient.SqlDataReader = Nothing

        Try
            cnn = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If cnn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            Dim cmd As SqlClient.SqlCommand = cnn.CreateCommand
            Dim idprm As New SqlClient.SqlParameter

            idprm.ParameterName = "VersionId"
            idprm.SqlDbType = SqlDbType.Int
            ' The id travels as a typed parameter, not as text in the command.
            idprm.SqlValue = VersionId
            cmd.Parameters.Add(idprm)
            cmd.CommandText = "tbleFAACTAgentUpdate_GET"
            ' CommandTimeout is not set here, so the SqlCommand default of 30 seconds applies
            ' rather than the 120 used elsewhere.
            cmd.CommandType = CommandType.StoredProcedure
            rdr = cmd.ExecuteReader()

            ' Only the first row is read. With none, every field keeps its default and Exception
            ' stays Nothing.
            If rdr.HasRows Then
                rdr.Read()
                ' A DBNull fails the implicit conversion. Fields assigned before that keep their
                ' loaded values.
                proVersionId = rdr.Item(rdr.GetOrdinal("VersionId"))
                proVersion = rdr.Item(rdr.GetOrdinal("Version"))
                proVersionMajor = rdr.Item(rdr.GetOrdinal("VersionMajor"))
                proVersionMinor1 = rdr.Item(rdr.GetOrdinal("VersionMinor1"))
                proVersionMinor2 = rdr.Item(rdr.GetOrdinal("VersionMinor2"))
                proVersionMinor3 = rdr.Item(rdr.GetOrdinal("VersionMinor3"))
                proReleased = rdr.Item(rdr.GetOrdinal("Released"))
            End If
            '-------------------------------------------------------------------------------------------------
        Catch ex As Exception
            Me.Exception = ex
        Finally
            Try
                rdr.Close()
            Catch ex As Exception

            End Try

            Try
                cnn.Close()
            Catch ex As Exception

            End Try
        End Try
    End Sub
    '--------------------------------------------------------------------------------
    Public Property VersionId() As Integer
        Get
            Return proVersionId
        End Get
        Set(value As Integer)
            proVersionId = value
        End Set
    End Property
    '--------------------------------------------------------------------------------
    Public Property Version() As String
        Get
            Return proVersion
        End Get
        Set(value As String)
            proVersion = value
        End Set
    End Property
    '--------------------------------------------------------------------------------
    Public Property VersionMajor() As Integer
        Get
            Return proVersionMajor
        End Get
        Set(value As Integer)
            proVersionMajor = value
        End Set
    End Property
    '--------------------------------------------------------------------------------
    Public Property VersionMinor1() As Integer
        Get
            Return proVersionMinor1
        End Get
        Set(value As Integer)
            proVersionMinor1 = value
        End Set
    End Property
    '--------------------------------------------------------------------------------
    Public Property VersionMinor2() As Integer
        Get
            Return proVersionMinor2
        End Get
        Set(value As Integer)
            proVersionMinor2 = value
        End Set
    End Property
    '--------------------------------------------------------------------------------
    Public Property VersionMinor3() As Integer
        Get
            Return proVersionMinor3
        End Get
        Set(value As Integer)
            proVersionMinor3 = value
        End Set
    End Property
    '--------------------------------------------------------------------------------
    Public Property Released() As Date
        Get
            Return proReleased
        End Get
        Set(value As Date)
            proReleased = value
        End Set
    End Property
    '--------------------------------------------------------------------------------
    Public Sub Insert()
        '-------------------------------------------------------------------------------------------------
        Me.Exception = Nothing
        Dim cnn As SqlClient.SqlConnection = Nothing
        ' One variable is reused, but each New below makes a separate parameter, so the ones
        ' already added are unaffected.
        Dim prm As SqlClient.SqlParameter = Nothing

        Try
            cnn = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If cnn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            Dim cmd As SqlClient.SqlCommand = cnn.CreateCommand

            ' VersionId is neither sent nor read back, so proVersionId keeps whatever value it had
            ' before Insert.
            prm = New SqlClient.SqlParameter
            prm.ParameterName = "Version"
            prm.SqlDbType = SqlDbType.NVarChar
            prm.SqlValue = proVersion
            cmd.Parameters.Add(prm)

            prm = New SqlClient.SqlParameter
            prm.ParameterName = "VersionMajor"
            prm.SqlDbType = SqlDbType.Int
            prm.SqlValue = proVersionMajor
            cmd.Parameters.Add(prm)

            prm = New SqlClient.SqlParameter
            prm.ParameterName = "VersionMinor1"
            prm.SqlDbType = SqlDbType.Int
            prm.SqlValue = proVersionMinor1
            cmd.Parameters.Add(prm)

            prm = New SqlClient.SqlParameter
            prm.ParameterName = "VersionMinor2"
            prm.SqlDbType = SqlDbType.Int
            prm.SqlValue = proVersionMinor2
            cmd.Parameters.Add(prm)

            prm = New SqlClient.SqlParameter
            prm.ParameterName = "VersionMinor3"
            prm.SqlDbType = SqlDbType.Int
            prm.SqlValue = proVersionMinor3
            cmd.Parameters.Add(prm)

            prm = New SqlClient.SqlParameter
            prm.ParameterName = "Released"
            prm.SqlDbType = SqlDbType.DateTime
            ' If Released was never set, the 1/1/1990 default is what gets written.
            prm.SqlValue = proReleased
            cmd.Parameters.Add(prm)

            cmd.CommandTimeout = 120
            cmd.CommandText = "tbleFAACTAgentUpdate_INS"
            cmd.CommandType = CommandType.StoredProcedure
            ' The affected-row count is discarded. Only an exception marks failure.
            cmd.ExecuteNonQuery()
            '-------------------------------------------------------------------------------------------------

        Catch ex As Exception
            Me.Exception = ex
        Finally
            ' With no reader here, only the connection needs closing. A Nothing cnn throws inside
            ' this Try and is swallowed.
            Try
                cnn.Close()
            Catch ex As Exception

            End Try
        End Try
        '-------------------------------------------------------------------------------------------------
    End Sub
End Class
'--------------------------------------------------------------------------------------------------------------
Public Class clstblEventType

    Inherits Dictionary(Of Integer, clstblEventType_row)

    ''' <summary>
    ''' Holds the error caught while loading, as in clstbleFAACTAgentUpdate.
    ''' </summary>
    Public Exception As Exception = Nothing
    '------------------------------------------------------------------------------------------

    Public Sub New()
    End Sub

    '------------------------------------------------------------------------------------------

    Public Sub New(Stmt As String)

        Me.Exception = Nothing
        Dim cnn As SqlClient.SqlConnection = Nothing
        Dim rdr As SqlClient.SqlDataReader = Nothing

        Try
            cnn = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If cnn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            Dim cmd As SqlClient.SqlCommand = cnn.CreateCommand
            cmd.CommandTimeout = 120
            ' A Nothing Stmt throws NullReferenceException here, which the Catch stores. An empty
            ' one selects the default query.
            If Stmt.Length = 0 Then
                cmd.CommandText = "SELECT * FROM tblEventType ORDER BY EventType"
            Else
                ' A custom statement must return every column the loop reads. A missing one makes
                ' GetOrdinal throw IndexOutOfRangeException, caught below.
                cmd.CommandText = Stmt
            End If
            cmd.CommandType = CommandType.Text
            rdr = cmd.ExecuteReader()
            ' Releasing cmd does not close the reader, which is still needed for the loop.
            cmd = Nothing

            If rdr.HasRows Then

                Do While rdr.Read
                    Dim row As New clstblEventType_row
                    With row
                        ' These four columns are null-checked, so a NULL leaves that property at
                        ' the row's own default.
                        If rdr.IsDBNull(rdr.GetOrdinal("EventTypeId")) = False Then .EventTypeId = rdr.Item(rdr.GetOrdinal("EventTypeId"))
                        If rdr.IsDBNull(rdr.GetOrdinal("EventType")) = False Then .EventType = rdr.Item(rdr.GetOrdinal("EventType"))
                        If rdr.IsDBNull(rdr.GetOrdinal("ResourceUrl")) = False Then .ResourceUrl = rdr.Item(rdr.GetOrdinal("ResourceUrl"))
                        If rdr.IsDBNull(rdr.GetOrdinal("EventDesc")) = False Then .EventDesc = rdr.Item(rdr.GetOrdinal("EventDesc"))
                        ' The four columns from here on are not checked, so a NULL in any of them
                        ' fails the conversion and stops loading.
                        .DefaultStartTime = rdr.Item(rdr.GetOrdinal("DefaultStartTime"))
                        .DefaultEndTime = rdr.Item(rdr.GetOrdinal("DefaultEndTime"))
                        .RmdrThreshold = rdr.Item(rdr.GetOrdinal("RmdrThreshold"))
                        .RmdrActive = rdr.Item(rdr.GetOrdinal("RmdrActive"))

                        ' This is called only after every property is assigned.
                        .ResetDirty()
                    End With

                    ' A repeated EventTypeId makes Add throw ArgumentException, ending the load
                    ' with earlier rows kept.
                    Me.Add(row.EventTypeId, row)
                Loop
            End If
        Catch ex As Exception
            Me.Exception = ex
        Finally
            Try
                rdr.Close()
            Catch ex As Exception
            End Try
            Try
                cnn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub

    '------------------------------------------------------------------------------------------

    Public Function GetKey(Index As Integer) As Integer
        ' The position is 1-based, in the order the dictionary enumerates its keys. Example: keys
        ' 5, 9, 12 give GetKey(2) = 9, while GetKey(0) or GetKey(4) return -1.
        Dim ret As Integer = -1
        Dim i As Integer = 0
        For Each key As Integer In Me.Keys
            i += 1

            ' The counter is incremented before the comparison, which is what makes Index 1 match
            ' the first key.
            If i = Index Then
                ret = key
                Exit For
            End If
        Next

        Return ret
    End Function

End Class
