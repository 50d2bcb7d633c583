' Loads transaction rows into a dictionary keyed by transaction id. The rows come either from
' command text the caller supplies or from efs_GettblTransaction filtered by e-mail and password.
' Both constructors map the same reader columns into clstblTransaction_row objects, and both set a
' shared flag as soon as any row has transaction type 1; ContainsLicensing reports that flag.
' ContainsLicensingForCustomer scans the rows already loaded, while ActiveRestorProcessExists
' queries the database afresh. Errors are stored in the public Exception field rather than thrown.
Imports System.Data

''' <summary>
''' Keys are TransID values. Add throws on a repeated id, which ends loading at that row; earlier
''' rows stay in place and the error is kept in Exception.
''' </summary>
Public Class clstblTransaction : Inherits System.Collections.Generic.Dictionary(Of Integer, clstblTransaction_row)
    Public Exception As System.Exception = Nothing

    Sub New()

    End Sub
    ''' <summary>
    ''' CommandText and CommandType reach the command unchanged and no parameters are added, so the
    ''' text must be complete on its own. The result set must include every column read below.
    ''' </summary>
    Sub New(ByVal CommandText As String, ByVal CommandType As CommandType)
        Exception = Nothing
        'And get the existing ones
        Dim SQLConn As System.Data.SqlClient.SqlConnection = Nothing
        Dim SQLDR As System.Data.SqlClient.SqlDataReader = Nothing
        Try
            SQLConn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If SQLConn.State <> ConnectionState.Open Then Throw New Exception("Can not connect to the database...")
            Dim SQLCmd As System.Data.SqlClient.SqlCommand = SQLConn.CreateCommand
            SQLCmd.CommandTimeout = 120
            SQLCmd.CommandText = CommandText
            SQLCmd.CommandType = CommandType
            SQLDR = SQLCmd.ExecuteReader
            Do While SQLDR.Read
                Dim tbltransaction1_row As New clstblTransaction_row
                With tbltransaction1_row
                    .TransID = SQLDR.Item(SQLDR.GetOrdinal("TransID"))
                    .TransTypeID = SQLDR.Item(SQLDR.GetOrdinal("TransTypeID"))
                    ' proContainsLicensing, declared further down, is set to False before this
                    ' constructor body runs. Once one row sets it to True, nothing sets it back.
                    If .TransTypeID = 1 Then proContainsLicensing = True
                    .TransCreateDate = SQLDR.Item(SQLDR.GetOrdinal("TransCreateDate"))
                    ' TransAccepted and TransActionBy are read only when TransActionDate is
                    ' present; otherwise those properties keep whatever the new row object starts
                    ' with.
                    If Not SQLDR.IsDBNull(SQLDR.GetOrdinal("TransActionDate")) Then
                        .TransActionDate = SQLDR.Item(SQLDR.GetOrdinal("TransActionDate"))
                        .TransAccepted = SQLDR.Item(SQLDR.GetOrdinal("TransAccepted"))
                        .TransActionBy = SQLDR.Item(SQLDR.GetOrdinal("TransActionBy"))
                    End If
                    .TransComplete = SQLDR.Item(SQLDR.GetOrdinal("TransComplete"))
                    .OrigCustomerID = SQLDR.Item(SQLDR.GetOrdinal("OrigCustomerID"))
                    .OrigName = SQLDR.Item(SQLDR.GetOrdinal("OrigName"))
                    .DestCustomerID = SQLDR.Item(SQLDR.GetOrdinal("DestCustomerID"))
                    .DestName = SQLDR.Item(SQLDR.GetOrdinal("DestName"))
                    ' The IsPrimary column feeds the IsPrimaryContact property.
                    .IsPrimaryContact = SQLDR.Item(SQLDR.GetOrdinal("IsPrimary"))
                    .TransType = SQLDR.Item(SQLDR.GetOrdinal("TransType"))
                    .TransDesc = SQLDR.Item(SQLDR.GetOrdinal("TransDesc"))
                    .DirectionToUser = SQLDR.Item(SQLDR.GetOrdinal("DirectionToUser"))
                    If Not SQLDR.IsDBNull(SQLDR.GetOrdinal("EventTypeId")) Then .EventTypeId = SQLDR.Item(SQLDR.GetOrdinal("EventTypeId"))
                    .Visible = SQLDR.Item(SQLDR.GetOrdinal("Visible"))
                    If Not SQLDR.IsDBNull(SQLDR.GetOrdinal("OtherInfo")) Then .OtherInfo = SQLDR.Item(SQLDR.GetOrdinal("OtherInfo"))
                End With
                Me.Add(tbltransaction1_row.TransID, tbltransaction1_row)
            Loop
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
    ''' Uses the same row mapping as the other constructor, but the rows come from
    ''' efs_GettblTransaction, with the e-mail and password passed as NVarChar parameters.
    ''' </summary>
    Sub New(ByVal eMail As String, ByVal Password As String)
        Exception = Nothing
        'Get ALL the Transactions for this User
        Dim SQLConn As System.Data.SqlClient.SqlConnection = Nothing
        Dim SQLDR As System.Data.SqlClient.SqlDataReader = Nothing
        Dim SQLParam As System.Data.SqlClient.SqlParameter = Nothing
        Try
            SQLConn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If SQLConn.State <> ConnectionState.Open Then Throw New Exception("Can not connect to the database...")
            Dim SQLCmd As System.Data.SqlClient.SqlCommand = SQLConn.CreateCommand
            SQLParam = New System.Data.SqlClient.SqlParameter
            SQLParam.ParameterName = "eMail"
            SQLParam.SqlDbType = SqlDbType.NVarChar
            SQLParam.SqlValue = eMail
            SQLCmd.Parameters.Add(SQLParam)
            SQLParam = New System.Data.SqlClient.SqlParameter
            SQLParam.ParameterName = "Password"
            SQLParam.SqlDbType = SqlDbType.NVarChar
            SQLParam.SqlValue = Password
            SQLCmd.Parameters.Add(SQLParam)

            SQLCmd.CommandTimeout = 120
            SQLCmd.CommandText = "efs_GettblTransaction"
            SQLCmd.CommandType = CommandType.StoredProcedure
            SQLDR = SQLCmd.ExecuteReader
            Do While SQLDR.Read
                Dim tbltransaction1_row As New clstblTransaction_row
                With tbltransaction1_row
                    .TransID = SQLDR.Item(SQLDR.GetOrdinal("TransID"))
                    .TransTypeID = SQLDR.Item(SQLDR.GetOrdinal("TransTypeID"))
                    If .TransTypeID = 1 Then proContainsLicensing = True
                    .TransCreateDate = SQLDR.Item(SQLDR.GetOrdinal("TransCreateDate"))
                    If Not SQLDR.IsDBNull(SQLDR.GetOrdinal("TransActionDate")) Then
                        .TransActionDate = SQLDR.Item(SQLDR.GetOrdinal("TransActionDate"))
                        .TransAccepted = SQLDR.Item(SQLDR.GetOrdinal("TransAccepted"))
                        .TransActionBy = SQLDR.Item(SQLDR.GetOrdinal("TransActionBy"))
                    End If
                    .TransComplete = SQLDR.Item(SQLDR.GetOrdinal("TransComplete"))
                    .OrigCustomerID = SQLDR.Item(SQLDR.GetOrdinal("OrigCustomerID"))
                    .OrigName = SQLDR.Item(SQLDR.GetOrdinal("OrigName"))
                    .DestCustomerID = SQLDR.Item(SQLDR.GetOrdinal("DestCustomerID"))
                    .DestName = SQLDR.Item(SQLDR.GetOrdinal("DestName"))
                    .IsPrimaryContact = SQLDR.Item(SQLDR.GetOrdinal("IsPrimary"))
                    .TransType = SQLDR.Item(SQLDR.GetOrdinal("TransType"))
                    .TransDesc = SQLDR.Item(SQLDR.GetOrdinal("TransDesc"))
                    .DirectionToUser = SQLDR.Item(SQLDR.GetOrdinal("DirectionToUser"))
                    If Not SQLDR.IsDBNull(SQLDR.GetOrdinal("EventTypeId")) Then .EventTypeId = SQLDR.Item(SQLDR.GetOrdinal("EventTypeId"))
                    .Visible = SQLDR.Item(SQLDR.GetOrdinal("Visible"))
                    If Not SQLDR.IsDBNull(SQLDR.GetOrdinal("OtherInfo")) Then .OtherInfo = SQLDR.Item(SQLDR.GetOrdinal("OtherInfo"))
                End With
                Me.Add(tbltransaction1_row.TransID, tbltransaction1_row)
            Loop
        Catch ex As Exception
            Exception = ex
        Finally
            ' SQLDR is still Nothing when the failure happens before ExecuteReader. The empty
            ' Catch absorbs the resulting error so the connection is still closed.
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

    Dim proContainsLicensing As Boolean = False
    Public ReadOnly Property ContainsLicensing() As Boolean
        Get
            ContainsLicensing = proContainsLicensing
        End Get
    End Property


    ''' <summary>
    ''' Returns True at the first loaded row whose DestCustomerID equals CustomerID and whose
    ''' TransTypeID is 1. For example, rows (Dest 7, type 2) and (Dest 7, type 1) give True for 7
    ''' and False for 8. It checks only rows already loaded, so an empty dictionary gives False.
    ''' </summary>
    Public Function ContainsLicensingForCustomer(ByVal CustomerID As Integer) As Boolean

        ContainsLicensingForCustomer = False
        For Each TransKey In Me.Keys
            If Me(TransKey).DestCustomerID = CustomerID And Me(TransKey).TransTypeID = 1 Then
                ContainsLicensingForCustomer = True
                Exit Function
            End If
        Next

    End Function
    ''' <summary>
    ''' True when efs_GettblTransaction_3 returns at least one row for CustomerID; the rows
    ''' themselves are not read. Exception is not cleared first, so an earlier error stays visible
    ''' unless this call replaces it. On any failure the result is False.
    ''' </summary>
    Public Function ActiveRestorProcessExists(ByVal CustomerID As Integer) As Boolean
        ActiveRestorProcessExists = False
        Dim SQLConn As System.Data.SqlClient.SqlConnection = Nothing
        Dim SQLDR As System.Data.SqlClient.SqlDataReader = Nothing
        Dim SQLParam As System.Data.SqlClient.SqlParameter = Nothing
        Try
            SQLConn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If SQLConn.State <> ConnectionState.Open Then Throw New Exception("Can not connect to the database...")
            Dim SQLCmd As System.Data.SqlClient.SqlCommand = SQLConn.CreateCommand
            SQLParam = New System.Data.SqlClient.SqlParameter
            SQLParam.ParameterName = "CustomerID"
            SQLParam.SqlDbType = SqlDbType.Int
            SQLParam.SqlValue = CustomerID
            SQLCmd.Parameters.Add(SQLParam)
            SQLCmd.CommandTimeout = 120
            SQLCmd.CommandText = "efs_GettblTransaction_3"
            SQLCmd.CommandType = CommandType.StoredProcedure
            SQLDR = SQLCmd.ExecuteReader
            If SQLDR.HasRows Then ActiveRestorProcessExists = True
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
    End Function

End Class
