' Keeps a list of customer login names and writes single customer and login pairs through stored
' procedures on the eFAACTSupport connection. Each routine opens its own connection, runs one
' command and closes it in Finally, so the calls need no set order and share only the two public
' fields. Errors are not thrown to the caller: each routine resets Exception to Nothing on entry
' and stores any caught exception there, so the caller must check Exception after every call. The
' loading routines clear LoginNames first, so the list holds only the result of the latest load.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections.Specialized

Public Class clstblCustomerADDSLogin

	Public Exception As System.Exception = Nothing
	''' <summary>
	''' Only the CustomerID constructor and GetAllLoginNames fill this list; Insert, Update and
	''' Delete change the table but leave the list as it is, so reload it to see their effect.
	''' </summary>
	Public LoginNames As New StringCollection

	Public Sub New()
	End Sub

	''' <summary>
	''' Loads one customer's login names in the order the stored procedure returns them, keeping
	''' their case; if the connection is not open, the thrown exception is stored and the list stays
	''' empty.
	''' </summary>
	Public Sub New(ByVal CustomerID As Integer)
		Exception = Nothing
		Dim myConnection As SqlConnection = Nothing
		Dim myDataReader As SqlDataReader = Nothing
		Dim myParameter As SqlParameter
		LoginNames.Clear()
		Try
			' If the helper returns Nothing, reading State raises a NullReferenceException, which
			' the Catch stores like any other failure.
			myConnection = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
			If myConnection.State <> ConnectionState.Open Then
				Throw New Exception("Can not connect to the database.")
			End If
			Dim myCommand As SqlCommand = myConnection.CreateCommand
			myParameter = New SqlClient.SqlParameter
			myParameter.ParameterName = "CustomerId"
			myParameter.SqlDbType = SqlDbType.Int
			myParameter.SqlValue = CustomerID
			myCommand.Parameters.Add(myParameter)
			myCommand.CommandTimeout = 120
			myCommand.CommandText = "efs_GETtblCustomerADDSLogin"
			myCommand.CommandType = CommandType.StoredProcedure
			myDataReader = myCommand.ExecuteReader
			If myDataReader.HasRows Then
				While myDataReader.Read
					' A NULL LoginName makes CStr throw InvalidCastException, which ends the loop
					' and keeps the names already read.
					LoginNames.Add(CStr(myDataReader(myDataReader.GetOrdinal("LoginName"))))
				End While
			End If
		Catch ex As Exception
			Exception = ex
		Finally
			' Each Close has its own empty Try because the reader or connection is still Nothing
			' when an earlier step failed.
			Try : myDataReader.Close() : Catch : End Try
			Try : myConnection.Close() : Catch : End Try
		End Try
	End Sub

	''' <summary>
	''' Loads every customer's login names sorted by customer and then by name, lowered so they
	''' compare without case; rows (5,"Bob") and (3,"amy") give amy, bob.
	''' </summary>
	Public Sub GetAllLoginNames()
		Exception = Nothing
		Dim myConnection As SqlConnection = Nothing
		Dim myDataReader As SqlDataReader = Nothing
		LoginNames.Clear()
		Try
			myConnection = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
			If myConnection.State <> ConnectionState.Open Then
				Throw New Exception("Can not connect to the database.")
			End If
			Dim myCommand As SqlCommand = myConnection.CreateCommand
			myCommand.CommandTimeout = 120
			myCommand.CommandText = "SELECT * FROM tblCustomerADDSLogin ORDER BY CustomerId, LoginName"
			myCommand.CommandType = CommandType.Text
			myDataReader = myCommand.ExecuteReader
			If myDataReader.HasRows Then
				While myDataReader.Read
					LoginNames.Add(CStr(myDataReader(myDataReader.GetOrdinal("LoginName"))).ToLower)
				End While
			End If
		Catch ex As Exception
			Exception = ex
		Finally
			Try : myDataReader.Close() : Catch : End Try
			Try : myConnection.Close() : Catch : End Try
		End Try
	End Sub

	Public Sub Insert(ByVal CustomerId As Integer, ByVal LoginName As String)
		Exception = Nothing
		Dim myConnection As SqlConnection = Nothing
		Dim myParameter As SqlParameter
		Try
			myConnection = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
			If myConnection.State <> ConnectionState.Open Then
				Throw New Exception("Can not connect to the database.")
			End If
			Dim myCommand As SqlCommand = myConnection.CreateCommand
			myParameter = New SqlClient.SqlParameter
			myParameter.ParameterName = "CustomerId"
			myParameter.SqlDbType = SqlDbType.Int
			myParameter.SqlValue = CustomerId
			myCommand.Parameters.Add(myParameter)
			myParameter = New SqlClient.SqlParameter
			myParameter.ParameterName = "LoginName"
			myParameter.SqlDbType = SqlDbType.NVarChar
			myParameter.SqlValue = LoginName
			myCommand.Parameters.Add(myParameter)
			myCommand.CommandTimeout = 120
			myCommand.CommandText = "efs_INStblCustomerADDSLogin"
			myCommand.CommandType = CommandType.StoredProcedure
			myCommand.ExecuteNonQuery()
		Catch ex As Exception
			Exception = ex
		Finally
			Try : myConnection.Close() : Catch : End Try
		End Try
	End Sub

	Public Sub Update(ByVal CustomerId As Integer, ByVal LoginName As String)
		Exception = Nothing
		Dim myConnection As SqlConnection = Nothing
		Dim myParameter As SqlParameter
		Try
			myConnection = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
			If myConnection.State <> ConnectionState.Open Then
				Throw New Exception("Can not connect to the database.")
			End If
			Dim myCommand As SqlCommand = myConnection.CreateCommand
			myParameter = New SqlClient.SqlParameter
			myParameter.ParameterName = "CustomerId"
			myParameter.SqlDbType = SqlDbType.Int
			myParameter.SqlValue = CustomerId
			myCommand.Parameters.Add(myParameter)
			myParameter = New SqlClient.SqlParameter
			myParameter.ParameterName = "LoginName"
			myParameter.SqlDbType = SqlDbType.NVarChar
			myParameter.SqlValue = LoginName
			myCommand.Parameters.Add(myParameter)
			' No CommandTimeout is set here, so the SqlCommand default of 30 seconds applies
			' instead of 120.
			myCommand.CommandText = "efs_UPDtblCustomerADDSLogin"
			myCommand.CommandType = CommandType.StoredProcedure
			myCommand.ExecuteNonQuery()
		Catch ex As Exception
			Exception = ex
		Finally
			Try : myConnection.Close() : Catch : End Try
		End Try
	End Sub

	Public Sub Delete(ByVal CustomerId As Integer, ByVal LoginName As String)
		Exception = Nothing
		Dim myConnection As SqlConnection = Nothing
		Dim myParameter As SqlParameter
		Try
			myConnection = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
			If myConnection.State <> ConnectionState.Open Then
				Throw New Exception("Can not connect to the database.")
			End If
			Dim myCommand As SqlCommand = myConnection.CreateCommand
			myParameter = New SqlClient.SqlParameter
			myParameter.ParameterName = "CustomerId"
			myParameter.SqlDbType = SqlDbType.Int
			myParameter.SqlValue = CustomerId
			myCommand.Parameters.Add(myParameter)
			myParameter = New SqlClient.SqlParameter
			myParameter.ParameterName = "LoginName"
			myParameter.SqlDbType = SqlDbType.NVarChar
			myParameter.SqlValue = LoginName
			myCommand.Parameters.Add(myParameter)
			myCommand.CommandText = "efs_DELtblCustomerADDSLogin"
			myCommand.CommandType = CommandType.StoredProcedure
			myCommand.ExecuteNonQuery()
		Catch ex As Exception
			Exception = ex
		Finally
			Try : myConnection.Close() : Catch : End Try
		End Try
	End Sub

End Class
