Imports System.Data.SqlClient
''' <summary>
''' Loads contact records from a SQL Server table into this dictionary, keyed by ContactID, and also
''' into a DataTable returned by GetDataTable. The loading constructor runs the same query twice on
''' one connection: the first pass builds typed row objects and the second fills the table. Errors
''' are not passed to the caller. They are stored in the public Exception field, so callers should
''' check it after construction and after ContactExists. GetContactID and GetFirstPrimaryContactID
''' search the rows already loaded, while ContactExists queries the database each time it is called.
''' </summary>
Public Class clstblContact

    Inherits Dictionary(Of Integer, clstblContact_row)

    ''' <summary>
    ''' Holds the last caught error. ContactExists clears it at its start, but the loading
    ''' constructor only overwrites it when something fails.
    ''' </summary>
    Public Exception As Exception = Nothing
    ''' <summary>
    ''' Only the loading constructor fills this; after the parameterless constructor it stays an
    ''' empty table.
    ''' </summary>
    Private proDataTable As New DataTable

    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' An empty Stmt uses the default query that returns all contacts sorted by Name. A custom
    ''' statement must return every column read below, because GetOrdinal throws on a missing
    ''' column. That error is stored in Exception, and any rows already added stay in the
    ''' dictionary.
    ''' </summary>
    Public Sub New(ByVal Stmt As String)

        Dim cn As SqlClient.SqlConnection = Nothing
        Dim dr As SqlClient.SqlDataReader = Nothing
        Dim cm As SqlCommand = Nothing
        Dim drX As SqlClient.SqlDataReader = Nothing

        Try
            cn = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If cn.State <> ConnectionState.Open Then
                Exception = New Exception("Can not connect to the database.")
                Throw Exception
            End If
            Dim cmRows As SqlCommand = cn.CreateCommand
            cm = cn.CreateCommand
            ' dr
            With cmRows
                .CommandTimeout = 120
                If Stmt.Length = 0 Then
                    .CommandText = "SELECT * FROM tblContact ORDER BY [Name]"
                Else
                    .CommandText = Stmt
                End If
                .CommandType = CommandType.Text
                dr = .ExecuteReader()
            End With ' cmRows
            If dr.HasRows() Then
                Do While dr.Read
                    Dim Row As New clstblContact_row
                    With Row
                        ' Nullable columns are copied only when they are not DBNull, so a null
                        ' value leaves the row's default in place.
                        If Not dr.IsDBNull(dr.GetOrdinal("ContactID")) Then .ContactID = dr(dr.GetOrdinal("ContactID"))
                        If Not dr.IsDBNull(dr.GetOrdinal("Email")) Then .Email = dr(dr.GetOrdinal("Email"))
                        If Not dr.IsDBNull(dr.GetOrdinal("Name")) Then .Name = dr(dr.GetOrdinal("Name"))
                        If Not dr.IsDBNull(dr.GetOrdinal("Office")) Then .Office = dr(dr.GetOrdinal("Office"))
                        If Not dr.IsDBNull(dr.GetOrdinal("Cell")) Then .Cell = dr(dr.GetOrdinal("Cell"))
                        If Not dr.IsDBNull(dr.GetOrdinal("Password")) Then .Password = dr(dr.GetOrdinal("Password"))
                        If Not dr.IsDBNull(dr.GetOrdinal("HintQuestionID")) Then .HintQuestionID = dr(dr.GetOrdinal("HintQuestionID"))
                        If Not dr.IsDBNull(dr.GetOrdinal("HintAnswer")) Then .HintAnswer = dr(dr.GetOrdinal("HintAnswer"))
                        If Not dr.IsDBNull(dr.GetOrdinal("eFGCLogin")) Then .eFGCLogin = dr(dr.GetOrdinal("eFGCLogin"))
                        If Not dr.IsDBNull(dr.GetOrdinal("Alias")) Then .HelpDeskAlias = dr(dr.GetOrdinal("Alias"))
                        ' The flag columns are read without a DBNull check, so they must be
                        ' non-null. A null value raises a conversion error, which stops loading.
                        .IsPrimary = dr(dr.GetOrdinal("IsPrimary"))
                        .IsInstructor = dr(dr.GetOrdinal("IsInstructor"))
                        .IsCorpAdmin = dr(dr.GetOrdinal("IsCorpAdmin"))
                        .DenyAllExceptFilePortal = dr(dr.GetOrdinal("DenyAllExceptFilePortal"))
                        .IsHelpDesk = dr(dr.GetOrdinal("IsHelpDesk"))
                        .IsZalvilixEmployee = dr(dr.GetOrdinal("IsZalvilixEmployee"))
                        .IsHelpDeskAdmin = dr(dr.GetOrdinal("IsHelpDeskAdmin"))
                    End With ' Row
                    ' Add throws on a duplicate key, so the query must return each ContactID only
                    ' once. Any rows read before the duplicate remain in the dictionary.
                    Me.Add(Row.ContactID, Row)
                Loop
            End If

            ' drX
            With cm
                .CommandTimeout = 120
                If Stmt.Length = 0 Then
                    .CommandText = "SELECT * FROM tblContact ORDER BY [Name]"
                Else
                    .CommandText = Stmt
                End If
                .CommandType = CommandType.Text
                drX = .ExecuteReader()
            End With ' cm
            ' Load reads all of drX, so the table holds the result of this second run of the
            ' query.
            proDataTable.Load(drX)

        Catch ex As Exception
            Exception = ex
        Finally
            ' Each Close has its own Try, so a reader that was never opened (still Nothing) does
            ' not stop the remaining objects from being closed.
            Try
                dr.Close()
            Catch ex As Exception
                ' do nothing
            End Try
            Try
                drX.Close()
            Catch ex As Exception
                ' do nothing
            End Try
            Try
                cn.Close()
            Catch ex As Exception
                ' do nothing
            End Try
        End Try

    End Sub
    Public ReadOnly Property GetDataTable() As System.Data.DataTable
        Get
            Return proDataTable
        End Get
    End Property
    ''' <summary>
    ''' The comparison ignores case because both sides are lowercased. The search stops at the first
    ''' match in key enumeration order and returns -1 when no row matches.
    ''' </summary>
    Public Function GetContactID(ByVal eMail As String) As Integer
        Dim retContactID As Integer = -1

        For Each ContactID In Keys
            If Item(ContactID).Email.ToLower = eMail.ToLower Then
                retContactID = ContactID
                Exit For
            End If
        Next
        Return retContactID

    End Function
    ''' <summary>
    ''' Unlike GetContactID, this checks the database and not the loaded rows. An Email of Nothing
    ''' is sent as an empty string. Any error returns False, so check Exception to tell a failure
    ''' apart from "not found".
    ''' </summary>
    Public Function ContactExists(Email As String) As Boolean
        Dim cn As SqlClient.SqlConnection = Nothing
        Dim dr As SqlClient.SqlDataReader = Nothing
        Dim retExists As Boolean = False
        Exception = Nothing

        Try
            cn = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If cn.State <> ConnectionState.Open Then
                Exception = New Exception("Can not connect to the database.")
                Throw Exception
            End If
            With cn.CreateCommand
                .CommandTimeout = 120
                .CommandText = "SELECT * FROM tblContact WHERE Email = @Email"
                .Parameters.AddWithValue("@Email", If(Email, ""))
                .CommandType = CommandType.Text
                dr = .ExecuteReader
                If dr.HasRows Then
                    retExists = True
                End If
            End With

        Catch ex As Exception
            Exception = ex
        Finally
            Try
                dr.Close()
            Catch ex As Exception
                ' do nothing
            End Try
            Try
                cn.Close()
            Catch ex As Exception
                ' do nothing
            End Try
        End Try

        Return retExists

    End Function
    ''' <summary>
    ''' Returns the key of the first loaded row with IsPrimary set, in key enumeration order, or -1
    ''' if no row has it set.
    ''' </summary>
    Public Function GetFirstPrimaryContactID() As Integer
        Dim retContactID As Integer = -1

        For Each ContactID In Keys
            If Item(ContactID).IsPrimary = True Then
                retContactID = ContactID
                Exit For
            End If
        Next
        Return retContactID

    End Function

End Class
