Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient

''' <summary>
''' One saved sign-in record. A CustomerID of -1 means no database row was loaded into this
''' object.
''' </summary>
Public Class clstblCustomerCookie_row
	''' <summary>
	''' Public field that receives the failure from any constructor or data method, because each of
	''' them catches every exception instead of letting it out. It is also passed to the connection
	''' helper as its second argument. Callers must read it after each call.
	''' </summary>
	Public Exception As System.Exception = Nothing
	''' <summary>
	''' -1 marks an object with no loaded row. Insert and Update send this field as it stands, so an
	''' object that was never loaded or set sends -1 to the procedures.
	''' </summary>
	Private proCustomerID As Integer = -1
	''' <summary>
	''' Each string field starts empty, so the properties return empty strings until a load or a
	''' setter changes them.
	''' </summary>
	Private proEmployeeListID As String = String.Empty
	Private proUsername As String = String.Empty
	Private proPassword As String = String.Empty
	Private proEmail As String = String.Empty

       ''' <summary>
       ''' Builds an unloaded object with CustomerID -1, for a caller to fill through the properties
       ''' before calling Insert.
       ''' </summary>
       Public Sub New()
       End Sub

	''' <summary>
	''' Loads the row whose EmployeeListID matches. When nothing matches, CustomerID stays -1
	''' and Exception stays Nothing.
	''' </summary>
	Public Sub New(EmployeeListID As String)
		' Reset before the connection helper, which also receives this field, so afterwards it
		' reflects only this load.
		Exception = Nothing
		' Both start as Nothing so the Finally block can try to close them even when the failure
		' comes before they are assigned. Each close has its own empty Try, so one failed close
		' does not skip the other.
		Dim myConnection As SqlConnection = Nothing
		Dim myDataReader As SqlDataReader = Nothing
		Dim myParameter As SqlParameter
		Try
			proEmployeeListID = EmployeeListID
			myConnection = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
			' Any state other than Open is turned into an exception, so the Catch records it and
			' no query runs.
			If myConnection.State <> ConnectionState.Open Then
				Throw New Exception("Can not connect to the database...")
			End If
			Dim myCommand As SqlCommand = myConnection.CreateCommand
			myParameter = New SqlClient.SqlParameter
			myParameter.ParameterName = "EmployeeListID"
			myParameter.SqlDbType = SqlDbType.NVarChar
			' A Nothing key is sent as an empty string, so the parameter always carries a
			' value.
			myParameter.SqlValue = If(proEmployeeListID, String.Empty)
			myCommand.Parameters.Add(myParameter)
			myCommand.CommandTimeout = 120
			' The key is bound through the named parameter rather than joined into the SQL text.
			myCommand.CommandText = "SELECT * FROM tblCustomerCookie WHERE EmployeeListID = @EmployeeListID"
               myCommand.CommandType = CommandType.Text
               myDataReader = myCommand.ExecuteReader
			If myDataReader.HasRows Then
				' Only the first matching row is read, and any further rows with the same
				' EmployeeListID are ignored.
				myDataReader.Read()
				' These CType casts throw if CustomerID, Username or Password is NULL. Fields read
				' before the throw keep their values. For example, if CustomerID reads as 42 and
				' Username is NULL, the object holds CustomerID 42 while Exception is set.
				proCustomerID = CType(myDataReader(myDataReader.GetOrdinal("CustomerID")), Integer)
				proUsername = CType(myDataReader(myDataReader.GetOrdinal("Username")), String)
				proPassword = CType(myDataReader(myDataReader.GetOrdinal("Password")), String)
				' A NULL Email leaves the default empty string, never Nothing.
				If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("Email")) Then
					proEmail = CType(myDataReader(myDataReader.GetOrdinal("Email")), String)
				End If
			End If

		Catch ex As Exception
			' Nothing is rethrown, so construction always completes. A caller tells failure from
			' not found by checking Exception first and then whether CustomerID is still -1.
			Exception = ex
		Finally
			' Runs on success and on failure, so the reader and the connection are released on
			' every path.
			Try : myDataReader.Close() : Catch : End Try
			Try : myConnection.Close() : Catch : End Try
		End Try
	End Sub

       ''' <summary>
       ''' Loads through a stored procedure filtered by both IDs. CustomerID is stored only when a
       ''' row comes back, so -1 still means not found.
       ''' </summary>
       Public Sub New(CustomerID As Integer, EmployeeListID As String)
           ' Same reset as in the single-key constructor, before the helper call that also
           ' receives this field.
           Exception = Nothing
           Dim myConnection As SqlConnection = Nothing
           Dim myDataReader As SqlDataReader = Nothing
           Dim myParameter As SqlParameter
           Try
               ' The key is kept even when no row is found, so a later Insert can create the row
               ' under this EmployeeListID.
               proEmployeeListID = EmployeeListID
               myConnection = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
               If myConnection.State <> ConnectionState.Open Then
                   Throw New Exception("Can not connect to the database...")
               End If
               Dim myCommand As SqlCommand = myConnection.CreateCommand
               myParameter = New SqlClient.SqlParameter
               myParameter.ParameterName = "CustomerID"
               myParameter.SqlDbType = SqlDbType.Int
               myParameter.SqlValue = CustomerID
               myCommand.Parameters.Add(myParameter)
               myParameter = New SqlClient.SqlParameter
               myParameter.ParameterName = "EmployeeListID"
               myParameter.SqlDbType = SqlDbType.NVarChar
               ' Unlike the single-key constructor, the key is passed exactly as given, with no
               ' empty-string substitution for Nothing.
               myParameter.SqlValue = EmployeeListID
               myCommand.Parameters.Add(myParameter)
               myCommand.CommandTimeout = 120
               ' Which rows match the two IDs is decided inside the procedure. Only the first
               ' returned row is read below.
               myCommand.CommandText = "zalvilix_myefaact_tblcustomercookie_GETtblCustomerCookie"
               myCommand.CommandType = CommandType.StoredProcedure
               myDataReader = myCommand.ExecuteReader
               If myDataReader.HasRows Then
                   myDataReader.Read()
                   ' Same column reads and the same NULL rules as the single-key constructor: NULL
                   ' CustomerID, Username or Password throws, and a NULL Email keeps the empty
                   ' default.
                   proCustomerID = CType(myDataReader(myDataReader.GetOrdinal("CustomerID")), Integer)
                   proUsername = CType(myDataReader(myDataReader.GetOrdinal("Username")), String)
                   proPassword = CType(myDataReader(myDataReader.GetOrdinal("Password")), String)
                   If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("Email")) Then
                       proEmail = CType(myDataReader(myDataReader.GetOrdinal("Email")), String)
                   End If
               End If

           Catch ex As Exception
               ' Recorded the same way as in the other constructor, so CustomerID stays -1 unless
               ' the read above got that far.
               Exception = ex
           Finally
               Try : myDataReader.Close() : Catch : End Try
               Try : myConnection.Close() : Catch : End Try
           End Try
       End Sub

       ''' <summary>
       ''' Email is held only in memory. Neither Insert nor Update sends it, so setting it never
       ''' reaches the database.
       ''' </summary>
       Public Property Email As String
           Get
               Return proEmail
           End Get
           Set(Value As String)
               proEmail = Value
           End Set
       End Property

       ''' <summary>
       ''' Setting this directly changes which CustomerID Insert and Update send. It also removes
       ''' the -1 not-loaded marker.
       ''' </summary>
       Public Property CustomerID As Integer
           Get
               Return proCustomerID
           End Get
           Set(Value As Integer)
               proCustomerID = Value
           End Set
       End Property

       ''' <summary>
       ''' Delete uses only this value to pick rows, and Insert and Update send it too, so changing
       ''' it retargets all three calls.
       ''' </summary>
       Public Property EmployeeListID As String
           Get
               Return proEmployeeListID
           End Get
           Set(Value As String)
               proEmployeeListID = Value
           End Set
       End Property

       Public Property Username As String
           Get
               Return proUsername
           End Get
           Set(Value As String)
               proUsername = Value
           End Set
       End Property

       Public Property Password As String
           Get
               Return proPassword
           End Get
           Set(Value As String)
               proPassword = Value
           End Set
       End Property


       ''' <summary>
       ''' Writes CustomerID, EmployeeListID, Username and Password from the current field values,
       ''' so set them before calling. Exception is not cleared here, so a value from an earlier
       ''' call can remain.
       ''' </summary>
       Public Sub Insert()
           ' No reader is opened here, so only the connection needs closing in Finally.
           Dim myConnection As SqlConnection = Nothing
           Dim myParameter As SqlParameter
           Try
               ' The same Exception field is handed to the helper, so a value left by the helper
               ' can remain even when the insert then succeeds.
               myConnection = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
               If myConnection.State <> ConnectionState.Open Then
                   Throw New Exception("Can not connect to the database...")
               End If
               Dim myCommand As SqlCommand = myConnection.CreateCommand
               myParameter = New SqlClient.SqlParameter
               myParameter.ParameterName = "CustomerID"
               myParameter.SqlDbType = SqlDbType.Int
               myParameter.SqlValue = proCustomerID
               myCommand.Parameters.Add(myParameter)
               myParameter = New SqlClient.SqlParameter
               myParameter.ParameterName = "EmployeeListID"
               myParameter.SqlDbType = SqlDbType.NVarChar
               myParameter.SqlValue = proEmployeeListID
               myCommand.Parameters.Add(myParameter)
               myParameter = New SqlClient.SqlParameter
               myParameter.ParameterName = "Username"
               myParameter.SqlDbType = SqlDbType.NVarChar
               myParameter.SqlValue = proUsername
               myCommand.Parameters.Add(myParameter)
               myParameter = New SqlClient.SqlParameter
               myParameter.ParameterName = "Password"
               myParameter.SqlDbType = SqlDbType.NVarChar
               myParameter.SqlValue = proPassword
               myCommand.Parameters.Add(myParameter)
               myCommand.CommandTimeout = 120
               ' The procedure binds these four parameters by name, so the order they were added
               ' in does not matter. Email is not among them.
               myCommand.CommandText = "efs_INStblCustomerCookie"
               myCommand.CommandType = CommandType.StoredProcedure
               ' The affected-row count is discarded, so an insert that changes no rows is not
               ' reported.
               myCommand.ExecuteNonQuery()

           Catch ex As Exception
               ' Recorded and not rethrown, so callers must inspect Exception after Insert
               ' returns.
               Exception = ex
           Finally
               Try : myConnection.Close() : Catch : End Try
           End Try
       End Sub

       ''' <summary>
       ''' Deletes by EmployeeListID alone, so every row with that key goes, whatever the
       ''' CustomerID.
       ''' </summary>
       Public Sub Delete()
           ' Delete opens no reader and closes only the connection. It reads nothing back, so the
           ' object's fields keep their values after the row is gone.
           Dim myConnection As SqlConnection = Nothing
           Dim myParameter As SqlParameter
           Try
               myConnection = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
               If myConnection.State <> ConnectionState.Open Then
                   Throw New Exception("Can not connect to the database...")
               End If
               Dim myCommand As SqlCommand = myConnection.CreateCommand
               myParameter = New SqlClient.SqlParameter
               myParameter.ParameterName = "EmployeeListID"
               myParameter.SqlDbType = SqlDbType.NVarChar
               myParameter.SqlValue = proEmployeeListID
               myCommand.CommandTimeout = 120
               myCommand.CommandText = "efs_DELtblCustomerCookie"
               myCommand.CommandType = CommandType.StoredProcedure
               ' The parameter is added after CommandText and CommandType are set.
               ' Stored-procedure parameters bind by name, so this order makes no difference.
               myCommand.Parameters.Add(myParameter)
               ' The row count is discarded, so deleting a key with no rows ends quietly with no
               ' Exception.
               myCommand.ExecuteNonQuery()

           Catch ex As Exception
               Exception = ex
           Finally
               Try : myConnection.Close() : Catch : End Try
           End Try
       End Sub

       ''' <summary>
       ''' EmployeeListID and CustomerID are sent along with the new values. The password goes to
       ''' the procedure as ePassword, while Insert names it Password, so these names must match
       ''' each procedure's own parameters.
       ''' </summary>
       Public Sub Update()
           ' Sends the current field values, so load or set them first. Email is not sent.
           Dim myConnection As SqlConnection = Nothing
           Dim myParameter As SqlParameter
           Try
               myConnection = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
               If myConnection.State <> ConnectionState.Open Then
                   Throw New Exception("Can not connect to the database...")
               End If
               Dim myCommand As SqlCommand = myConnection.CreateCommand
               myParameter = New SqlClient.SqlParameter
               myParameter.ParameterName = "EmployeeListID"
               myParameter.SqlDbType = SqlDbType.NVarChar
               ' The rows that change are chosen inside the procedure from the values passed here,
               ' including EmployeeListID and CustomerID.
               myParameter.SqlValue = proEmployeeListID
               myCommand.Parameters.Add(myParameter)
               myParameter = New SqlClient.SqlParameter
               myParameter.ParameterName = "Username"
               myParameter.SqlDbType = SqlDbType.NVarChar
               myParameter.SqlValue = proUsername
               myCommand.Parameters.Add(myParameter)
               myParameter = New SqlClient.SqlParameter
               myParameter.ParameterName = "ePassword"
               myParameter.SqlDbType = SqlDbType.NVarChar
               myParameter.SqlValue = proPassword
               myCommand.Parameters.Add(myParameter)
               myParameter = New SqlClient.SqlParameter
               myParameter.ParameterName = "CustomerID"
               myParameter.SqlDbType = SqlDbType.Int
               ' If this object was never loaded or set, CustomerID is still -1 and that value is
               ' what the procedure receives.
               myParameter.SqlValue = proCustomerID
               myCommand.Parameters.Add(myParameter)
               myCommand.CommandTimeout = 120
               myCommand.CommandText = "efs_UPDtblCustomerCookie"
               myCommand.CommandType = CommandType.StoredProcedure
               ' As with Insert and Delete, the affected-row count is not checked, so an update
               ' that matches no row is silent.
               myCommand.ExecuteNonQuery()

           Catch ex As Exception
               ' Exception is not cleared at the start of Update, so a caller cannot tell this
               ' failure from one left by an earlier call unless it resets the field first.
               Exception = ex
           Finally
               Try : myConnection.Close() : Catch : End Try
           End Try
       End Sub

   End Class
