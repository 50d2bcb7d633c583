' Loads message rows from the eFAACTSupport database into a dictionary keyed by each row's
' MsgFromeFID. Rows come either from a SQL text statement or from the efs_GetMessageFromeFAACT
' stored procedure filtered by a security group. Neither constructor throws; errors are kept in
' the public Exception field, so callers check it after construction. Compress and Decompress on
' the collection and on each row turn the loaded data into one delimited string and back, with
' Chr(191), Chr(192) and Chr(193) as separators, which lets a collection be rebuilt from text
' without a database.
Imports System.Data.SqlClient
Imports SqlParameter = System.Data.SqlClient.SqlParameter
Imports zalvilix.security
Imports zalvilix.sql
Public Class clstblMsgFromeFAACT
    Inherits Dictionary(Of Integer, clstblMsgFromeFAACT_row)

    ''' <summary>
    ''' Holds the last error caught by a constructor or restored by Decompress; Nothing means no
    ''' error was recorded.
    ''' </summary>
    Public Exception As Exception = Nothing
    Public Sub New()
    End Sub
    ''' <summary>
    ''' An empty Stmt reads the whole table; any other text is run as given and must return the six
    ''' columns read below, because GetOrdinal throws for a missing column name. A Nothing Stmt
    ''' fails on .Length and ends in the Catch.
    ''' </summary>
    Public Sub New(Stmt As String)
        Exception = Nothing
        Dim cn As SqlConnection = Nothing
        Dim rdr As SqlDataReader = Nothing
        Try
            ' The helper also receives the Exception field. If the connection it returns is not
            ' open, the throw below lands in this constructor's own Catch, and a Nothing
            ' connection ends there too through cn.State.
            cn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If cn.State <> ConnectionState.Open Then Throw New Exception("Can not connect to the database.")
            Dim cmd As SqlCommand = cn.CreateCommand
            If Stmt.Length = 0 Then
                cmd.CommandText = "SELECT * FROM tblMsgFromeFAACT"
            Else
                cmd.CommandText = Stmt
            End If
            cmd.CommandType = CommandType.Text
            rdr = cmd.ExecuteReader()
            cmd = Nothing
            If rdr.HasRows Then
                Do While rdr.Read

                    Dim nItem As New clstblMsgFromeFAACT_row
                    With nItem
                        ' Each column is copied only when it is not DBNull, so a null leaves the
                        ' row's default: -1 for the integers, an empty string for text, and the
                        ' fixed default date set in the row class.
                        If Not rdr.IsDBNull(rdr.GetOrdinal("MsgFromeFID")) Then _
                            .MsgFromeFID = rdr(rdr.GetOrdinal("MsgFromeFID"))
                        If Not rdr.IsDBNull(rdr.GetOrdinal("MsgFromeF_Text")) Then _
                            .MsgFromeF_Text = rdr(rdr.GetOrdinal("MsgFromeF_Text"))
                        If Not rdr.IsDBNull(rdr.GetOrdinal("MsgFromeF_URL")) Then _
                            .MsgFromeF_URL = rdr(rdr.GetOrdinal("MsgFromeF_URL"))
                        If Not rdr.IsDBNull(rdr.GetOrdinal("MsgStartDate")) Then _
                            .MsgStartDate = rdr(rdr.GetOrdinal("MsgStartDate"))
                        If Not rdr.IsDBNull(rdr.GetOrdinal("MsgEndDate")) Then _
                            .MsgEndDate = rdr(rdr.GetOrdinal("MsgEndDate"))
                        If Not rdr.IsDBNull(rdr.GetOrdinal("SecurityGroup")) Then _
                            .SecurityGroup = rdr(rdr.GetOrdinal("SecurityGroup"))

                    End With
                    ' Add throws on a repeated key, including two rows whose MsgFromeFID was null
                    ' and so kept -1. The Catch then records the error, and the rows added before
                    ' it stay in the dictionary.
                    Add(nItem.MsgFromeFID, nItem)
                Loop
            End If
        Catch ex As Exception
            Exception = ex
        Finally
            ' rdr or cn is still Nothing when the connection or query failed. Each Close sits in
            ' its own Try, so a failure in one does not skip the other.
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
    ''' Runs the stored procedure with one Int parameter named SecurityGroup and a 120-second
    ''' timeout; its result set must carry the same six columns as the text query.
    ''' </summary>
    Public Sub New(SecurityGroup As Integer)
        Exception = Nothing
        Dim cn As SqlConnection = Nothing
        Dim rdr As SqlDataReader = Nothing
        Dim parameter As SqlParameter = Nothing
        Try
            cn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If cn.State <> ConnectionState.Open Then Throw New Exception("Can not connect to the database.")
            Dim cmd As SqlCommand = cn.CreateCommand

            parameter = New SqlParameter
            parameter.ParameterName = "SecurityGroup"
            parameter.SqlDbType = SqlDbType.Int
            parameter.SqlValue = SecurityGroup
            cmd.Parameters.Add(parameter)
            cmd.CommandTimeout = 120

            cmd.CommandText = "efs_GetMessageFromeFAACT"
            cmd.CommandType = CommandType.StoredProcedure
            rdr = cmd.ExecuteReader()

            If rdr.HasRows Then
                Do While rdr.Read

                    Dim nItem As New clstblMsgFromeFAACT_row
                    With nItem
                        If Not rdr.IsDBNull(rdr.GetOrdinal("MsgFromeFID")) Then _
                            .MsgFromeFID = rdr(rdr.GetOrdinal("MsgFromeFID"))
                        If Not rdr.IsDBNull(rdr.GetOrdinal("MsgFromeF_Text")) Then _
                            .MsgFromeF_Text = rdr(rdr.GetOrdinal("MsgFromeF_Text"))
                        If Not rdr.IsDBNull(rdr.GetOrdinal("MsgFromeF_URL")) Then _
                            .MsgFromeF_URL = rdr(rdr.GetOrdinal("MsgFromeF_URL"))
                        If Not rdr.IsDBNull(rdr.GetOrdinal("MsgStartDate")) Then _
                            .MsgStartDate = rdr(rdr.GetOrdinal("MsgStartDate"))
                        If Not rdr.IsDBNull(rdr.GetOrdinal("MsgEndDate")) Then _
                            .MsgEndDate = rdr(rdr.GetOrdinal("MsgEndDate"))
                        If Not rdr.IsDBNull(rdr.GetOrdinal("SecurityGroup")) Then _
                            .SecurityGroup = rdr(rdr.GetOrdinal("SecurityGroup"))
                    End With
                    Add(nItem.MsgFromeFID, nItem)
                Loop
            End If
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
    ''' Index is zero-based in key enumeration order. Index 0 gives the first key; a negative Index,
    ''' or one at or past Count, returns -1, so with three entries Index 3 gives -1.
    ''' </summary>
    Public Function GetKeyByIndex(Index As Integer) As Integer
        Dim indx As Integer = -1
        Dim result As Integer = -1
        For Each ky As Integer In Keys
            indx += 1
            If indx = Index Then
                result = ky
                Exit For
            End If
        Next
        Return result
    End Function
    ''' <summary>
    ''' Output starts with the header "Exception", Chr(191) and the error text or nothing, then
    ''' Chr(193) and one row's Compress string per key. With no error and two rows, the result
    ''' splits on Chr(193) into three fields.
    ''' </summary>
    Public Function Compress() As String
        Dim result As String = String.Empty
        If Not Exception Is Nothing Then
            result = Exception.ToString
        End If


        Dim returnVal As String = "Exception" & Chr(191) & result
        For Each Item As Integer In Keys
            returnVal &= Chr(193) & Me(Item).Compress
        Next
        Return returnVal
    End Function
    ''' <summary>
    ''' Splits on Chr(193): field 0 is the header, and non-empty text after its Chr(191) becomes a
    ''' new Exception carrying only that text. Each later field is rebuilt as a row and added under
    ''' its MsgFromeFID, so decompressing into a collection that already holds that key throws. An
    ''' empty Value adds nothing.
    ''' </summary>
    Public Sub Decompress(Value As String)
        If Value.Length > 0 Then
            Dim fields() = Value.Split(Chr(193))
            Dim row0 = fields(0).Split(Chr(191))
            If row0(1).Length > 0 Then
                Exception = New Exception(row0(1))
            End If
            For t = 1 To fields.Length - 1
                Dim nItem As New clstblMsgFromeFAACT_row
                nItem.Decompress(fields(t))
                Add(nItem.MsgFromeFID, nItem)
            Next
        End If

    End Sub


End Class

''' <summary>
''' Holds one message row. Defaults of -1, empty text and the fixed date below mark fields not
''' filled from the database or from a compressed string.
''' </summary>
Public Class clstblMsgFromeFAACT_row
    Public Exception As Exception = Nothing


    Private proMsgFromeFID As Integer = -1
    Public Property MsgFromeFID() As Integer
        Get
            Return proMsgFromeFID
        End Get
        Set(value As Integer)
            proMsgFromeFID = value
        End Set
    End Property

    Private proMsgFromeF_Text As String = String.Empty
    Public Property MsgFromeF_Text() As String
        Get
            Return proMsgFromeF_Text
        End Get
        Set(value As String)
            proMsgFromeF_Text = value
        End Set
    End Property

    Private proMsgFromeF_URL As String = String.Empty
    Public Property MsgFromeF_URL() As String
        Get
            Return proMsgFromeF_URL
        End Get
        Set(value As String)
            proMsgFromeF_URL = value
        End Set
    End Property

    Private proMsgStartDate As Date = New Date(1990, 1, 1)
    Public Property MsgStartDate() As Date
        Get
            Return proMsgStartDate
        End Get
        Set(value As Date)
            proMsgStartDate = value
        End Set
    End Property

    Private proMsgEndDate As Date = New Date(1990, 1, 1)
    Public Property MsgEndDate() As Date
        Get
            Return proMsgEndDate
        End Get
        Set(value As Date)
            proMsgEndDate = value
        End Set
    End Property

    Private proSecurityGroup As Integer = -1
    Public Property SecurityGroup() As Integer
        Get
            Return proSecurityGroup
        End Get
        Set(value As Integer)
            proSecurityGroup = value
        End Set
    End Property


    ''' <summary>
    ''' Writes name, Chr(191), value pairs joined by Chr(192), with Exception last and no trailing
    ''' separator. Dates and integers are turned into text with the current culture, and Decompress
    ''' reads dates back with Date.Parse, so both sides need the same culture settings.
    ''' </summary>
    Public Function Compress() As String
        Dim proException As String = String.Empty
        If Not Exception Is Nothing Then
            proException = Exception.ToString
        End If

        Dim result As String = "proMsgFromeFID" & Chr(191) & proMsgFromeFID & Chr(192)
        result &= "proMsgFromeF_Text" & Chr(191) & proMsgFromeF_Text & Chr(192)
        result &= "proMsgFromeF_URL" & Chr(191) & proMsgFromeF_URL & Chr(192)
        result &= "proMsgStartDate" & Chr(191) & proMsgStartDate & Chr(192)
        result &= "proMsgEndDate" & Chr(191) & proMsgEndDate & Chr(192)
        result &= "proSecurityGroup" & Chr(191) & proSecurityGroup & Chr(192)
        result &= "Exception" & Chr(191) & proException
        Return result

    End Function


    ''' <summary>
    ''' Each Chr(192) segment is split on Chr(191) and matched by name; unknown names are skipped.
    ''' Integer fields convert from text implicitly, so a non-numeric value throws
    ''' InvalidCastException out of this method. A non-empty Exception text becomes a new Exception.
    ''' </summary>
    Public Sub Decompress(Value As String)
        If Value.Length > 0 Then
            Dim fields() = Value.Split(Chr(192))
            For t = 0 To fields.Length - 1
                Dim row = fields(t).Split(Chr(191))
                Select Case row(0)
                    Case "proMsgFromeFID"
                        proMsgFromeFID = row(1)
                    Case "proMsgFromeF_Text"
                        proMsgFromeF_Text = row(1)
                    Case "proMsgFromeF_URL"
                        proMsgFromeF_URL = row(1)
                    Case "proMsgStartDate"
                        proMsgStartDate = Date.Parse(row(1))
                    Case "proMsgEndDate"
                        proMsgEndDate = Date.Parse(row(1))
                    Case "proSecurityGroup"
                        proSecurityGroup = row(1)

                    Case "Exception"
                        If row(1).Length > 0 Then
                            Exception = New Exception(row(1))
                        End If
                End Select
            Next
        End If

    End Sub


    Public Sub New()
    End Sub


End Class
