' Reads host server records from the support database and answers lookups over them.
' clstblHostServers is a dictionary of clstblHostServers_row keyed by ServerID, filled by its Stmt
' constructor, which also keeps a DataTable copy of the same query. Each row queries its assigned
' customer count through a stored procedure whenever its ServerID is set, and
' SuggestedNextServerAssignment picks a server from those counts. clstblHostSQLInstanceID loads a
' single SQL instance record, either by customer or by instance name and server. Failures are
' caught and stored in each object's public Exception field rather than thrown, so callers check
' that field after each call.
Imports System.Data.SqlClient

Public Class clstblHostServers
	Inherits System.Collections.Generic.Dictionary(Of Integer, clstblHostServers_row)

	''' <summary>
	''' Holds the error caught by the Stmt constructor; Nothing means the load ran to the end.
	''' </summary>
	Public Exception As Exception = Nothing

	''' <summary>
	''' Assigned only when the query returns rows; otherwise GetDataTable returns Nothing.
	''' </summary>
	Private DT As DataTable = Nothing

	''' <summary>
	''' Leaves the collection empty without touching the database, with Exception and the DataTable
	''' both Nothing.
	''' </summary>
	Public Sub New()

	End Sub

	''' <summary>
	''' An empty Stmt selects all servers ordered by name. Any other text runs as given and must
	''' return the ServerID, ServerName, ServerIPAddress, ServerInternalIPAddress, DomainName and
	''' IsMultiInstance columns, because GetOrdinal throws for a missing column.
	''' </summary>
	Public Sub New(ByVal Stmt As String)
		Exception = Nothing
		Dim LocalConn As SqlConnection = Nothing
		Dim DR As SqlDataReader = Nothing
		Dim Row As clstblHostServers_row
		Dim cmd_2 As SqlCommand = Nothing
		Dim DR_2 As SqlDataReader = Nothing

		Try

			LocalConn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
			If (LocalConn.State <> ConnectionState.Open) Then Throw New Exception("Can not connect to the database.")
			Dim cmd As SqlCommand = LocalConn.CreateCommand

			' A second command on the same connection runs the same statement again after the
			' dictionary is filled, so the DataTable gets its own reader; by then the first reader
			' has been read to the end.
			cmd_2 = LocalConn.CreateCommand

			With cmd
				.CommandTimeout = 120
				If Stmt.Length = 0 Then
					.CommandText = "SELECT * FROM tblHostServers order by servername"
				Else
					.CommandText = Stmt
				End If
				.CommandType = CommandType.Text
				DR = .ExecuteReader
			End With

			If DR.HasRows = True Then
				While DR.Read
					Row = New clstblHostServers_row
					With Row
						' ServerID is assigned before the other fields, and its setter immediately
						' queries the customer count, so each row costs one extra connection and
						' procedure call. A null ServerID leaves both the ID and the count at -1.
						If DR.IsDBNull(DR.GetOrdinal("ServerID")) = False Then .ServerID = DR(DR.GetOrdinal("ServerID"))
						If DR.IsDBNull(DR.GetOrdinal("ServerName")) = False Then .ServerName = DR(DR.GetOrdinal("ServerName"))
						If DR.IsDBNull(DR.GetOrdinal("ServerIPAddress")) = False Then .ServerIPAddress = DR(DR.GetOrdinal("ServerIPAddress"))
						If DR.IsDBNull(DR.GetOrdinal("ServerInternalIPAddress")) = False Then .ServerInternalIPAddress = DR(DR.GetOrdinal("ServerInternalIPAddress"))
						If DR.IsDBNull(DR.GetOrdinal("DomainName")) = False Then .DomainName = DR(DR.GetOrdinal("DomainName"))
						' IsMultiInstance has no DBNull check, so a null there raises an exception
						' that stops the loop and is stored in Exception.
						Row.IsMultiInstance = DR(DR.GetOrdinal("IsMultiInstance"))
					End With
					' Rows with a null ServerID all share the key -1, so a second such row makes
					' Add throw and ends the load.
					Me.Add(Row.ServerID, Row)
				End While

				With cmd_2
					.CommandTimeout = 120
					If Stmt.Length = 0 Then
						.CommandText = "SELECT * FROM tblHostServers order by servername"
					Else
						.CommandText = Stmt
					End If
					.CommandType = CommandType.Text
					DR_2 = .ExecuteReader
				End With

				' Reached only after the dictionary fill finished; Load copies all rows from the
				' second reader into a new table.
				DT = New DataTable
				DT.Load(DR_2)
			End If


		Catch ex As Exception
			Exception = ex
		Finally
			' Each close is isolated so that a reader never opened (DR_2 stays Nothing when the
			' first query has no rows) does not stop the others from closing.
			Try
				DR.Close()
			Catch ex As Exception
			End Try

			Try
				DR_2.Close()
			Catch ex As Exception
			End Try

			Try
				LocalConn.Close()
			Catch ex As Exception

			End Try
		End Try
	End Sub
	''' <summary>
	''' Function uses the number of customers assigned to each server and selects
	''' the server on which we currently have the least number of customers
	''' </summary>
	''' <returns>Returns the ServerID as Integer</returns>
	Public Function SuggestedNextServerAssignment() As Integer
		' Only servers with fewer than 1000 customers can be chosen. If none qualify or the
		' collection is empty, the result is -1. Ties go to the first server met, because the
		' test is strictly less than. A server whose count could not be read keeps -1, so it
		' is skipped. Example: counts 12, 7, 7 pick the first server with
		' 7.
		Dim Low As Integer = 1000
		Dim LowKey As Integer = -1
		For Each i As Integer In Keys
			If Item(i).NumberOfCustomersAssigned >= 0 AndAlso Item(i).NumberOfCustomersAssigned < Low Then
				Low = Item(i).NumberOfCustomersAssigned
				LowKey = i
			End If
		Next

		Return LowKey
	End Function

	''' <summary>
	''' The name match ignores case by lowering both sides, while the internal IP must match
	''' exactly; And evaluates both comparisons for each entry. An empty collection returns False.
	''' </summary>
	Public Function IsHostedServer(ByVal ComputerName As String, ByVal InternalIPAddress As String) As Boolean
		For Each i As Integer In Keys
			If (Item(i).ServerName.ToLower = ComputerName.ToLower) And (Item(i).ServerInternalIPAddress = InternalIPAddress) Then Return True
		Next
		Return False
	End Function

	''' <summary>
	''' The same case-insensitive name test without the IP check; the first match returns True.
	''' </summary>
	Public Function IsHostedServer(ByVal ComputerName As String) As Boolean
		For Each i As Integer In Keys
			If (Item(i).ServerName.ToLower = ComputerName.ToLower) Then Return True
		Next
		Return False
	End Function

	''' <summary>
	''' Returns 0, not -1, when no server name matches, so a miss looks the same as a server whose
	''' ServerID is 0.
	''' </summary>
	Public Function GetKeyByComputerName(ByVal ComputerName As String) As Integer
		For Each i As Integer In Keys
			If (Item(i).ServerName.ToLower = ComputerName.ToLower) Then Return i
		Next
		Return 0
	End Function

	''' <summary>
	''' Returns the table held by the collection itself, or Nothing when the query found no rows or
	''' failed before loading.
	''' </summary>
	Public Function GetDataTable() As DataTable

		Return DT

	End Function

End Class

''' <summary>
''' One host server record. The ID and name constructors each load a single row through a stored
''' procedure, and the customer count is re-read whenever ServerID is set.
''' </summary>
Public Class clstblHostServers_row
	''' <summary>
	''' The constructors and UpdateQueuedReboot reset this to Nothing before working, while
	''' GetNumberCustomers only sets it on failure, so a count error during a constructor remains
	''' visible here.
	''' </summary>
	Public Exception As Exception = Nothing
	Private proServerID As Integer = -1
	Private proServerName As String = String.Empty
	Private proServerIPAddress As String = String.Empty
	Private proServerInternalIPAddress As String = String.Empty
	Private proDomainName As String = String.Empty
	''' <summary>
	''' Stays -1 until a count is read; SuggestedNextServerAssignment skips servers still at -1.
	''' </summary>
	Private proNumberOfCustomersAssigned As Integer = -1
	Private proIsMultiInstance As Boolean = False

	Public Sub New()
	End Sub

	''' <summary>
	''' Only the first row returned by the procedure is used; when no row comes back, every field
	''' keeps its default value.
	''' </summary>
	Public Sub New(ByVal ServerID As Integer)
		Exception = Nothing
		Dim LocalConn As SqlConnection = Nothing
		Dim DR As SqlDataReader = Nothing
		Try

			LocalConn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
			If (LocalConn.State <> ConnectionState.Open) Then Throw New Exception("Can not connect to the database.")
			Dim cmd As SqlCommand = LocalConn.CreateCommand
			Dim p As SqlParameter
			p = New SqlParameter
			p.ParameterName = "ServerID"
			p.SqlDbType = SqlDbType.Int
			p.SqlValue = ServerID

			cmd.Parameters.Add(p)
			cmd.CommandText = "efs_GETtblHostServers_1"
			cmd.CommandType = CommandType.StoredProcedure
			DR = cmd.ExecuteReader

			If DR.HasRows = True Then
				DR.Read()

				' Assigning through the ServerID property rather than the field is what triggers
				' the customer-count query for this row.
				If DR.IsDBNull(DR.GetOrdinal("ServerID")) = False Then Me.ServerID = DR(DR.GetOrdinal("ServerID"))
				If DR.IsDBNull(DR.GetOrdinal("ServerName")) = False Then proServerName = DR(DR.GetOrdinal("ServerName"))
				If DR.IsDBNull(DR.GetOrdinal("ServerIPAddress")) = False Then proServerIPAddress = DR(DR.GetOrdinal("ServerIPAddress"))
				If DR.IsDBNull(DR.GetOrdinal("ServerInternalIPAddress")) = False Then proServerInternalIPAddress = DR(DR.GetOrdinal("ServerInternalIPAddress"))
				If DR.IsDBNull(DR.GetOrdinal("DomainName")) = False Then proDomainName = DR(DR.GetOrdinal("DomainName"))
				proIsMultiInstance = DR(DR.GetOrdinal("IsMultiInstance"))
			End If

		Catch ex As Exception
			Exception = ex
		Finally
			Try
				DR.Close()
			Catch ex As Exception
			End Try
			Try
				LocalConn.Close()
			Catch ex As Exception

			End Try
		End Try
	End Sub

	''' <summary>
	''' Follows the same loading steps as the ID constructor, with the name passed as an NVarChar
	''' parameter to a different procedure.
	''' </summary>
	Public Sub New(ByVal ServerName As String)
		Exception = Nothing
		Dim LocalConn As SqlConnection = Nothing
		Dim DR As SqlDataReader = Nothing
		Try

			LocalConn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
			If (LocalConn.State <> ConnectionState.Open) Then Throw New Exception("Can not connect to the database.")
			Dim cmd As SqlCommand = LocalConn.CreateCommand
			Dim p As SqlParameter
			p = New SqlParameter
			p.ParameterName = "ServerName"
			p.SqlDbType = SqlDbType.NVarChar
			p.SqlValue = ServerName

			cmd.Parameters.Add(p)
			cmd.CommandText = "efs_GETtblHostServers_2"
			cmd.CommandType = CommandType.StoredProcedure
			DR = cmd.ExecuteReader

			If DR.HasRows = True Then
				DR.Read()

				If DR.IsDBNull(DR.GetOrdinal("ServerID")) = False Then ServerID = DR(DR.GetOrdinal("ServerID"))
				If DR.IsDBNull(DR.GetOrdinal("ServerName")) = False Then proServerName = DR(DR.GetOrdinal("ServerName"))
				If DR.IsDBNull(DR.GetOrdinal("ServerIPAddress")) = False Then proServerIPAddress = DR(DR.GetOrdinal("ServerIPAddress"))
				If DR.IsDBNull(DR.GetOrdinal("ServerInternalIPAddress")) = False Then proServerInternalIPAddress = DR(DR.GetOrdinal("ServerInternalIPAddress"))
				If DR.IsDBNull(DR.GetOrdinal("DomainName")) = False Then proDomainName = DR(DR.GetOrdinal("DomainName"))
				proIsMultiInstance = DR(DR.GetOrdinal("IsMultiInstance"))
			End If

		Catch ex As Exception
			Exception = ex
		Finally
			Try
				DR.Close()
			Catch ex As Exception
			End Try
			Try
				LocalConn.Close()
			Catch ex As Exception

			End Try
		End Try
	End Sub

	Public Property IsMultiInstance() As Boolean
		Get
			Return proIsMultiInstance
		End Get
		Set(value As Boolean)
			proIsMultiInstance = value
		End Set
	End Property

	Public Property ServerID() As Integer
		Get
			Return proServerID
		End Get
		Set(value As Integer)
			proServerID = value
			' Every assignment, including -1 or 0, opens a new connection and runs the count
			' procedure, so set this only once the ID is final.
			GetNumberCustomers()
		End Set
	End Property

	Public Property ServerName() As String
		Get
			Return proServerName
		End Get
		Set(value As String)
			proServerName = value
		End Set
	End Property

	Public Property ServerIPAddress() As String
		Get
			Return proServerIPAddress
		End Get
		Set(value As String)
			proServerIPAddress = value
		End Set
	End Property

	Public Property ServerInternalIPAddress() As String
		Get
			Return proServerInternalIPAddress
		End Get
		Set(value As String)
			proServerInternalIPAddress = value
		End Set
	End Property

	Public Property DomainName() As String
		Get
			Return proDomainName
		End Get
		Set(value As String)
			proDomainName = value
		End Set
	End Property

	Public ReadOnly Property NumberOfCustomersAssigned() As Integer
		Get
			Return proNumberOfCustomersAssigned
		End Get

	End Property

	''' <summary>
	''' Uses proServerID as it stands when called. On an error the count keeps its previous value
	''' and the error goes to the row's Exception field.
	''' </summary>
	Private Sub GetNumberCustomers()
		Dim LocalConn As SqlConnection = Nothing
		Dim DR As SqlDataReader = Nothing
		Dim p As SqlParameter = Nothing
		Try

			LocalConn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
			If (LocalConn.State <> ConnectionState.Open) Then Throw New Exception("Can not connect to the database...")

			Dim cmd = LocalConn.CreateCommand
			p = New SqlParameter
			p.ParameterName = "ServerID"
			p.SqlDbType = SqlDbType.Int
			p.SqlValue = proServerID
			cmd.Parameters.Add(p)

			cmd.CommandTimeout = 120
			cmd.CommandText = "efs_GetAssignedCustomerCount"
			cmd.CommandType = CommandType.StoredProcedure

			DR = cmd.ExecuteReader
			' The procedure's first result set is skipped; the count is taken from the first
			' column of the first row of the second result set.
			DR.NextResult()

			If DR.HasRows = True Then
				DR.Read()
				If DR.IsDBNull(0) = False Then proNumberOfCustomersAssigned = DR(0)
			End If

		Catch ex As Exception
			Exception = ex
		Finally
			Try
				DR.Close()
			Catch ex As Exception
			End Try

			Try
				LocalConn.Close()
			Catch ex As Exception
			End Try
		End Try
	End Sub

	''' <summary>
	''' Sends proServerID, so a row that was never loaded sends -1; the Boolean is passed through a
	''' parameter typed as Int.
	''' </summary>
	Public Sub UpdateQueuedReboot(ByVal Reboot As Boolean)
		Dim localconn As SqlConnection = Nothing
		Dim p As SqlParameter = Nothing

		Exception = Nothing
		Try
			localconn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
			If (localconn.State <> ConnectionState.Open) Then Throw New Exception("Can not connect to the database...")
			Dim cmd = localconn.CreateCommand

			p = New SqlParameter
			p.ParameterName = "ServerID"
			p.SqlDbType = SqlDbType.Int
			p.SqlValue = proServerID
			cmd.Parameters.Add(p)

			p = New SqlParameter
			p.ParameterName = "Reboot"
			p.SqlDbType = SqlDbType.Int
			p.SqlValue = Reboot
			cmd.Parameters.Add(p)

			cmd.CommandTimeout = 120
			cmd.CommandText = "zalvilix_myefaact_clstblhostservers_QueueHostServerReboot"
			cmd.CommandType = CommandType.StoredProcedure
			' No result is read back; only an exception signals failure, and it is stored in
			' Exception.
			cmd.ExecuteNonQuery()
		Catch ex As Exception
			Exception = ex
		Finally
			Try
				localconn.Close()
			Catch ex As Exception
			End Try
		End Try
	End Sub

End Class

''' <summary>
''' Holds one SQL instance record. Unlike clstblHostServers_row, setting its ServerID runs no query.
''' </summary>
Public Class clstblHostSQLInstanceID
	Private proSQLInstanceID As String = String.Empty
	Private proCustomerID As Integer = -1
	Private proServerID As Integer = -1
	Private proUniqueID As Integer = -1
	Public Exception As Exception = Nothing

	Public Sub New()
	End Sub

	''' <summary>
	''' CustomerID is typed Object and passed through AddWithValue, so the SQL parameter type
	''' follows the runtime type of the argument. Only the first matching row is read.
	''' </summary>
	Public Sub New(ByVal CustomerID As Object)
		Exception = Nothing
		Dim LocalConn As SqlConnection = Nothing
		Dim DR As SqlDataReader = Nothing
		Try

			LocalConn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
			' The error is stored before it is thrown, and the Catch below stores the same object
			' again, so the result is the same either way.
			If (LocalConn.State <> ConnectionState.Open) Then
				Exception = New Exception("Can not connect to the database.")
				Throw Exception
			End If
			Dim cmd As SqlCommand = LocalConn.CreateCommand
			cmd.CommandTimeout = 120
			cmd.CommandText = "SELECT * FROM tblHostSQLInstanceID WHERE CustomerID = @CustomerID"
			cmd.Parameters.AddWithValue("@CustomerID", CustomerID)
			cmd.CommandType = CommandType.Text
			DR = cmd.ExecuteReader

			If DR.HasRows = True Then

				DR.Read()

				If DR.IsDBNull(DR.GetOrdinal("CustomerID")) = False Then proCustomerID = DR(DR.GetOrdinal("CustomerID"))
				If DR.IsDBNull(DR.GetOrdinal("SQLInstanceID")) = False Then proSQLInstanceID = DR(DR.GetOrdinal("SQLInstanceID"))
				If DR.IsDBNull(DR.GetOrdinal("ServerID")) = False Then proServerID = DR(DR.GetOrdinal("ServerID"))
				If DR.IsDBNull(DR.GetOrdinal("UniqueID")) = False Then proUniqueID = DR(DR.GetOrdinal("UniqueID"))

			End If

		Catch ex As Exception
			Exception = ex
		Finally
			Try
				DR.Close()
			Catch ex As Exception
			End Try
			Try
				LocalConn.Close()
			Catch ex As Exception

			End Try
		End Try
	End Sub

	''' <summary>
	''' Finds a record by instance name and server together; only the first matching row is read.
	''' </summary>
	Public Sub New(ByVal SQLInstanceID As String, ByVal ServerID As Integer)
		Exception = Nothing
		Dim LocalConn As SqlConnection = Nothing
		Dim DR As SqlDataReader = Nothing
		Try

			LocalConn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
			If (LocalConn.State <> ConnectionState.Open) Then
				Exception = New Exception("Can not connect to the database.")
				Throw Exception
			End If
			Dim cmd As SqlCommand = LocalConn.CreateCommand
			cmd.CommandTimeout = 120
			cmd.CommandText = "SELECT * FROM tblHostSQLInstanceID WHERE (SQLInstanceID = @SQLInstanceID AND ServerID = @ServerID)"
			' A Nothing instance name is sent as DBNull, and because an SQL equality test against
			' NULL is never true, no row matches and every field keeps its default value.
			cmd.Parameters.Add("@SQLInstanceID", SqlDbType.NVarChar).Value = If(SQLInstanceID, CObj(DBNull.Value))
			cmd.Parameters.Add("@ServerID", SqlDbType.Int).Value = ServerID
			cmd.CommandType = CommandType.Text
			DR = cmd.ExecuteReader
			cmd = Nothing

			If DR.HasRows = True Then

				DR.Read()

				If DR.IsDBNull(DR.GetOrdinal("CustomerID")) = False Then proCustomerID = DR(DR.GetOrdinal("CustomerID"))
				If DR.IsDBNull(DR.GetOrdinal("SQLInstanceID")) = False Then proSQLInstanceID = DR(DR.GetOrdinal("SQLInstanceID"))
				If DR.IsDBNull(DR.GetOrdinal("ServerID")) = False Then proServerID = DR(DR.GetOrdinal("ServerID"))
				If DR.IsDBNull(DR.GetOrdinal("UniqueID")) = False Then proUniqueID = DR(DR.GetOrdinal("UniqueID"))

			End If

		Catch ex As Exception
			Exception = ex
		Finally
			Try
				DR.Close()
			Catch ex As Exception
			End Try
			Try
				LocalConn.Close()
			Catch ex As Exception

			End Try
		End Try
	End Sub

	Public Property CustomerID() As Integer
		Get
			Return proCustomerID
		End Get
		Set(value As Integer)
			proCustomerID = value
		End Set
	End Property

	Public Property SQLInstanceID() As String
		Get
			Return proSQLInstanceID
		End Get
		Set(value As String)
			proSQLInstanceID = value
		End Set
	End Property

	Public Property ServerID() As Integer
		Get
			Return proServerID
		End Get
		Set(value As Integer)
			proServerID = value
		End Set
	End Property

	Public Property UniqueID() As Integer
		Get
			Return proUniqueID
		End Get
		Set(value As Integer)
			proUniqueID = value
		End Set
	End Property
End Class
