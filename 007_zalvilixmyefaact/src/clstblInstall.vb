' Loads every row that the efs_GettblInstall stored procedure returns into a dictionary of
' clstblInstall_row keyed by Id, and lets callers fetch an entry by its position. Errors are not
' thrown to the caller; they are stored in the Exception field, so check it after construction.
Option Explicit On
Option Strict On

Imports Microsoft.VisualBasic
Public Class clstblInstall
	Inherits System.Collections.Generic.Dictionary(Of Integer, clstblInstall_row)

	Public Exception As Exception = Nothing

	Public Sub New()
		Dim cn As SqlClient.SqlConnection = Nothing
		Dim dr As SqlClient.SqlDataReader = Nothing
		Try
			cn = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
			If cn.State <> ConnectionState.Open Then Throw New Exception("Can not connect to the database...")
			Dim Cmd As SqlClient.SqlCommand = cn.CreateCommand()
			Cmd.CommandTimeout = 120
			Cmd.CommandText = "efs_GettblInstall"
			Cmd.CommandType = System.Data.CommandType.StoredProcedure
			dr = Cmd.ExecuteReader()
			While dr.Read()
				Dim r As New clstblInstall_row
				With r
					.Id = CInt(dr.Item(dr.GetOrdinal("Id")))
					.ComputerName = CStr(dr.Item(dr.GetOrdinal("ComputerName")))
					.IP = CStr(dr.Item(dr.GetOrdinal("IP")))
					.Installs = CStr(dr.Item(dr.GetOrdinal("Installs")))
					.Sent = CDate(dr.Item(dr.GetOrdinal("Sent")))
					' These five columns may be NULL; a NULL leaves the row's field default in
					' place, such as the 1/1/1990 date or -1.
					If Not dr.IsDBNull(dr.GetOrdinal("Notified")) Then .Notified = CDate(dr.Item(dr.GetOrdinal("Notified")))
					If Not dr.IsDBNull(dr.GetOrdinal("Authorized")) Then .Authorized = CBool(dr.Item(dr.GetOrdinal("Authorized")))
					If Not dr.IsDBNull(dr.GetOrdinal("Reply")) Then .Reply = CStr(dr.Item(dr.GetOrdinal("Reply")))
					If Not dr.IsDBNull(dr.GetOrdinal("Complete")) Then .Complete = CDate(dr.Item(dr.GetOrdinal("Complete")))
					If Not dr.IsDBNull(dr.GetOrdinal("ContactID")) Then .ContactID = CInt(dr.Item(dr.GetOrdinal("ContactID")))
				End With
				' A duplicate Id makes Add throw; the Catch records it and loading stops, keeping
				' the rows already added.
				Me.Add(r.Id, r)
			End While
		Catch ex As Exception
			Exception = ex
		Finally
			' When connecting failed, dr is still Nothing and Close throws; the empty Catch
			' absorbs that so the connection is still closed.
			Try
				dr.Close()
			Catch ex As Exception

			End Try
			Try
				cn.Close()
			Catch ex As Exception

			End Try
		End Try
	End Sub
	''' <summary>
	''' Uses a 1-based position in the order Keys enumerates, so 3 gives the third key's row; 0,
	''' negatives or a number above Count return Nothing.
	''' </summary>
	Public Function GetRecordNumber(ByVal RecordNumber As Integer) As clstblInstall_row
		Dim RVal As clstblInstall_row = Nothing
		Dim Counter As Integer = 0
		For Each key As Integer In Me.Keys
			Counter += 1
			If Counter = RecordNumber Then
				RVal = Me.Item(key)
				Exit For
			End If
		Next
		Return RVal
	End Function
End Class
