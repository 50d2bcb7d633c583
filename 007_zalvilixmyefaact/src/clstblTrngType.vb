' The constructor builds a dictionary of training types keyed by TrngTypeId from the
' efs_GETtblTrngType stored procedure. While loading, it counts how many types are flagged to
' show. Errors are caught into the Exception field rather than thrown, and any rows loaded before
' the failure are kept. Each row with a non-NULL ProductID sets that property, and its setter
' builds the row's event type list, so loading does more than copy columns. The lookup functions
' scan the rows linearly and return -1 or False when nothing matches.
Imports System.Data.SqlClient
Public Class clstblTrngType
    Inherits Dictionary(Of Integer, clstblTrngType_row)

    Public Exception As Exception = Nothing
    ''' <summary>
    ''' Counts the rows whose ShowOnTrng was true during loading; nothing else in this class changes
    ''' it.
    ''' </summary>
    Private proShowCount As Integer = 0
    ReadOnly Property ShowCount As Integer
        Get
            Return proShowCount
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        Exception = Nothing

        Dim SQLDBConn As SqlConnection = Nothing
        Dim Reader As SqlDataReader = Nothing
        Dim R As clstblTrngType_row

        Try
            SQLDBConn = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If SQLDBConn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If
            With SQLDBConn.CreateCommand
                .CommandTimeout = 120
                .CommandText = "efs_GETtblTrngType"
                .CommandType = CommandType.StoredProcedure
                Reader = .ExecuteReader
            End With

            If Reader.HasRows Then
                Do While Reader.Read
                    R = New clstblTrngType_row
                    With R
                        ' Guarded columns keep the row's defaults when NULL; for TrngTypeId, that
                        ' default of -1 becomes the dictionary key.
                        If Not Reader.IsDBNull(Reader.GetOrdinal("TrngTypeId")) Then .TrngTypeId = Reader.Item(Reader.GetOrdinal("TrngTypeId"))
                        If Not Reader.IsDBNull(Reader.GetOrdinal("TrngTime")) Then .TrngTime = Reader.Item(Reader.GetOrdinal("TrngTime"))
                        If Not Reader.IsDBNull(Reader.GetOrdinal("MaxStudents")) Then .MaxStudents = Reader.Item(Reader.GetOrdinal("MaxStudents"))
                        If Not Reader.IsDBNull(Reader.GetOrdinal("ValidFor_x_Days")) Then .ValidFor_x_Days = Reader.Item(Reader.GetOrdinal("ValidFor_x_Days"))
                        If Not Reader.IsDBNull(Reader.GetOrdinal("ProductID")) Then .ProductID = Reader.Item(Reader.GetOrdinal("ProductID"))
                        If Not Reader.IsDBNull(Reader.GetOrdinal("ProductName")) Then .Title = Reader.Item(Reader.GetOrdinal("ProductName"))
                        If Not Reader.IsDBNull(Reader.GetOrdinal("ProductDesc")) Then .Description = Reader.Item(Reader.GetOrdinal("ProductDesc"))
                        ' ShowOnTrng, DisplayOrder, BackgroundColor and DefaultPrice are read
                        ' without a NULL check. A NULL in any of them fails conversion and stops
                        ' the load, with the error stored in Exception.
                        .ShowOnTrng = Reader.Item(Reader.GetOrdinal("ShowOnTrng"))
                        ' The count is taken before Add, so a row rejected as a duplicate key is
                        ' still counted.
                        If .ShowOnTrng Then proShowCount += 1
                        If Not Reader.IsDBNull(Reader.GetOrdinal("WebImageUrl")) Then .WebImageUrl = Reader.Item(Reader.GetOrdinal("WebImageUrl"))
                        .DisplayOrder = Reader.Item(Reader.GetOrdinal("DisplayOrder"))
                        .BackgroundColor = Reader.Item(Reader.GetOrdinal("BackgroundColor"))
                        If Not Reader.IsDBNull(Reader.GetOrdinal("AgendaLinkText")) Then .AgendaLinkText = Reader.Item(Reader.GetOrdinal("AgendaLinkText"))
                        If Not Reader.IsDBNull(Reader.GetOrdinal("AgendaLinkUrl")) Then .AgendaLinkUrl = Reader.Item(Reader.GetOrdinal("AgendaLinkUrl"))
                        .DefaultPrice = Reader.Item(Reader.GetOrdinal("DefaultPrice"))
                    End With
                    MyBase.Add(R.TrngTypeId, R)
                Loop
            End If
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                Reader.Close()
            Catch ex As Exception
            End Try
            Try
                SQLDBConn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Index is 1-based over the dictionary's key enumeration. Index 1 returns the first key, while
    ''' 0, a negative value or a value past Count returns -1.
    ''' </summary>
    Public Function GetKey(Index As Integer) As Integer
        Dim Itm As Integer
        Dim C As Integer
        Dim Rtn As Integer

        Rtn = -1 : C = 0
        For Each Itm In Keys
            C += 1
            If C = Index Then Rtn = Itm : Exit For
        Next

        Return Rtn
    End Function

    ''' <summary>
    ''' Returns the first enumerated key whose DisplayOrder equals Index. When several rows share a
    ''' DisplayOrder, only the first one is found.
    ''' </summary>
    Public Function GetKeyforDisplayOrder(Index As Integer) As Integer
        Dim Itm As Integer
        Dim Rtn As Integer

        Rtn = -1
        For Each Itm In Keys
            If Me.Item(Itm).DisplayOrder = Index Then
                Rtn = Itm
                Exit For
            End If
        Next

        Return Rtn
    End Function

    ''' <summary>
    ''' Returns True when any row has this ProductID. Rows whose ProductID was NULL keep -1, so a
    ''' search for -1 matches them.
    ''' </summary>
    Public Function ContainsProductID(ProductID As Integer) As Boolean
        Dim Rtn As Boolean = False

        For Each R In Keys
            If Item(R).ProductID = ProductID Then
                Rtn = True
                Exit For
            End If
        Next

        Return Rtn
    End Function

End Class
