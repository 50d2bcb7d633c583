' Reads and writes the on-call support schedule in the tblOnCallSupport table of the eFAACTSupport
' database. The collection is built for one month and year. It loads every row whose StartDate
' falls in that month into a dictionary keyed by ID, and Requery reloads it. Each row object can
' insert itself or update the record with its ID. Errors are not thrown to callers but kept in the
' Exception field of the collection or the row.
Imports System.Data.SqlClient
Imports zalvilix.security
Imports zalvilix.sql

Public Class clstblOnCallSupport
    Inherits Dictionary(Of Integer, clstblOnCallSupport_row)
    Public Exception As Exception = Nothing

    ''' <summary>
    ''' With the parameterless constructor, month and year stay -1, so Load through Requery fails in
    ''' Date.DaysInMonth and only records the error.
    ''' </summary>
    Private proMonth As Integer = -1
    Private proYear As Integer = -1
    Public Sub New()
    End Sub
    Public Sub New(Month As Integer, Year As Integer)
        proMonth = Month
        proYear = Year
        Load()
    End Sub
    ''' <summary>
    ''' Compares with string equality and returns -1 when nothing matches. Load never sets RowIndex,
    ''' so loaded rows keep an empty RowIndex and an empty argument matches the first row.
    ''' </summary>
    Public Function GetKeyFromRowIndex(RowIndex As String) As Integer
        GetKeyFromRowIndex = -1
        For Each ky In Keys

            If Me(ky).RowIndex = RowIndex Then
                GetKeyFromRowIndex = ky
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Index is one-based: Index 1 gives the first key, while 0 or a value above Count returns -1.
    ''' </summary>
    Public Function GetItemKey(Index As Integer) As Object
        GetItemKey = -1
        Dim pos As Integer = 0
        For Each ky In Keys
            pos += 1
            If pos = Index Then
                GetItemKey = ky
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Builds month/day/year bounds as text; for Month 4 the range runs from '4/1/' to '4/30/'
    ''' followed by the year, both ends inclusive, ordered by StartDate. The database must read the
    ''' literals in that month/day/year order. Column values go straight into the row constructor,
    ''' so a DBNull column ends the load with an InvalidCastException in Exception, keeping the rows
    ''' added before it.
    ''' </summary>
    Private Sub Load()
        Dim cn As SqlConnection = Nothing
        Dim rdr As SqlDataReader = Nothing

        Try
            cn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If cn.State <> ConnectionState.Open Then Throw New Exception("Can't connect to the database...")
            Dim cmd As SqlCommand = cn.CreateCommand
            cmd.CommandTimeout = 120
            cmd.CommandText = "SELECT * FROM tblOnCallSupport WHERE StartDate >= '" &
                              proMonth & "/1/" & proYear & "' AND StartDate <= '" &
                              proMonth & "/" & Date.DaysInMonth(proYear, proMonth) & "/" & proYear & "' ORDER BY StartDate"
            cmd.CommandType = CommandType.Text
            rdr = cmd.ExecuteReader()
            cmd = Nothing

            Do While rdr.Read
                Dim nItem As New clstblOnCallSupport_row(rdr(rdr.GetOrdinal("ID")), rdr(rdr.GetOrdinal("StartDate")), rdr(rdr.GetOrdinal("EndDate")), rdr(rdr.GetOrdinal("txtMailAddr")))
                Add(nItem.ID, nItem)
            Loop
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                rdr.Close()
            Catch ex As Exception
            End Try
            Try
                cn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Clears the dictionary first so that reloaded IDs do not collide with the old keys in Add.
    ''' </summary>
    Public Sub Requery()
        Clear()
        Load()
    End Sub
End Class
Public Class clstblOnCallSupport_row
    Public Exception As Exception = Nothing

    Private proID As Integer = -1
    Private proStartDate As Date
    Private proEndDate As Date
    Private proTxtMailAddr As String = String.Empty
    ''' <summary>
    ''' RowIndex is filled only by callers; nothing in this class sets it.
    ''' </summary>
    Private proRowIndex As String = String.Empty

    Public Sub New()
    End Sub
    Public Sub New(ID As Integer, StartDate As Date, EndDate As Date, TxtMailAddress As String)
        proID = ID
        proStartDate = StartDate
        proEndDate = EndDate
        proTxtMailAddr = TxtMailAddress
    End Sub
    Public Property ID() As Integer
        Get
            Return proID
        End Get
        Set(value As Integer)
            proID = value
        End Set
    End Property
    Public Property StartDate() As Date
        Get
            Return proStartDate
        End Get
        Set(value As Date)
            proStartDate = value
        End Set
    End Property
    Public Property EndDate() As Date
        Get
            Return proEndDate
        End Get
        Set(value As Date)
            proEndDate = value
        End Set
    End Property
    Public Property TxtMailAddress() As String
        Get
            Return proTxtMailAddr
        End Get
        Set(value As String)
            proTxtMailAddr = value
        End Set
    End Property
    Public Property RowIndex() As String
        Get
            Return proRowIndex
        End Get
        Set(value As String)
            proRowIndex = value
        End Set
    End Property
    ''' <summary>
    ''' ID is not sent, and proID keeps its old value after the insert.
    ''' </summary>
    Public Sub Insert()
        Dim cn As SqlConnection = Nothing
        Exception = Nothing
        Try
            cn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If cn.State <> ConnectionState.Open Then Throw New Exception("Can't connect to database...")
            Dim cmd As SqlCommand = cn.CreateCommand
            cmd.CommandTimeout = 120
            ' Only the date part is sent, as a parameter. The mail
            ' address is a parameter, and Nothing is sent as an empty string.
            cmd.CommandText = "INSERT INTO tblOnCallSupport(StartDate, EndDate, txtMailAddr) VALUES(@StartDate, @EndDate, @txtMailAddr)"
            cmd.Parameters.AddWithValue("@StartDate", proStartDate.Date)
            cmd.Parameters.AddWithValue("@EndDate", proEndDate.Date)
            cmd.Parameters.AddWithValue("@txtMailAddr", If(proTxtMailAddr, String.Empty))
            cmd.CommandType = CommandType.Text
            cmd.ExecuteNonQuery()
            cmd = Nothing
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                cn.Close()
            Catch ex As Exception
            End Try
        End Try

    End Sub
    ''' <summary>
    ''' Sends the same three parameters as Insert; the target row is chosen by proID, which is
    ''' placed directly into the SQL text.
    ''' </summary>
    Public Sub Update()
        Dim cn As SqlConnection = Nothing
        Exception = Nothing
        Try
            cn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If cn.State <> ConnectionState.Open Then Throw New Exception("Can't connect to database...")
            Dim cmd As SqlCommand = cn.CreateCommand
            cmd.CommandTimeout = 120
            cmd.CommandText = "UPDATE tblOnCallSupport SET StartDate = @StartDate, EndDate = @EndDate, txtMailAddr = @txtMailAddr WHERE ID = " & proID
            cmd.Parameters.AddWithValue("@StartDate", proStartDate.Date)
            cmd.Parameters.AddWithValue("@EndDate", proEndDate.Date)
            cmd.Parameters.AddWithValue("@txtMailAddr", If(proTxtMailAddr, String.Empty))
            cmd.CommandType = CommandType.Text
            cmd.ExecuteNonQuery()
            cmd = Nothing
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                cn.Close()
            Catch ex As Exception
            End Try
        End Try

    End Sub
End Class
