' Loads coupon records from the eFAACTSupport database into a dictionary keyed by CouponId. The
' constructor runs a SQL text query, copies each non-null column into a new clstblCoupon_row, and
' adds that row under its id. Errors are not thrown to the caller; they are stored in the
' Exception field, so callers must check it after construction.
#Region "System namespaces"
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Data.SqlClient
#End Region
#Region "zalvilix namespaces"
Imports zalvilix.sql
#End Region

Public Class clstblCoupon
    Inherits System.Collections.Generic.Dictionary(Of Integer, clstblCoupon_row)
    ''' <summary>
    ''' Stays Nothing when the load succeeds; otherwise it holds the error that stopped the load,
    ''' and any rows added before that error remain.
    ''' </summary>
    Public Exception As System.Exception = Nothing

    #Region "Constructors"

    ''' <summary>
    ''' Creates an empty collection without touching the database.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(Stmt As String, Optional LoadChildObjects As Boolean = True)
        Me.Exception = Nothing
        Dim _cn As SqlConnection = Nothing
        Dim _rows As SqlDataReader = Nothing
        Try
            _cn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Me.Exception)
            If Not _cn.State = ConnectionState.Open Then
                Throw New System.Exception("Can not connect to the database.")
            End If
            Dim _cmd As SqlCommand = _cn.CreateCommand()
            ' An empty Stmt loads the whole table. A custom statement must return every column
            ' read below, because GetOrdinal throws for a missing column.
            If Stmt.Length = 0 Then
                _cmd.CommandText = "SELECT * FROM tblCoupon"
            Else
                _cmd.CommandText = Stmt
            End If
            _cmd.CommandType = CommandType.Text
            _rows = _cmd.ExecuteReader
            _cmd = Nothing
            If _rows.HasRows Then
                Do While _rows.Read
                    Dim _row As New clstblCoupon_row(LoadChildObjects)
                    With _row
                        If Not _rows.IsDBNull(_rows.GetOrdinal("CouponId")) Then .CouponId = _rows(_rows.GetOrdinal("CouponId"))
                        If Not _rows.IsDBNull(_rows.GetOrdinal("CouponCode")) Then .CouponCode = _rows(_rows.GetOrdinal("CouponCode"))
                        If Not _rows.IsDBNull(_rows.GetOrdinal("ContactId")) Then .ContactId = _rows(_rows.GetOrdinal("ContactId"))
                        If Not _rows.IsDBNull(_rows.GetOrdinal("StartDate")) Then .StartDate = _rows(_rows.GetOrdinal("StartDate"))
                        If Not _rows.IsDBNull(_rows.GetOrdinal("EndDate")) Then .EndDate = _rows(_rows.GetOrdinal("EndDate"))
                        If Not _rows.IsDBNull(_rows.GetOrdinal("CreatedDate")) Then .CreatedDate = _rows(_rows.GetOrdinal("CreatedDate"))
                        If Not _rows.IsDBNull(_rows.GetOrdinal("CreatedBy")) Then .CreatedBy = _rows(_rows.GetOrdinal("CreatedBy"))
                        If Not _rows.IsDBNull(_rows.GetOrdinal("ModifiedDate")) Then .ModifiedDate = _rows(_rows.GetOrdinal("ModifiedDate"))
                        If Not _rows.IsDBNull(_rows.GetOrdinal("ModifiedBy")) Then .ModifiedBy = _rows(_rows.GetOrdinal("ModifiedBy"))
                        If Not _rows.IsDBNull(_rows.GetOrdinal("IncludeWebinar")) Then .IncludeWebinar = CInt(_rows(_rows.GetOrdinal("IncludeWebinar")))
                        If Not _rows.IsDBNull(_rows.GetOrdinal("WebinarEvents")) Then .WebinarEvents = _rows(_rows.GetOrdinal("WebinarEvents"))
                        .ResetDirty()
                    End With
                    ' A duplicate CouponId makes Add throw, which ends the loop with the earlier
                    ' rows kept.
                    Me.Add(_row.CouponId, _row)
                Loop
            End If
        Catch _ex As System.Exception
            Me.Exception = _ex
        Finally
            ' Each close has its own Try, so a failure closing the reader still lets the
            ' connection close. This also covers a reader that is Nothing because the query never
            ' ran.
            Try
                _rows.Close()
            Catch _ex2 As System.Exception
            End Try
            Try
                _cn.Close()
            Catch _ex2 As System.Exception
            End Try
        End Try
    End Sub

    #End Region

End Class
