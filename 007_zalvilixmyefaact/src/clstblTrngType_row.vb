' Holds one training type with its display settings and writes the editable display fields back
' through the efs_UPDtblTrngType stored procedure. Setting ProductID also rebuilds tblEventType
' from a query on that product's event links. Update reads only the private fields and reports any
' failure through the Exception field, which it clears at the start of each call.
Imports System.Data.SqlClient
Public Class clstblTrngType_row
    Public Exception As Exception = Nothing
    ''' <summary>
    ''' Stays Nothing until ProductID is first set, and is replaced on each later set.
    ''' </summary>
    Public tblEventType As clstblEventType
    Private proTrngTypeId As Integer = -1
    ''' <summary>
    ''' The -1 defaults mark numeric values that a NULL column left unset.
    ''' </summary>
    Private proTrngTime As Double = -1.0
    Private proMaxStudents As Integer = -1
    Private proValidFor_x_Days As Integer = -1
    Private proProductID As Integer = -1
    Private proTitle As String = String.Empty
    Private proDefaultPrice As Double = 0.0
    Private proDescription As String = String.Empty
    Private proShowOnTrng As Boolean = False
    ''' <summary>
    ''' This default doubles as a marker: Update sends NULL whenever the URL still equals it,
    ''' ignoring case.
    ''' </summary>
    Private proWebImageUrl As String = "images/training/"
    Private proDisplayOrder As Integer = 0
    Private proBackgroundColor As Integer = -1
    Private proAgendaLinkText As String = String.Empty
    Private proAgendaLinkUrl As String = String.Empty

    Public Property TrngTypeId As Integer
        Get
            Return proTrngTypeId
        End Get
        Set(value As Integer)
            proTrngTypeId = value
        End Set
    End Property

    Public Property TrngTime As Double
        Get
            Return proTrngTime
        End Get
        Set(value As Double)
            proTrngTime = value
        End Set
    End Property

    Public Property MaxStudents As Integer
        Get
            Return proMaxStudents
        End Get
        Set(value As Integer)
            proMaxStudents = value
        End Set
    End Property


    Public Property ValidFor_x_Days As Integer
        Get
            Return proValidFor_x_Days
        End Get
        Set(value As Integer)
            proValidFor_x_Days = value
        End Set
    End Property

    ''' <summary>
    ''' Every set builds a fresh clstblEventType, even when the value has not changed.
    ''' </summary>
    Public Property ProductID As Integer
        Get
            Return proProductID
        End Get
        Set(value As Integer)
            proProductID = value
            ' ProductID is an Integer, so the concatenated text holds only digits or a minus sign;
            ' ProductID 12 yields the filter (tblProductEvent.ProductID = 12).
            tblEventType = New clstblEventType("SELECT tblEventType.* FROM tblEventType INNER JOIN " _
                                               & "tblProductEvent ON tblEventType.EventTypeId = tblProductEvent.EventTypeId WHERE " _
                                               & "(tblProductEvent.ProductID = " & proProductID & ")")
        End Set
    End Property

    Public Property Title As String
        Get
            Return proTitle
        End Get
        Set(value As String)
            proTitle = value
        End Set
    End Property

    Public Property Description As String
        Get
            Return proDescription
        End Get
        Set(value As String)
            proDescription = value
        End Set
    End Property

    Public Property ShowOnTrng() As Boolean
        Get
            Return proShowOnTrng
        End Get
        Set(value As Boolean)
            proShowOnTrng = value
        End Set
    End Property

    Public Property WebImageUrl() As String
        Get
            Return proWebImageUrl
        End Get
        Set(value As String)
            proWebImageUrl = value
        End Set
    End Property
    Public Property DisplayOrder() As Integer
        Get
            Return proDisplayOrder
        End Get
        Set(value As Integer)
            proDisplayOrder = value
        End Set
    End Property

    Public Property BackgroundColor() As Integer
        Get
            Return proBackgroundColor
        End Get
        Set(value As Integer)
            proBackgroundColor = value
        End Set
    End Property

    Public Property AgendaLinkText() As String
        Get
            Return proAgendaLinkText
        End Get
        Set(value As String)
            proAgendaLinkText = value
        End Set
    End Property

    Public Property AgendaLinkUrl() As String
        Get
            Return proAgendaLinkUrl
        End Get
        Set(value As String)
            proAgendaLinkUrl = value
        End Set
    End Property

    Public Property DefaultPrice As Double
        Get
            Return proDefaultPrice
        End Get
        Set(value As Double)
            proDefaultPrice = value
        End Set
    End Property

    ''' <summary>
    ''' Sends TrngTypeId with ShowOnTrng, WebImageUrl, DisplayOrder, BackgroundColor,
    ''' AgendaLinkText, AgendaLinkUrl and DefaultPrice. TrngTime, MaxStudents, ValidFor_x_Days,
    ''' ProductID, Title and Description are never passed, so this method does not write changes to
    ''' them.
    ''' </summary>
    Public Sub Update()
        Dim SQLDBConn As SqlConnection = Nothing
        Dim Prm As SqlParameter
        ' Cleared so that a caller checking Exception after this call does not see an error left
        ' by an earlier call.
        Exception = Nothing

        Try
            SQLDBConn = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            ' A connection that did not open is turned into an exception, so it lands in the
            ' Exception field like any other failure.
            If SQLDBConn.State <> ConnectionState.Open Then Throw New Exception("Can't connect to the database...")
            With SQLDBConn.CreateCommand
                Prm = New SqlParameter
                Prm.ParameterName = "TrngTypeId"
                Prm.SqlDbType = SqlDbType.Int
                Prm.SqlValue = proTrngTypeId
                .Parameters.Add(Prm)

                Prm = New SqlParameter
                Prm.ParameterName = "ShowOnTrng"
                Prm.SqlDbType = SqlDbType.Bit
                Prm.SqlValue = proShowOnTrng
                .Parameters.Add(Prm)

                Prm = New SqlParameter
                With Prm
                    .ParameterName = "WebImageUrl"
                    .SqlDbType = SqlDbType.VarChar
                    ' The comparison is in lower case, so "Images/Training/" is also sent as NULL.
                    ' A row loaded with a NULL URL keeps the default and is written back as NULL.
                    If proWebImageUrl.ToLower = "images/training/" Then
                        .SqlValue = DBNull.Value
                    Else
                        .SqlValue = proWebImageUrl
                    End If

                End With
                .Parameters.Add(Prm)

                Prm = New SqlParameter
                Prm.ParameterName = "DisplayOrder"
                Prm.SqlDbType = SqlDbType.Int
                Prm.SqlValue = proDisplayOrder
                .Parameters.Add(Prm)

                Prm = New SqlParameter
                Prm.ParameterName = "BackgroundColor"
                Prm.SqlDbType = SqlDbType.Int
                Prm.SqlValue = proBackgroundColor
                .Parameters.Add(Prm)

                Prm = New SqlParameter
                With Prm
                    .ParameterName = "AgendaLinkText"
                    .SqlDbType = SqlDbType.NVarChar
                    ' An empty link text is sent as NULL rather than an empty string; the link URL
                    ' below follows the same rule.
                    If proAgendaLinkText.Length > 0 Then
                        .SqlValue = proAgendaLinkText
                    Else
                        .SqlValue = DBNull.Value
                    End If
                End With
                .Parameters.Add(Prm)

                Prm = New SqlParameter
                With Prm
                    .ParameterName = "AgendaLinkUrl"
                    .SqlDbType = SqlDbType.NVarChar
                    If proAgendaLinkUrl.Length > 0 Then
                        .SqlValue = proAgendaLinkUrl
                    Else
                        .SqlValue = DBNull.Value
                    End If
                End With
                .Parameters.Add(Prm)

                Prm = New SqlParameter
                Prm.ParameterName = "DefaultPrice"
                ' The Double price is passed as the SQL Money type.
                Prm.SqlDbType = SqlDbType.Money
                Prm.SqlValue = proDefaultPrice
                .Parameters.Add(Prm)

                .CommandTimeout = 120
                .CommandText = "efs_UPDtblTrngType"
                .CommandType = CommandType.StoredProcedure
                .ExecuteNonQuery()

            End With

        Catch ex As Exception
            Exception = ex
        Finally
            ' SQLDBConn is Nothing when the connection helper itself failed, so the close is
            ' wrapped to swallow that error.
            Try
                SQLDBConn.Close()
            Catch ex As Exception

            End Try
        End Try
    End Sub


End Class
