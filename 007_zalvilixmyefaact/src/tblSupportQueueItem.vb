' Exposes one row of a support queue DataTable, located by row index, as typed properties, and
' writes that row's values to the support database through insert, update and delete stored
' procedures. Getters turn a database null or any read error into a fixed default value. Every
' method records failures in the public Exception field instead of throwing. Insert and Update
' read the same properties, so whatever is set on the row is what they send. UpdateSource only
' accepts the row's in-memory changes and never contacts the database.
Imports zalvilix.sql
<System.Serializable>
Public Class tblSupportQueueItem
    ''' <summary>
    ''' Holds the last error from a getter, setter or database method. Each database method and
    ''' UpdateSource reset it to Nothing first, but plain property access does not, so an older
    ''' error can remain here.
    ''' </summary>
    Public Exception As Exception = Nothing
    ''' <summary>
    ''' The row is looked up through the parent table and index on every access, so inserting or
    ''' removing rows ahead of this index in that table makes the item read a different row.
    ''' </summary>
    Private proParent As System.Data.DataTable = Nothing
    Private proRowIndex As Integer = -1

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Stores the caller's table reference and index without checking that the row exists. An
    ''' out-of-range index shows up later as an error caught by the getters.
    ''' </summary>
    Public Sub New(ByRef Parent As System.Data.DataTable, ByVal RowIndex As Integer)
        Exception = Nothing
        proParent = Parent
        proRowIndex = RowIndex

    End Sub

    ''' <summary>
    ''' Any failure returns -1 and stores the error in Exception, for example a missing column or
    ''' the Nothing parent left by the parameterless constructor. A null queueid also returns -1 but
    ''' does not set Exception.
    ''' </summary>
    Public Property queueid As Integer
        Get
            Try

                If proParent.Rows(proRowIndex).IsNull("queueid") = True Then Return -1
                Return proParent.Rows(proRowIndex).Item("queueid")

            Catch ex As Exception
                Exception = ex
                Return -1

            End Try
        End Get
        Set(value As Integer)
            Try
                proParent.Rows(proRowIndex).Item("queueid") = value

            Catch ex As Exception
                Exception = ex

            End Try
        End Set
    End Property
    ''' <summary>
    ''' Null and failed reads both return 1 January 1990, so from the return value alone a stored
    ''' date of that day looks the same as a missing one.
    ''' </summary>
    Public Property released As Date
        Get
            Try

                If proParent.Rows(proRowIndex).IsNull("released") = True Then Return New Date(1990, 1, 1)
                Return proParent.Rows(proRowIndex).Item("released")

            Catch ex As Exception
                Exception = ex
                Return New Date(1990, 1, 1)

            End Try
        End Get
        Set(value As Date)
            Try
                proParent.Rows(proRowIndex).Item("released") = value

            Catch ex As Exception
                Exception = ex

            End Try
        End Set
    End Property
    Public Property jobid As Integer
        Get
            Try

                If proParent.Rows(proRowIndex).IsNull("jobid") = True Then Return -1
                Return proParent.Rows(proRowIndex).Item("jobid")

            Catch ex As Exception
                Exception = ex
                Return -1

            End Try
        End Get
        Set(value As Integer)
            Try
                proParent.Rows(proRowIndex).Item("jobid") = value

            Catch ex As Exception
                Exception = ex

            End Try
        End Set
    End Property
    ''' <summary>
    ''' A null read returns an empty string, which Insert and Update then send as an empty NVarChar
    ''' rather than a database null.
    ''' </summary>
    Public Property userlistid As String
        Get
            Try

                If proParent.Rows(proRowIndex).IsNull("userlistid") = True Then Return ""
                Return proParent.Rows(proRowIndex).Item("userlistid")

            Catch ex As Exception
                Exception = ex
                Return ""

            End Try
        End Get
        Set(value As String)
            Try
                proParent.Rows(proRowIndex).Item("userlistid") = value

            Catch ex As Exception
                Exception = ex

            End Try
        End Set
    End Property
    ''' <summary>
    ''' Returns Nothing for a null column, and that is the value Insert and Update test for before
    ''' sending DBNull, so a null otherinfo round-trips as null.
    ''' </summary>
    Public Property otherinfo As Object
        Get
            Try

                If proParent.Rows(proRowIndex).IsNull("otherinfo") = True Then Return Nothing
                Return proParent.Rows(proRowIndex).Item("otherinfo")

            Catch ex As Exception
                Exception = ex
                Return Nothing

            End Try
        End Get
        Set(value As Object)
            Try
                proParent.Rows(proRowIndex).Item("otherinfo") = value

            Catch ex As Exception
                Exception = ex

            End Try
        End Set
    End Property
    ''' <summary>
    ''' Null and failed reads return False, so a null is_inhouse, and likewise is_hosted below, is
    ''' written back by Insert and Update as 0.
    ''' </summary>
    Public Property is_inhouse As Boolean
        Get
            Try

                If proParent.Rows(proRowIndex).IsNull("is_inhouse") = True Then Return False
                Return proParent.Rows(proRowIndex).Item("is_inhouse")

            Catch ex As Exception
                Exception = ex
                Return False

            End Try
        End Get
        Set(value As Boolean)
            Try
                proParent.Rows(proRowIndex).Item("is_inhouse") = value

            Catch ex As Exception
                Exception = ex

            End Try
        End Set
    End Property
    Public Property is_hosted As Boolean
        Get
            Try

                If proParent.Rows(proRowIndex).IsNull("is_hosted") = True Then Return False
                Return proParent.Rows(proRowIndex).Item("is_hosted")

            Catch ex As Exception
                Exception = ex
                Return False

            End Try
        End Get
        Set(value As Boolean)
            Try
                proParent.Rows(proRowIndex).Item("is_hosted") = value

            Catch ex As Exception
                Exception = ex

            End Try
        End Set
    End Property
    ''' <summary>
    ''' Here -1 stands for a null customerid, and Insert and Update turn it back into DBNull. For
    ''' example, a row with a null customerid reads as -1 and is written as null. By contrast,
    ''' queueid and jobid send -1 as an actual value.
    ''' </summary>
    Public Property customerid As Integer
        Get
            Try

                If proParent.Rows(proRowIndex).IsNull("customerid") = True Then Return -1
                Return proParent.Rows(proRowIndex).Item("customerid")

            Catch ex As Exception
                Exception = ex
                Return -1

            End Try
        End Get
        Set(value As Integer)
            Try
                proParent.Rows(proRowIndex).Item("customerid") = value

            Catch ex As Exception
                Exception = ex

            End Try
        End Set
    End Property 

    ''' <summary>
    ''' Reads every property into a parameter in turn and then runs the insert procedure. A getter
    ''' that fails records its error in Exception, but the call goes on and sends that property's
    ''' default value.
    ''' </summary>
    Public Sub Insert()

        Dim conn As SqlClient.SqlConnection = Nothing
        Dim cmd As SqlClient.SqlCommand
        Dim param As SqlClient.SqlParameter = Nothing

        Exception = Nothing
        Try

            ' The check after this call reads Exception, so an error left there is appended to the
            ' message. A connection that is not open becomes a thrown exception, which the catch
            ' below stores.
            conn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)

            If conn.State <> ConnectionState.Open Then
                If Exception Is Nothing Then
                    Throw New Exception("Can not connect to the database.")

                Else
                    Throw New Exception("Can not connect to the database - " & Exception.Message)

                End If

            End If

            cmd = conn.CreateCommand
            param = New SqlClient.SqlParameter
            param.ParameterName = "queueid"
            param.SqlDbType = SqlDbType.Int
            param.SqlValue = queueid
            cmd.Parameters.Add(param)
            param = New SqlClient.SqlParameter
            param.ParameterName = "released"
            param.SqlDbType = SqlDbType.DateTime
            param.SqlValue = released
            cmd.Parameters.Add(param)
            param = New SqlClient.SqlParameter
            param.ParameterName = "jobid"
            param.SqlDbType = SqlDbType.Int
            param.SqlValue = jobid
            cmd.Parameters.Add(param)
            param = New SqlClient.SqlParameter
            param.ParameterName = "userlistid"
            param.SqlDbType = SqlDbType.NVarChar
            param.SqlValue = userlistid
            cmd.Parameters.Add(param)
            param = New SqlClient.SqlParameter
            With param
                .ParameterName = "otherinfo"
                .SqlDbType = SqlDbType.Variant
                If otherinfo Is Nothing Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = otherinfo
                End If
            End With
            cmd.Parameters.Add(param)
            param = New SqlClient.SqlParameter
            param.ParameterName = "is_inhouse"
            param.SqlDbType = SqlDbType.Bit
            param.SqlValue = is_inhouse
            cmd.Parameters.Add(param)
            param = New SqlClient.SqlParameter
            param.ParameterName = "is_hosted"
            param.SqlDbType = SqlDbType.Bit
            param.SqlValue = is_hosted
            cmd.Parameters.Add(param)
            param = New SqlClient.SqlParameter
            With param
                .ParameterName = "customerid"
                .SqlDbType = SqlDbType.Int
                ' A value of -1 is the getter's result for null or a failed read, so it is sent as
                ' DBNull. Any other number, including 0, is sent as given.
                If customerid = -1 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = customerid
                End If
            End With
            cmd.Parameters.Add(param)
            cmd.CommandTimeout = 120
            cmd.CommandText = "zalvilix_myefaact_tblsupportqueue_INStblSupportQueue"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            Exception = ex
            Exit Sub

        Finally
            Try
                ' conn stays Nothing if the connection call threw, which makes Close fail. The
                ' inner Try swallows that failure so the error already stored by the catch is
                ' kept.
                conn.Close()

            Catch ex As Exception
            End Try

        End Try

    End Sub 
    ''' <summary>
    ''' Sends the same eight parameters with the same null handling as Insert; only the procedure
    ''' name differs. The row's local change state is left as it is, and UpdateSource is the
    ''' separate step that accepts it in memory.
    ''' </summary>
    Public Sub Update()

        Dim conn As SqlClient.SqlConnection = Nothing
        Dim cmd As SqlClient.SqlCommand
        Dim param As SqlClient.SqlParameter = Nothing

        Exception = Nothing
        Try

            conn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)

            If conn.State <> ConnectionState.Open Then
                If Exception Is Nothing Then
                    Throw New Exception("Can not connect to the database.")

                Else
                    Throw New Exception("Can not connect to the database - " & Exception.Message)

                End If

            End If

            cmd = conn.CreateCommand
            param = New SqlClient.SqlParameter
            param.ParameterName = "queueid"
            param.SqlDbType = SqlDbType.Int
            param.SqlValue = queueid
            cmd.Parameters.Add(param)
            param = New SqlClient.SqlParameter
            param.ParameterName = "released"
            param.SqlDbType = SqlDbType.DateTime
            param.SqlValue = released
            cmd.Parameters.Add(param)
            param = New SqlClient.SqlParameter
            param.ParameterName = "jobid"
            param.SqlDbType = SqlDbType.Int
            param.SqlValue = jobid
            cmd.Parameters.Add(param)
            param = New SqlClient.SqlParameter
            param.ParameterName = "userlistid"
            param.SqlDbType = SqlDbType.NVarChar
            param.SqlValue = userlistid
            cmd.Parameters.Add(param)
            param = New SqlClient.SqlParameter
            With param
                .ParameterName = "otherinfo"
                .SqlDbType = SqlDbType.Variant
                If otherinfo Is Nothing Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = otherinfo
                End If
            End With
            cmd.Parameters.Add(param)
            param = New SqlClient.SqlParameter
            param.ParameterName = "is_inhouse"
            param.SqlDbType = SqlDbType.Bit
            param.SqlValue = is_inhouse
            cmd.Parameters.Add(param)
            param = New SqlClient.SqlParameter
            param.ParameterName = "is_hosted"
            param.SqlDbType = SqlDbType.Bit
            param.SqlValue = is_hosted
            cmd.Parameters.Add(param)
            param = New SqlClient.SqlParameter
            With param
                .ParameterName = "customerid"
                .SqlDbType = SqlDbType.Int
                If customerid = -1 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = customerid
                End If
            End With
            cmd.Parameters.Add(param)
            cmd.CommandTimeout = 120
            cmd.CommandText = "zalvilix_myefaact_tblsupportqueue_UPDtblSupportQueue"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            Exception = ex
            Exit Sub

        Finally
            Try
                conn.Close()

            Catch ex As Exception
            End Try

        End Try

    End Sub 
    ''' <summary>
    ''' Passes only queueid, so the database row is chosen by that key alone; a null or failed read
    ''' sends -1. The local DataTable row is not removed.
    ''' </summary>
    Public Sub Delete()

        Exception = Nothing
        Dim conn As SqlClient.SqlConnection = Nothing
        Dim cmd As SqlClient.SqlCommand
        Dim param As SqlClient.SqlParameter = Nothing

        Try

            conn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)

            If conn.State <> ConnectionState.Open Then
                If Exception Is Nothing Then
                    Throw New Exception("Can not connect to the database.")

                Else
                    Throw New Exception("Can not connect to the database - " & Exception.Message)

                End If

            End If

            cmd = conn.CreateCommand
            param = New SqlClient.SqlParameter
            param.ParameterName = "queueid"
            param.SqlDbType = SqlDbType.Int
            param.SqlValue = queueid
            cmd.Parameters.Add(param)
            cmd.CommandTimeout = 120
            cmd.CommandText = "zalvilix_myefaact_tblsupportqueue_DELtblSupportQueue"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            Exception = ex
            Exit Sub

        Finally
            Try
                conn.Close()

            Catch ex As Exception
            End Try

        End Try

    End Sub 
    ''' <summary>
    ''' Calls AcceptChanges on the bound row only, which makes its current values the original ones
    ''' and clears its modified state. Nothing is sent to the database, and an out-of-range index
    ''' ends up in Exception.
    ''' </summary>
    Public Sub UpdateSource()

        Exception = Nothing
        Try
            proParent.Rows(proRowIndex).AcceptChanges()

        Catch ex As Exception
            Exception = ex
            Exit Sub

        End Try

    End Sub

End Class
