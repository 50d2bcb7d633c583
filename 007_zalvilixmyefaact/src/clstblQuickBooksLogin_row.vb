Imports System.Data
Imports System.Data.SqlClient
Imports SqlParameter = System.Data.SqlClient.SqlParameter
Imports zalvilix.sql
Imports zalvilix.security

''' <summary>
''' One QuickBooks session. StartExec registers it and sets Id. EndExec removes the row with that
''' Id. Id stays -1 until StartExec succeeds.
''' </summary>
Public Class clstblQuickBooksLogin_row
    ''' <summary>
    ''' Holds only the failure from the most recent StartExec or EndExec, because each one clears it
    ''' first.
    ''' </summary>
    Dim proException As System.Exception = Nothing
    Dim proId As Integer = -1
    Dim prostarttime As Date = Nothing
    Dim proendtime As Date = Nothing
    Dim prologinname As String = String.Empty


    Public Sub New()
    End Sub

    Public Property Id() As Integer
        Get
            Return proId
        End Get
        Set(ByVal value As Integer)
            proId = value
        End Set
    End Property

    Public Property StartTime() As Date
        Get
            Return prostarttime
        End Get
        Set(ByVal value As Date)
            prostarttime = value
        End Set
    End Property

    Public Property EndTime() As Date
        Get
            Return proendtime
        End Get
        Set(ByVal value As Date)
            proendtime = value
        End Set
    End Property

    Public Property LoginName() As String
        Get
            Return prologinname
        End Get
        Set(ByVal value As String)
            prologinname = value
        End Set
    End Property

    Public ReadOnly Property Exception() As System.Exception
        Get
            Return proException
        End Get
    End Property

    ''' <summary>
    ''' Errors never propagate to the caller; every failure lands in proException, so callers must
    ''' check Exception after each call to know whether Id is valid.
    ''' </summary>
    Public Sub StartExec()
        proException = Nothing
        Dim cn As SqlConnection = Nothing
        Dim dr As SqlDataReader = Nothing
        Dim p As SqlParameter = Nothing
        Try
            Dim x() As String = My.User.Name.Split("\")
            prologinname = x(1)
            cn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            ' Turning a closed connection into an exception sends it through the same Catch path
            ' as any other failure; a Nothing connection fails here too, with a
            ' NullReferenceException.
            If (cn.State <> ConnectionState.Open) Then Throw New Exception("Can not connect to the database.")
            Dim cmd As SqlCommand = cn.CreateCommand
            p = New SqlParameter
            p.ParameterName = "LoginName"
            p.SqlDbType = SqlDbType.NVarChar
            p.SqlValue = prologinname
            cmd.Parameters.Add(p)
            p = New SqlParameter
            p.ParameterName = "ServerName"
            p.SqlDbType = SqlDbType.NVarChar
            ' The local computer name is sent along with the login name.
            p.SqlValue = My.Computer.Name
            cmd.Parameters.Add(p)
            ' Allows the procedure up to 120 seconds before the command times out.
            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_INStblQuickBooksLogin1"
            cmd.CommandType = CommandType.StoredProcedure
            dr = cmd.ExecuteReader
            ' If the procedure returns no row, Read returns False and dr(0) throws, so proId keeps
            ' whatever value it held before.
            dr.Read()
            ' The first column of the first row is the new session Id. Pass it to CanExecute as
            ' MyId. EndExec uses it to delete the row.
            proId = dr(0)
        Catch ex As Exception
            proException = ex
        Finally
            ' The reader and the connection are each closed inside their own Try, because either
            ' may still be Nothing after an early failure and that close would throw.
            Try
                dr.Close()
            Catch
            End Try
            Try
                cn.Close()
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' If StartExec never succeeded, the Id sent is still -1.
    ''' </summary>
    Public Sub EndExec()
        proException = Nothing
        Dim cn As SqlConnection = Nothing
        Dim p As SqlParameter = Nothing
        Try
            cn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If (cn.State <> ConnectionState.Open) Then Throw New Exception("Can not connect to the database.")
            Dim cmd As SqlCommand = cn.CreateCommand
            p = New SqlParameter
            p.ParameterName = "Id"
            p.SqlDbType = SqlDbType.Int
            ' proId is not reset after the delete, so calling EndExec twice sends the same Id
            ' twice.
            p.SqlValue = proId
            cmd.Parameters.Add(p)
            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_DELtblQuickBooksLogin"
            cmd.CommandType = CommandType.StoredProcedure
            ' The affected-row count is ignored, so deleting an Id that matches no row is not
            ' reported as an error.
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            proException = ex
        Finally
            Try
                cn.Close()
            Catch
            End Try
        End Try
    End Sub

End Class
