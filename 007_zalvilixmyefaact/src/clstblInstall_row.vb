' Holds one tblInstall record and writes its editable part back through efs_UPDtblInstall. The
' collection class fills the properties straight from its reader, and Update then sends
' Authorized, Reply, Complete and ContactID together with Id. Failures are recorded in the
' Exception field instead of being thrown.
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Public Class clstblInstall_row
	Public Exception As Exception = Nothing

	Public Sub New()

	End Sub

#Region "Properties"

	''' <summary>
	''' These defaults double as "not set" markers: -1 for ids and 1/1/1990 for dates. They stay in
	''' place when the matching column is NULL on load.
	''' </summary>
	Private proId As Integer = -1
	Private proComputerName As String = String.Empty
	Private proIP As String = String.Empty
	Private proSent As Date = #1/1/1990#
	Private proInstalls As String = String.Empty
	Private proNotified As Date = #1/1/1990#
	Private proAuthorized As Boolean = False
	Private proReply As String = String.Empty
	Private proComplete As Date = #1/1/1990#
	Private proContactID As Integer = -1

	Public Property ContactID As Integer
		Get
			Return proContactID
		End Get
		Set(ByVal Value As Integer)
			proContactID = Value
		End Set
	End Property


	Public Property Id() As Integer
		Get
			Return proId
		End Get
		Set(ByVal Value As Integer)
			proId = Value
		End Set
	End Property

	Public Property ComputerName() As String
		Get
			Return proComputerName
		End Get
		Set(ByVal Value As String)
			proComputerName = Value
		End Set
	End Property

	Public Property IP() As String
		Get
			Return proIP
		End Get
		Set(ByVal Value As String)
			proIP = Value
		End Set
	End Property

	Public Property Sent() As Date
		Get
			Return proSent
		End Get
		Set(ByVal Value As Date)
			proSent = Value
		End Set
	End Property

	Public Property Installs() As String
		Get
			Return proInstalls
		End Get
		Set(ByVal Value As String)
			proInstalls = Value
		End Set
	End Property

	Public Property Notified() As Date
		Get
			Return proNotified
		End Get
		Set(ByVal Value As Date)
			proNotified = Value
		End Set
	End Property

	Public Property Authorized() As Boolean
		Get
			Return proAuthorized
		End Get
		Set(ByVal Value As Boolean)
			proAuthorized = Value
		End Set
	End Property

	Public Property Reply() As String
		Get
			Return proReply
		End Get
		Set(ByVal Value As String)
			proReply = Value
		End Set
	End Property

	Public Property Complete() As Date
		Get
			Return proComplete
		End Get
		Set(ByVal Value As Date)
			proComplete = Value
		End Set
	End Property

#End Region

	Public Sub Update()
		Dim cn As SqlClient.SqlConnection = Nothing
		Dim p As SqlClient.SqlParameter = Nothing
		Try
			cn = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
			' A connection that is not Open is turned into an exception so that the Catch below
			' records it in Exception.
			If cn.State <> ConnectionState.Open Then Throw New Exception("Can not connect to the database...")
			Dim Cmd As SqlClient.SqlCommand = cn.CreateCommand()

			p = New System.Data.SqlClient.SqlParameter
			p.ParameterName = "Authorized"
			p.SqlDbType = SqlDbType.Bit
			p.SqlValue = proAuthorized
			Cmd.Parameters.Add(p)

			p = New System.Data.SqlClient.SqlParameter
			p.ParameterName = "Reply"
			p.SqlDbType = SqlDbType.NVarChar
			p.SqlValue = proReply
			Cmd.Parameters.Add(p)

			p = New System.Data.SqlClient.SqlParameter
			With p
				.ParameterName = "Complete"
				.SqlDbType = SqlDbType.DateTime
				' Only the date part is compared, so any time on the 1/1/1990 default day counts
				' as unset and is sent as NULL rather than as a real completion date.
				If proComplete.Date = (#1/1/1990#).Date Then
					.SqlValue = DBNull.Value
				Else
					.SqlValue = proComplete
				End If
			End With
			Cmd.Parameters.Add(p)

			p = New System.Data.SqlClient.SqlParameter
			p.ParameterName = "ContactID"
			p.SqlDbType = SqlDbType.Int
			p.SqlValue = proContactID
			Cmd.Parameters.Add(p)

			' Parameters of a stored-procedure command are matched by name, so the order in which
			' they are added here does not matter.
			p = New System.Data.SqlClient.SqlParameter
			p.ParameterName = "Id"
			p.SqlDbType = SqlDbType.Int
			p.SqlValue = proId
			Cmd.Parameters.Add(p)

			Cmd.CommandTimeout = 120
			Cmd.CommandText = "efs_UPDtblInstall"
			Cmd.CommandType = System.Data.CommandType.StoredProcedure
			Cmd.ExecuteNonQuery()
		Catch ex As Exception
			Exception = ex
		Finally
			' cn is Nothing if getting the connection threw, and the guarded Close keeps that
			' failure from escaping the Finally.
			Try
				cn.Close()
			Catch ex As Exception
			End Try
		End Try
	End Sub


End Class
