' Loads coupon rows from the support database into a private DataTable and exposes them as a
' dictionary of CouponItem objects keyed by coupon id. The loading constructor runs the given
' command twice on one connection. The first reader fills the table, and the second is only
' stepped through so each CouponItem gets the row index it reads from. CouponItem holds no values
' of its own and reads and writes the shared table by column position, so serialization and Clone
' carry the table alongside the dictionary. Load failures are stored in the public Exception field
' rather than thrown.
Imports System.Data.SqlClient
<Serializable()>
Public Class Coupon
    Inherits Dictionary(Of Integer, CouponItem)
    ''' <summary>
    ''' Set by the loading constructor instead of throwing, so callers check it after construction;
    ''' GetObjectData does not write it, so a clone starts with it Nothing.
    ''' </summary>
    Public Exception As Exception = Nothing
    ''' <summary>
    ''' Backing store shared by every CouponItem here; items address it by row index, so rows must
    ''' not be removed or reordered while items are in use.
    ''' </summary>
    Private DT As New DataTable
    ''' <summary>
    ''' Used by Clone: the base call restores the key/item pairs, then the table is read back under
    ''' the same "DT" name GetObjectData wrote.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
        DT = CType(info.GetValue("DT", GetType(DataTable)), DataTable)
    End Sub
    ''' <summary>
    ''' Writes what the base dictionary serializes, plus the data table. The demand limits callers to those allowed
    ''' to use serialization formatters.
    ''' </summary>
    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)>
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
        info.AddValue("DT", DT)
    End Sub
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' With no rows the dictionary and table stay empty; on any failure the entries added so far
    ''' remain and Exception holds the error.
    ''' </summary>
    Public Sub New(ByVal CommandText As String, ByVal CommandType As CommandType, Optional ByRef Parms As zalvilix.sql.Parms = Nothing)
        MyBase.New()
        Exception = Nothing
        Dim cn As SqlConnection = Nothing
        Dim cmdR As SqlCommand = Nothing
        Dim rdr As SqlDataReader = Nothing
        Dim cmdW As SqlCommand = Nothing
        Dim rdw As SqlDataReader = Nothing
        Dim parm1R As SqlParameter = Nothing
        Dim parm1W As SqlParameter = Nothing
        Try

            ' Exception is handed to the connection helper; if the connection is not open and
            ' Exception is set, its message is folded into the thrown one, which the Catch stores
            ' back into Exception.
            cn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If cn.State <> ConnectionState.Open Then
                If Exception Is Nothing Then
                    Throw New Exception("Can not connect to the database.")
                Else
                    Throw New Exception("Can not connect to the database - " & Exception.Message)
                End If
            End If
            cmdR = cn.CreateCommand
            cmdW = cn.CreateCommand
            If Parms IsNot Nothing Then
                ' Two parameters are built per entry because one SqlParameter can belong to only
                ' one command's collection.
                For i As Integer = 0 To Parms.Count - 1
                    parm1R = New SqlParameter()
                    With parm1R
                        .ParameterName = Parms(i).Name
                        .SqlDbType = Parms(i).DataType
                        ' Each value is coerced to the .NET type of its declared SqlDbType, so a
                        ' value that cannot convert, such as "abc" for Int, throws and ends the
                        ' load. Types in the long Case list pass through unchanged; types in no
                        ' Case, such as Xml or Time, get no Value set.
                        Select Case Parms(i).DataType
                            Case SqlDbType.BigInt
                                .Value = CLng(Parms(i).Value)
                            Case SqlDbType.Int, SqlDbType.SmallInt
                                .Value = CInt(Parms(i).Value)
                            Case SqlDbType.Date, SqlDbType.DateTime, SqlDbType.DateTime2
                                .Value = CDate(Parms(i).Value)
                            Case SqlDbType.Money, SqlDbType.Decimal
                                .Value = CDec(Parms(i).Value)
                            Case SqlDbType.Float
                                .Value = CDbl(Parms(i).Value)
                            Case SqlDbType.Text, SqlDbType.NText, SqlDbType.VarChar, SqlDbType.NVarChar, SqlDbType.NChar, SqlDbType.Binary, SqlDbType.Timestamp, SqlDbType.Char, SqlDbType.Image, SqlDbType.Real, SqlDbType.SmallDateTime, SqlDbType.SmallMoney, SqlDbType.TinyInt, SqlDbType.UniqueIdentifier, SqlDbType.VarBinary
                                .Value = Parms(i).Value
                            Case SqlDbType.Bit : .Value = CBool(Parms(i).Value)
                        End Select
                    End With
                    cmdR.Parameters.Add(parm1R)


                    parm1W = New SqlParameter()
                    With parm1W
                        .ParameterName = Parms(i).Name
                        .SqlDbType = Parms(i).DataType
                        Select Case Parms(i).DataType
                            Case SqlDbType.BigInt
                                .Value = CLng(Parms(i).Value)
                            Case SqlDbType.Int, SqlDbType.SmallInt
                                .Value = CInt(Parms(i).Value)
                            Case SqlDbType.Date, SqlDbType.DateTime, SqlDbType.DateTime2
                                .Value = CDate(Parms(i).Value)
                            Case SqlDbType.Money, SqlDbType.Decimal
                                .Value = CDec(Parms(i).Value)
                            Case SqlDbType.Float
                                .Value = CDbl(Parms(i).Value)
                            Case SqlDbType.Text, SqlDbType.NText, SqlDbType.VarChar, SqlDbType.NVarChar, SqlDbType.NChar, SqlDbType.Binary, SqlDbType.Timestamp, SqlDbType.Char, SqlDbType.Image, SqlDbType.Real, SqlDbType.SmallDateTime, SqlDbType.SmallMoney, SqlDbType.TinyInt, SqlDbType.UniqueIdentifier, SqlDbType.VarBinary
                                .Value = Parms(i).Value
                            Case SqlDbType.Bit : .Value = CBool(Parms(i).Value)
                        End Select
                    End With
                    cmdW.Parameters.Add(parm1W)

                Next
            End If
            cmdR.CommandTimeout = 120
            cmdR.CommandText = CommandText
            cmdR.CommandType = CommandType
            ' First pass: DT takes both the rows and its column layout from this result.
            rdr = cmdR.ExecuteReader()
            If rdr.HasRows Then
                'create the datatable
                DT.Load(rdr)


            End If
            cmdW.CommandTimeout = 120
            cmdW.CommandText = CommandText
            cmdW.CommandType = CommandType
            ' Second pass only counts rows so each item's index matches DT; it runs even when the
            ' first pass found none.
            rdw = cmdW.ExecuteReader()
            If rdw.HasRows Then
                ' Starting at -1 makes the first Read give index 0; three rows yield items at rows
                ' 0, 1 and 2.
                Dim I As Object = -1
                'read the data and create the dictionary
                While rdw.Read


                    I += 1
                    Dim itm As New CouponItem(DT, CInt(I))
                    ' Keyed by column 0; a repeated id makes Add throw, ending the loop with
                    ' earlier items kept.
                    Me.Add(itm.CouponId, itm)
                End While
            End If
        Catch ex As Exception
            Exception = ex
        Finally
            ' Each close has its own Try so a reader still Nothing cannot stop the connection from
            ' closing last.
            Try
                rdr.Close()
            Catch ex As Exception
            End Try
            Try
                rdw.Close()
            Catch ex As Exception
            End Try
            Try
                cn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Only clears Exception; the dictionary, table and database are untouched.
    ''' </summary>
    Public Sub Insert()
        Exception = Nothing
    End Sub
    Public Sub Delete(ByVal CouponId As Integer)
        Exception = Nothing
    End Sub
    ''' <summary>
    ''' Deep copy through GetObjectData and the protected constructor; the formatter keeps shared
    ''' references within one graph, so cloned items point at the cloned table.
    ''' </summary>
    Public Function Clone() As Coupon
        Dim ms As New IO.MemoryStream
        Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        bf.Serialize(ms, Me)
        ms.Position = 0
        Return CType(bf.Deserialize(ms), Coupon)
    End Function

    ''' <summary>
    ''' Declared with no type, so callers receive the table as Object and must cast it.
    ''' </summary>
    Public ReadOnly Property GetDataTable
        Get
            Return DT
        End Get
    End Property
End Class
''' <summary>
''' A view of one row of a table owned by Coupon: it stores the table and a row index, never the
''' values, so property edits land directly in that shared row.
''' </summary>
<Serializable()>
Public Class CouponItem
    Public Exception As Exception = Nothing
    Private proParent As DataTable = Nothing
    ''' <summary>
    ''' Stays -1 for items made with New(), which also have no table, so their properties cannot be
    ''' read.
    ''' </summary>
    Private proRowIndex As Integer = -1
    Public Sub New()
        Exception = Nothing
    End Sub
    Public Sub New(ByRef Parent As DataTable, ByVal RowIndex As Integer)
        Exception = Nothing
        proParent = Parent
        proRowIndex = RowIndex
    End Sub
    ''' <summary>
    ''' Columns are read by position 0 to 10, so the query must return them in this order; a DBNull
    ''' in any column makes the conversion throw.
    ''' </summary>
    Public Property CouponId As Integer
        Get
            Return CInt(proParent.Rows(proRowIndex).Item(0))
        End Get
        Set(value As Integer)
            proParent.Rows(proRowIndex).Item(0) = value
        End Set
    End Property
    Public Property CouponCode As String
        Get
            Return CStr(proParent.Rows(proRowIndex).Item(1))
        End Get
        Set(value As String)
            proParent.Rows(proRowIndex).Item(1) = value
        End Set
    End Property
    Public Property ContactId As Integer
        Get
            Return CInt(proParent.Rows(proRowIndex).Item(2))
        End Get
        Set(value As Integer)
            proParent.Rows(proRowIndex).Item(2) = value
        End Set
    End Property
    Public Property StartDate As Date
        Get
            Return CDate(proParent.Rows(proRowIndex).Item(3))
        End Get
        Set(value As Date)
            proParent.Rows(proRowIndex).Item(3) = value
        End Set
    End Property
    Public Property EndDate As Date
        Get
            Return CDate(proParent.Rows(proRowIndex).Item(4))
        End Get
        Set(value As Date)
            proParent.Rows(proRowIndex).Item(4) = value
        End Set
    End Property
    Public Property CreatedDate As Date
        Get
            Return CDate(proParent.Rows(proRowIndex).Item(5))
        End Get
        Set(value As Date)
            proParent.Rows(proRowIndex).Item(5) = value
        End Set
    End Property
    Public Property CreatedBy As Integer
        Get
            Return CInt(proParent.Rows(proRowIndex).Item(6))
        End Get
        Set(value As Integer)
            proParent.Rows(proRowIndex).Item(6) = value
        End Set
    End Property
    Public Property ModifiedDate As Date
        Get
            Return CDate(proParent.Rows(proRowIndex).Item(7))
        End Get
        Set(value As Date)
            proParent.Rows(proRowIndex).Item(7) = value
        End Set
    End Property
    Public Property ModifiedBy As Integer
        Get
            Return CInt(proParent.Rows(proRowIndex).Item(8))
        End Get
        Set(value As Integer)
            proParent.Rows(proRowIndex).Item(8) = value
        End Set
    End Property
    Public Property IncludeWebinar As Boolean
        Get
            Return CBool(proParent.Rows(proRowIndex).Item(9))
        End Get
        Set(value As Boolean)
            proParent.Rows(proRowIndex).Item(9) = value
        End Set
    End Property
    Public Property WebinarEvents As String
        Get
            Return CStr(proParent.Rows(proRowIndex).Item(10))
        End Get
        Set(value As String)
            proParent.Rows(proRowIndex).Item(10) = value
        End Set
    End Property
    ''' <summary>
    ''' Marks the row's edits as accepted in the table only; nothing is written to the database, and
    ''' any error goes to Exception.
    ''' </summary>
    Public Sub Update()
        Exception = Nothing
        Try
            proParent.Rows(proRowIndex).AcceptChanges()
        Catch ex As Exception
            Exception = ex
        End Try
    End Sub
End Class
