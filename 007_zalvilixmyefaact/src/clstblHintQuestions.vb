' Loads every hint question from the support database into a dictionary keyed by HintID, all
' within the constructor. Any failure, including a failed connection, is stored in the public
' Exception field instead of being thrown, so callers must check it after construction; rows added
' before the failure stay in the collection.
Imports System.Data.SqlClient

Public Class clstblHintQuestions
	Inherits System.Collections.Generic.Dictionary(Of Integer, clstblHintQuestions_row)

	Public Exception As Exception = Nothing

	Public Sub New()
		Dim LocalConn As SqlConnection = Nothing
		Dim DR As SqlDataReader = Nothing
		Dim Row As clstblHintQuestions_row

		Try

			LocalConn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
			If (LocalConn.State <> ConnectionState.Open) Then Throw New Exception("Can not connect to the database...")
			Dim cmd = LocalConn.CreateCommand
			cmd.CommandTimeout = 120
			cmd.CommandText = "SELECT * FROM tblHintQuestions ORDER BY HintQuestion"
			cmd.CommandType = CommandType.Text

			DR = cmd.ExecuteReader

			Do While DR.Read()
				Row = New clstblHintQuestions_row
				Row.HintID = DR(DR.GetOrdinal("HintID"))
				Row.HintQuestion = DR(DR.GetOrdinal("HintQuestion"))
				' A repeated HintID makes Add throw, which ends the loop and is stored in
				' Exception.
				Me.Add(Row.HintID, Row)
			Loop

		Catch ex As Exception
			Exception = ex
		Finally
			' Each close sits in its own Try so that a reader or connection that was never
			' assigned cannot stop the other from closing.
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
End Class

Public Class clstblHintQuestions_row
	Private proHintID As Integer = -1
	Private proHintQuestion As String = String.Empty

	Public Property HintID() As Integer
		Get
			Return proHintID
		End Get
		Set(value As Integer)
			proHintID = value
		End Set
	End Property

	Public Property HintQuestion() As String
		Get
			Return proHintQuestion
		End Get
		Set(value As String)
			proHintQuestion = value
		End Set
	End Property
End Class
