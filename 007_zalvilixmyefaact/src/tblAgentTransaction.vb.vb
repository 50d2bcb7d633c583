' Maps one row of the agent transaction table onto a class. The TransId constructor loads the row
' through a stored procedure, Insert adds a new row, and StartJob and EndJob record the start
' time, then the end time and outcome, for an existing TransId. No method throws: each one clears
' the public Exception field first and stores any error there, so a caller has to test Exception
' after every call. Each database call opens its own connection and closes it in Finally. Compress
' and Decompress turn the fields into a delimited string and back, so the row can travel as text.
Imports System.Data.SqlClient
Imports System.IO.Compression
Imports System.Net.Mail

Public Class clstblAgentTransaction_row
    ''' <summary>
    ''' Holds the last error from a load, insert, update or Decompress; Nothing means the last
    ''' database call finished without error.
    ''' </summary>
    Public Exception As Exception = Nothing
    ''' <summary>
    ''' Every field starts at a sentinel (-1, empty string or 1/1/1990); a load that finds no row
    ''' leaves them there, so TransId = -1 after the constructor shows that nothing was found.
    ''' </summary>
    Private proTransId As Integer = -1
    Private proServerID As Integer = -1
    Private proSQLInstanceID As String = String.Empty
    Private proJobID As Integer = -1
    Private proJobStart As Date = #1/1/1990#
    Private proJobEnd As Date = #1/1/1990#
    Private proJobOutcome As String = String.Empty
    Private proCreateDate As Date = #1/1/1990#
    Private proCreateBy As Integer = -1

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Loads the row for TransId; if the procedure returns no row, Exception stays Nothing and the
    ''' fields keep their sentinels, and a failure is stored in Exception rather than passed to the
    ''' caller.
    ''' </summary>
    Public Sub New(ByVal TransId As Integer)
        Exception = Nothing


        Dim cn As SqlConnection = Nothing
        Dim cm As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        Dim pm As SqlParameter = Nothing


        Try


            cn = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            ' A connection that isn't open becomes an exception here, so the Catch below records
            ' it like any other failure.
            If cn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            cm = cn.CreateCommand
            pm = New SqlParameter
            pm.ParameterName = "TransId"
            pm.SqlDbType = SqlDbType.Int
            pm.SqlValue = TransId
            cm.Parameters.Add(pm)
            cm.CommandTimeout = 120 'seconds
            cm.CommandText = "tblAgentTransaction_GET"
            cm.CommandType = CommandType.StoredProcedure

            dr = cm.ExecuteReader

            ' Only the first row is read; any further rows from the procedure are ignored.
            If dr.HasRows Then

                dr.Read()

                ' Each column is tested for DBNull before it is assigned, so a NULL column keeps
                ' the field's sentinel instead of raising a conversion error.
                If Not dr.IsDBNull(dr.GetOrdinal("TransId")) Then proTransId = dr.Item(dr.GetOrdinal("TransId"))
                If Not dr.IsDBNull(dr.GetOrdinal("ServerID")) Then proServerID = dr.Item(dr.GetOrdinal("ServerID"))
                If Not dr.IsDBNull(dr.GetOrdinal("SQLInstanceID")) Then proSQLInstanceID = dr.Item(dr.GetOrdinal("SQLInstanceID"))
                If Not dr.IsDBNull(dr.GetOrdinal("JobID")) Then proJobID = dr.Item(dr.GetOrdinal("JobID"))
                If Not dr.IsDBNull(dr.GetOrdinal("JobStart")) Then proJobStart = dr.Item(dr.GetOrdinal("JobStart"))
                If Not dr.IsDBNull(dr.GetOrdinal("JobEnd")) Then proJobEnd = dr.Item(dr.GetOrdinal("JobEnd"))
                If Not dr.IsDBNull(dr.GetOrdinal("JobOutcome")) Then proJobOutcome = dr.Item(dr.GetOrdinal("JobOutcome"))
                If Not dr.IsDBNull(dr.GetOrdinal("CreateDate")) Then proCreateDate = dr.Item(dr.GetOrdinal("CreateDate"))
                If Not dr.IsDBNull(dr.GetOrdinal("CreateBy")) Then proCreateBy = dr.Item(dr.GetOrdinal("CreateBy"))

            End If

            ' Exit Sub still runs the Finally block, so the reader and the connection are closed
            ' on success as well.
            Exit Sub
        Catch ex As Exception
            Me.Exception = ex
        Finally

            ' dr is still Nothing when the failure came before ExecuteReader; the empty Catch
            ' absorbs that error so the connection close below still runs.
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

    Public Property TransId() As Integer
        Get
            Return proTransId
        End Get
        Set(ByVal value As Integer)
            proTransId = value
        End Set
    End Property

    Public Property ServerID() As Integer
        Get
            Return proServerID
        End Get
        Set(ByVal value As Integer)
            proServerID = value
        End Set
    End Property

    Public Property SQLInstanceID() As String
        Get
            Return proSQLInstanceID
        End Get
        Set(ByVal value As String)
            proSQLInstanceID = value
        End Set
    End Property


    Public Property JobID() As Integer
        Get
            Return proJobID
        End Get
        Set(ByVal value As Integer)
            proJobID = value
        End Set
    End Property


    Public Property JobStart() As Date
        Get
            Return proJobStart
        End Get
        Set(ByVal value As Date)
            proJobStart = value
        End Set
    End Property


    Public Property JobEnd() As Date
        Get
            Return proJobEnd
        End Get
        Set(ByVal value As Date)
            proJobEnd = value
        End Set
    End Property


    Public Property JobOutcome() As String
        Get
            Return proJobOutcome
        End Get
        Set(ByVal value As String)
            proJobOutcome = value
        End Set
    End Property


    Public Property CreateDate() As Date
        Get
            Return proCreateDate
        End Get
        Set(ByVal value As Date)
            proCreateDate = value
        End Set
    End Property


    Public Property CreateBy() As Integer
        Get
            Return proCreateBy
        End Get
        Set(ByVal value As Integer)
            proCreateBy = value
        End Set
    End Property


    ''' <summary>
    ''' Sends only ServerID, SQLInstanceID, JobID and CreateBy. TransId, the job times, the outcome
    ''' and CreateDate are not passed, and no generated key is read back, so TransId on this object
    ''' is unchanged after the insert.
    ''' </summary>
    Public Sub Insert()
        Exception = Nothing

        Dim cn As SqlConnection = Nothing
        Dim cm As SqlCommand = Nothing
        Dim pm As SqlParameter = Nothing


        Try


            cn = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If cn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            cm = cn.CreateCommand
            pm = New SqlParameter
            pm.ParameterName = "ServerID"
            pm.SqlDbType = SqlDbType.Int
            pm.SqlValue = proServerID
            cm.Parameters.Add(pm)
            pm = New SqlParameter
            pm.ParameterName = "SQLInstanceID"
            pm.SqlDbType = SqlDbType.NVarChar
            pm.SqlValue = proSQLInstanceID
            cm.Parameters.Add(pm)
            pm = New SqlParameter
            pm.ParameterName = "JobID"
            pm.SqlDbType = SqlDbType.Int
            pm.SqlValue = proJobID
            cm.Parameters.Add(pm)
            pm = New SqlParameter
            pm.ParameterName = "CreateBy"
            pm.SqlDbType = SqlDbType.Int
            pm.SqlValue = proCreateBy
            cm.Parameters.Add(pm)
            cm.CommandTimeout = 120 'seconds
            cm.CommandText = "tblAgentTransaction_INS"
            cm.CommandType = CommandType.StoredProcedure
            cm.ExecuteNonQuery()

            Exit Sub
        Catch ex As Exception
            Me.Exception = ex
        Finally

            Try
                cn.Close()
            Catch ex As Exception

            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Writes JobStart for the row named by TransId, so both TransId and JobStart must be set
    ''' first, through the loading constructor or the properties.
    ''' </summary>
    Public Sub StartJob()
        Exception = Nothing

        Dim cn As SqlConnection = Nothing
        Dim cm As SqlCommand = Nothing
        Dim pm As SqlParameter = Nothing


        Try

            cn = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If cn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            cm = cn.CreateCommand
            pm = New SqlParameter
            pm.ParameterName = "TransId"
            pm.SqlDbType = SqlDbType.Int
            pm.SqlValue = proTransId
            cm.Parameters.Add(pm)
            pm = New SqlParameter
            pm.ParameterName = "JobStart"
            pm.SqlDbType = SqlDbType.DateTime
            pm.SqlValue = proJobStart
            cm.Parameters.Add(pm)

            cm.CommandText = "tblAgentTransaction_UPD1"
            cm.CommandType = CommandType.StoredProcedure
            cm.ExecuteNonQuery()

            Exit Sub
        Catch ex As Exception
            Me.Exception = ex
        Finally

            Try
                cn.Close()
            Catch ex As Exception

            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Writes JobEnd and JobOutcome for the row named by TransId; as with StartJob, the values come
    ''' from the fields, so set both before calling.
    ''' </summary>
    Public Sub EndJob()
        Exception = Nothing

        Dim cn As SqlConnection = Nothing
        Dim cm As SqlCommand = Nothing
        Dim pm As SqlParameter = Nothing


        Try

            cn = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If cn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            cm = cn.CreateCommand
            pm = New SqlParameter
            pm.ParameterName = "TransId"
            pm.SqlDbType = SqlDbType.Int
            pm.SqlValue = proTransId
            cm.Parameters.Add(pm)
            pm = New SqlParameter
            pm.ParameterName = "JobEnd"
            pm.SqlDbType = SqlDbType.DateTime
            pm.SqlValue = proJobEnd
            cm.Parameters.Add(pm)
            pm = New SqlParameter
            pm.ParameterName = "JobOutcome"
            pm.SqlDbType = SqlDbType.NVarChar
            pm.SqlValue = proJobOutcome
            cm.Parameters.Add(pm)

            cm.CommandText = "tblAgentTransaction_UPD2"
            cm.CommandType = CommandType.StoredProcedure
            cm.ExecuteNonQuery()

            Exit Sub
        Catch ex As Exception
            Me.Exception = ex
        Finally

            Try
                cn.Close()
            Catch ex As Exception

            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Builds a text form of the row: each field is written as its name, the character with code
    ''' 191, its value, then the character with code 192. For example, TransId 5 and ServerID 2
    ''' start the string as proTransId, 191, 5, 192, proServerID, 191, 2, 192. Exception comes last
    ''' with no trailing 192 and carries the full ToString of the error, or nothing when there is
    ''' none.
    ''' </summary>
    Public Function Compress() As String
        Dim exc As String = String.Empty
        If Not Exception Is Nothing Then
            exc = Exception.ToString
        End If
        Dim retval As String = String.Empty
        retval &= "proTransId" & Chr(191) & Me.proTransId.ToString & Chr(192)
        retval &= "proServerID" & Chr(191) & Me.proServerID.ToString & Chr(192)
        retval &= "proSQLInstanceID" & Chr(191) & Me.proSQLInstanceID & Chr(192)
        retval &= "proJobID" & Chr(191) & Me.proJobID.ToString & Chr(192)
        ' Dates use the default ToString, so the text depends on the current culture; Decompress
        ' reads it back through an implicit conversion under the same culture rules.
        retval &= "proJobStart" & Chr(191) & Me.proJobStart.ToString & Chr(192)
        retval &= "proJobEnd" & Chr(191) & Me.proJobEnd.ToString & Chr(192)
        retval &= "proJobOutcome" & Chr(191) & Me.proJobOutcome & Chr(192)
        retval &= "proCreateDate" & Chr(191) & Me.proCreateDate.ToString & Chr(192)
        retval &= "proCreateBy" & Chr(191) & Me.proCreateBy.ToString & Chr(192)
        retval &= "Exception" & Chr(191) & exc

        Return retval

    End Function

    ''' <summary>
    ''' Reverses Compress: the string is split on 192 into name/value pairs, and each pair is split
    ''' on 191. The name picks the field to fill, and the value is converted implicitly to that
    ''' field's type. Names not listed are skipped, so fields missing from the string keep their
    ''' current values.
    ''' </summary>
    Public Sub Decompress(ByVal Value As String)
        Dim sect() As String
        sect = Value.Split(Chr(192))
        For i As Integer = 0 To sect.Length - 1
            Dim bits() As String
            bits = sect(i).Split(Chr(191))
            Select Case bits(0)
                Case "proTransId"
                    Me.proTransId = bits(1)
                Case "proServerID"
                    Me.proServerID = bits(1)
                Case "proSQLInstanceID"
                    Me.proSQLInstanceID = bits(1)
                Case "proJobID"
                    Me.proJobID = bits(1)
                Case "proJobStart"
                    Me.proJobStart = bits(1)
                Case "proJobEnd"
                    Me.proJobEnd = bits(1)
                Case "proJobOutcome"
                    Me.proJobOutcome = bits(1)
                Case "proCreateDate"
                    Me.proCreateDate = bits(1)
                Case "proCreateBy"
                    Me.proCreateBy = bits(1)
                ' Only the text survives the round trip, so the restored Exception is a plain
                ' Exception whose message is the original ToString; an empty value leaves
                ' Exception as it was.
                Case "Exception"
                    If bits(1).Length > 0 Then
                        Me.Exception = New Exception(bits(1))
                    End If
            End Select
        Next
    End Sub

End Class
