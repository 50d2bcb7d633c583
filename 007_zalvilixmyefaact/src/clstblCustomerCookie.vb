' Holds one customer's cookie rows in memory, keyed by EmployeeListID, and loads them through a
' stored procedure when it is built with a customer ID. Removing an entry also calls that row's
' own Delete before it drops the entry from the dictionary. Delete(CustomerID) removes the
' customer's table rows by direct SQL and does not touch the dictionary. Failures are stored in
' Exception instead of being thrown.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient

Public Class clstblCustomerCookie
    Inherits Dictionary(Of String, clstblCustomerCookie_row)


    Public Exception As Exception = Nothing
    ''' <summary>
    ''' The loading constructor and Delete set this value; nothing shown here reads it.
    ''' </summary>
    Private proCustomerID As Integer

    Public Sub New()
    End Sub

    Public Sub New(CustomerID As Integer)
        Exception = Nothing
        Dim myConnection As SqlConnection = Nothing
        Dim myParameter As SqlParameter
        Dim myDataReader As SqlDataReader = Nothing
        Dim myTblCustomerCookieRow As clstblCustomerCookie_row
        Try
            proCustomerID = CustomerID
            myConnection = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If myConnection.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database...")
            End If
            Dim myCommand As SqlCommand = myConnection.CreateCommand
            myParameter = New SqlClient.SqlParameter
            myParameter.ParameterName = "CustomerID"
            myParameter.SqlDbType = SqlDbType.Int
            myParameter.SqlValue = proCustomerID
            myCommand.CommandTimeout = 120
            myCommand.CommandText = "efs_GettblCustomerCookie"
            myCommand.CommandType = CommandType.StoredProcedure
            myCommand.Parameters.Add(myParameter)
            myDataReader = myCommand.ExecuteReader
            ' A duplicate EmployeeListID makes Add throw ArgumentException, which stops the load
            ' and keeps the rows added before it.
            While myDataReader.Read
                myTblCustomerCookieRow = New clstblCustomerCookie_row
                With myTblCustomerCookieRow
                    .CustomerID = CType(myDataReader(myDataReader.GetOrdinal("CustomerID")), Integer)
                    .EmployeeListID = CType(myDataReader(myDataReader.GetOrdinal("EmployeeListID")), String)
                    .Username = CType(myDataReader(myDataReader.GetOrdinal("Username")), String)
                    .Password = CType(myDataReader(myDataReader.GetOrdinal("Password")), String)
                    ' Email is the only column checked for NULL, and a NULL leaves the row's
                    ' default Email. A NULL in any other column fails its cast and ends the load.
                    If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("Email")) Then
                        .Email = CType(myDataReader(myDataReader.GetOrdinal("Email")), String)
                    End If
                End With
                Me.Add(myTblCustomerCookieRow.EmployeeListID, myTblCustomerCookieRow)
            End While
        Catch ex As Exception
            Exception = ex
        Finally
            Try : myDataReader.Close() : Catch : End Try
            Try : myConnection.Close() : Catch : End Try
        End Try
    End Sub

    Public Overloads Sub Remove(EmployeeListID As String)
        ' Item throws KeyNotFoundException for an unknown key before anything is deleted, and an
        ' exception from the row's Delete leaves the entry in the dictionary.
        Me.Item(EmployeeListID).Delete()
        MyBase.Remove(EmployeeListID)
    End Sub

    Public Overloads Sub RemoveAll()
        For Each eKey As String In Me.Keys
            Me.Item(eKey).Delete()
        Next
        ' The loop clears the dictionary afterwards instead of removing entries inside it, because
        ' changing the dictionary while its keys are enumerated would throw.
        Me.Clear()
    End Sub

    ''' <summary>
    ''' Exception is not reset on entry, so a value from an earlier call remains unless this call
    ''' fails.
    ''' </summary>
    Public Sub Delete(CustomerID As Integer)
        Dim myConnection As SqlConnection = Nothing
        Try
            proCustomerID = CustomerID
            myConnection = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If myConnection.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database...")
            End If
            Dim myCommand As SqlCommand = myConnection.CreateCommand
            myCommand.CommandTimeout = 120
            myCommand.CommandText = "DELETE FROM tblCustomerCookie WHERE CustomerID = " & CustomerID.ToString()
            myCommand.CommandType = CommandType.Text
            myCommand.ExecuteNonQuery
        Catch ex As Exception
            Exception = ex
        Finally
            Try : myConnection.Close() : Catch : End Try
        End Try
    End Sub

End Class
