''' <summary>
''' Loads, inserts and deletes a customer's QuickBooks link records through stored procedures, and
''' holds loaded records as clstblCustomerQuickBooksInfo_row objects keyed by CustomerId. The
''' CustomerId constructor fills the dictionary from the GET procedure. Insert and Delete call the
''' INS and DEL procedures directly and never change the dictionary. Each of these opens its own
''' connection, runs one command with a 120-second timeout and closes the connection in Finally. No
''' member throws to the caller; every member except the empty constructor first clears the public
''' Exception field and stores any caught error there, so callers must check it after each call.
''' </summary>
Public Class clstblCustomerQuickBooksInfo
    Inherits Generic.Dictionary(Of Integer, clstblCustomerQuickBooksInfo_row)

    ''' <summary>
    ''' Holds the error from the latest constructor or method call, or Nothing if that call
    ''' succeeded. It is the only failure signal, since errors are caught rather than rethrown.
    ''' </summary>
    Public Exception As Exception

    ''' <summary>
    ''' Creates an empty collection without touching the database, which is enough for calling
    ''' Insert or Delete.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Loads every row the GET procedure returns for CustomerId. If loading fails partway, the rows
    ''' added so far stay in place and the error goes to Exception.
    ''' </summary>
    Public Sub New(ByVal CustomerId As Integer)
        Me.Exception = Nothing
        Dim SQLClientConnection As SqlClient.SqlConnection = Nothing
        Dim SQLClientDataReader As SqlClient.SqlDataReader = Nothing
        Dim SQLClientParameter As SqlClient.SqlParameter = Nothing

        Me.Clear()

        Try

            SQLClientConnection = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Me.Exception)
            ' If the helper returns Nothing, reading State raises a NullReferenceException, which
            ' the Catch stores like any other connection failure.
            If SQLClientConnection.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If
            Dim SQLClientCommand As SqlClient.SqlCommand = SQLClientConnection.CreateCommand()

            SQLClientParameter = New SqlClient.SqlParameter
            SQLClientParameter.ParameterName = "CustomerId"
            SQLClientParameter.SqlDbType = SqlDbType.Int
            SQLClientParameter.SqlValue = CustomerId
            SQLClientCommand.Parameters.Add(SQLClientParameter)

            SQLClientCommand.CommandTimeout = 120

            SQLClientCommand.CommandText = "efs_GETtblCustomerQuickBooksInfo"
            SQLClientCommand.CommandType = CommandType.StoredProcedure
            SQLClientDataReader = SQLClientCommand.ExecuteReader()

            ' With no rows the dictionary stays empty and Exception stays Nothing, so an empty
            ' result is not treated as an error.
            If SQLClientDataReader.HasRows Then
                While SQLClientDataReader.Read()
                    Dim row As New clstblCustomerQuickBooksInfo_row()
                    With row
                        ' CustomerId, QuickBooksId and UseZalvilixQbLicense are cast without a
                        ' DBNull check, so a NULL in any of them makes the cast throw and ends
                        ' loading. The two product columns keep the row's String.Empty defaults
                        ' when they are NULL.
                        .CustomerId = CInt(SQLClientDataReader(SQLClientDataReader.GetOrdinal("CustomerId")))
                        .QuickBooksId = CInt(SQLClientDataReader(SQLClientDataReader.GetOrdinal("QuickBooksId")))
                        .UseZalvilixQbLicense = CBool(SQLClientDataReader(SQLClientDataReader.GetOrdinal("UseZalvilixQbLicense")))
                        If Not SQLClientDataReader.IsDBNull(SQLClientDataReader.GetOrdinal("QBProductId")) Then .QBProductID = CStr(SQLClientDataReader(SQLClientDataReader.GetOrdinal("QBProductId")))
                        If Not SQLClientDataReader.IsDBNull(SQLClientDataReader.GetOrdinal("QBProductCode")) Then .QBProductCode = CStr(SQLClientDataReader(SQLClientDataReader.GetOrdinal("QBProductCode")))
                    End With
                    ' Rows are keyed by CustomerId, so a second row with the same CustomerId makes
                    ' Add throw ArgumentException; loading stops and the error goes to Exception.
                    ' For example, rows (5, 10) then (5, 11) leave one entry, with QuickBooksId
                    ' 10.
                    Me.Add(row.CustomerId, row)
                End While
            End If

        Catch ex As Exception
            Me.Exception = ex
        Finally
            ' The inner Try blocks swallow the NullReferenceException raised when the reader or
            ' connection was never assigned, for example after a failed connection step, so
            ' cleanup cannot replace the stored error.
            Try : SQLClientDataReader.Close() : Catch ex As Exception : End Try
            Try : SQLClientConnection.Close() : Catch ex As Exception : End Try
        End Try
    End Sub


    Public Sub New(ByVal LoginName As String)
        Me.Exception = Nothing
        Dim SQLClientConnection As SqlClient.SqlConnection = Nothing
        Dim SQLClientDataReader As SqlClient.SqlDataReader = Nothing

        Me.Clear()

        Try
        Finally
            Try : SQLClientDataReader.Close() : Catch ex As Exception : End Try
            Try : SQLClientConnection.Close() : Catch ex As Exception : End Try
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a link record without product fields, because no QBProductID or QBProductCode
    ''' parameter is sent. Any dictionary loaded earlier is not updated, so reload it to see the new
    ''' record.
    ''' </summary>
    Public Sub Insert(ByVal CustomerId As Integer, ByVal QuickBooksId As Integer, ByVal UseZalvilixQbLicense As Boolean)

        Me.Exception = Nothing
        Dim SQLClientConnection As SqlClient.SqlConnection = Nothing
        Dim SQLClientParameter As SqlClient.SqlParameter = Nothing

        Try

            SQLClientConnection = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Me.Exception)
            If SQLClientConnection.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If
            Dim SQLClientCommand As SqlClient.SqlCommand = SQLClientConnection.CreateCommand()

            SQLClientParameter = New SqlClient.SqlParameter
            SQLClientParameter.ParameterName = "CustomerId"
            SQLClientParameter.SqlDbType = SqlDbType.Int
            SQLClientParameter.SqlValue = CustomerId
            SQLClientCommand.Parameters.Add(SQLClientParameter)

            SQLClientParameter = New SqlClient.SqlParameter
            SQLClientParameter.ParameterName = "QuickBooksId"
            SQLClientParameter.SqlDbType = SqlDbType.Int
            SQLClientParameter.SqlValue = QuickBooksId
            SQLClientCommand.Parameters.Add(SQLClientParameter)

            SQLClientParameter = New SqlClient.SqlParameter
            SQLClientParameter.ParameterName = "UseZalvilixQbLicense"
            SQLClientParameter.SqlDbType = SqlDbType.Bit
            SQLClientParameter.SqlValue = UseZalvilixQbLicense
            SQLClientCommand.Parameters.Add(SQLClientParameter)

            SQLClientCommand.CommandTimeout = 120

            SQLClientCommand.CommandText = "efs_INStblCustomerQuickBooksInfo"
            SQLClientCommand.CommandType = CommandType.StoredProcedure
            ' The affected-row count is discarded, so an insert that changes nothing still leaves
            ' Exception as Nothing.
            SQLClientCommand.ExecuteNonQuery()
        Catch ex As Exception
            Me.Exception = ex
        Finally
            Try : SQLClientConnection.Close() : Catch ex As Exception : End Try
        End Try
    End Sub

    ''' <summary>
    ''' Works like the three-argument Insert, and also sends both product values as NVarChar.
    ''' </summary>
    Public Sub Insert(ByVal CustomerId As Integer, ByVal QuickBooksId As Integer, ByVal UseZalvilixQbLicense As Boolean, ByVal QBProductID As String, ByVal QBProductCode As String)

        Me.Exception = Nothing
        Dim SQLClientConnection As SqlClient.SqlConnection = Nothing
        Dim SQLClientParameter As SqlClient.SqlParameter = Nothing

        Try

            SQLClientConnection = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Me.Exception)
            If SQLClientConnection.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If
            Dim SQLClientCommand As SqlClient.SqlCommand = SQLClientConnection.CreateCommand()

            SQLClientParameter = New SqlClient.SqlParameter
            SQLClientParameter.ParameterName = "CustomerId"
            SQLClientParameter.SqlDbType = SqlDbType.Int
            SQLClientParameter.SqlValue = CustomerId
            SQLClientCommand.Parameters.Add(SQLClientParameter)

            SQLClientParameter = New SqlClient.SqlParameter
            SQLClientParameter.ParameterName = "QuickBooksId"
            SQLClientParameter.SqlDbType = SqlDbType.Int
            SQLClientParameter.SqlValue = QuickBooksId
            SQLClientCommand.Parameters.Add(SQLClientParameter)

            SQLClientParameter = New SqlClient.SqlParameter
            SQLClientParameter.ParameterName = "UseZalvilixQbLicense"
            SQLClientParameter.SqlDbType = SqlDbType.Bit
            SQLClientParameter.SqlValue = UseZalvilixQbLicense
            SQLClientCommand.Parameters.Add(SQLClientParameter)

            SQLClientParameter = New SqlClient.SqlParameter
            SQLClientParameter.ParameterName = "QBProductID"
            SQLClientParameter.SqlDbType = SqlDbType.NVarChar
            SQLClientParameter.SqlValue = QBProductID
            SQLClientCommand.Parameters.Add(SQLClientParameter)

            SQLClientParameter = New SqlClient.SqlParameter
            SQLClientParameter.ParameterName = "QBProductCode"
            SQLClientParameter.SqlDbType = SqlDbType.NVarChar
            SQLClientParameter.SqlValue = QBProductCode
            SQLClientCommand.Parameters.Add(SQLClientParameter)

            SQLClientCommand.CommandTimeout = 120

            SQLClientCommand.CommandText = "efs_INStblCustomerQuickBooksInfo"
            SQLClientCommand.CommandType = CommandType.StoredProcedure
            SQLClientCommand.ExecuteNonQuery()
        Catch ex As Exception
            Me.Exception = ex
        Finally
            Try : SQLClientConnection.Close() : Catch ex As Exception : End Try
        End Try
    End Sub

    ''' <summary>
    ''' Deletes by the pair of CustomerId and QuickBooksId. Entries already loaded into this
    ''' dictionary are not removed, so a fresh CustomerId load is needed to see the result.
    ''' </summary>
    Public Sub Delete(ByVal CustomerId As Integer, ByVal QuickBooksId As Integer)
        Me.Exception = Nothing
        Dim SQLClientConnection As SqlClient.SqlConnection = Nothing
        Dim SQLClientParameter As SqlClient.SqlParameter = Nothing

        Try

            SQLClientConnection = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Me.Exception)
            If SQLClientConnection.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If
            Dim SQLClientCommand As SqlClient.SqlCommand = SQLClientConnection.CreateCommand()

            SQLClientParameter = New SqlClient.SqlParameter
            SQLClientParameter.ParameterName = "CustomerId"
            SQLClientParameter.SqlDbType = SqlDbType.Int
            SQLClientParameter.SqlValue = CustomerId
            SQLClientCommand.Parameters.Add(SQLClientParameter)

            SQLClientParameter = New SqlClient.SqlParameter
            SQLClientParameter.ParameterName = "QuickBooksId"
            SQLClientParameter.SqlDbType = SqlDbType.Int
            SQLClientParameter.SqlValue = QuickBooksId
            SQLClientCommand.Parameters.Add(SQLClientParameter)

            SQLClientCommand.CommandTimeout = 120

            SQLClientCommand.CommandText = "efs_DELtblCustomerQuickBooksInfo"
            SQLClientCommand.CommandType = CommandType.StoredProcedure
            SQLClientCommand.ExecuteNonQuery()
        Catch ex As Exception
            Me.Exception = ex
        Finally
            Try : SQLClientConnection.Close() : Catch ex As Exception : End Try
        End Try

    End Sub

End Class
