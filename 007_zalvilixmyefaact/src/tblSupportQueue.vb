' Loads support-queue rows into a private DataTable and exposes them as a dictionary of
' tblSupportQueueItem objects keyed by queueid. It follows the same two-pass pattern as Coupon:
' one reader fills the table, and a second run of the same command gives one row index per item.
' Unlike Coupon, the second command runs only when the first returned rows. NewItem and the Add
' overload let callers create rows in memory, and GetKey maps a 1-based position to a key. Load
' errors go to the public Exception field instead of being thrown.
Imports System.Data.SqlClient
<Serializable()>
Public Class tblSupportQueue
    Inherits Dictionary(Of Integer, tblSupportQueueItem)
    Public Exception As Exception = Nothing
    ''' <summary>
    ''' Shared by every item; after a load that found no rows it has no columns at all, which
    ''' NewItem relies on.
    ''' </summary>
    Private DT As New DataTable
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
    End Sub
    ''' <summary>
    ''' When the first pass finds no rows, the second command never runs, rdw stays Nothing, and the
    ''' dictionary stays empty.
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
                ' Each entry yields one parameter per command, since one parameter object cannot
                ' sit in two collections; values are coerced by declared type, and an
                ' unconvertible value ends the load.
                For i As Integer = 0 To Parms.Count - 1
                    parm1R = New SqlParameter()
                    With parm1R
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
            ' DT takes both rows and column layout from this first result.
            rdr = cmdR.ExecuteReader()
            If rdr.HasRows Then
                'create the datatable
                DT.Load(rdr)

                cmdW.CommandTimeout = 120
                cmdW.CommandText = CommandText
                cmdW.CommandType = CommandType
                rdw = cmdW.ExecuteReader()
                ' Starting at -1 makes the first row read index 0, matching DT's first row.
                Dim I As Object = -1
                'read the data and create the dictionary
                While rdw.Read
                    I += 1
                    Dim itm As New tblSupportQueueItem(DT, CInt(I))
                    ' A repeated queueid makes Add throw; the error lands in Exception and earlier
                    ' items stay.
                    Me.Add(itm.queueid, itm)
                End While
            End If
        Catch ex As Exception
            Exception = ex
        Finally
            ' Closes are isolated so a Nothing reader, such as rdw when no rows came back, cannot
            ' keep the connection open.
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
    ''' Deep copy via binary serialization; items in the copy share the copied table because the
    ''' formatter preserves references within the graph.
    ''' </summary>
    Public Function Clone() As tblSupportQueue
        Dim ms As New IO.MemoryStream
        Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        bf.Serialize(ms, Me)
        ms.Position = 0
        Return CType(bf.Deserialize(ms), tblSupportQueue)
    End Function

    Public ReadOnly Property GetDataTable
        Get
            Return DT
        End Get
    End Property
    ''' <summary>
    ''' Appends a default row to DT and returns an item for it without adding it to the dictionary;
    ''' set queueid, then call Add. Left at -1, a second new item added this way collides with the
    ''' first on key -1.
    ''' </summary>
    Public Function NewItem() As tblSupportQueueItem
        ' Columns are defined only while the table has no rows, on the premise that such a table
        ' has no columns yet.
        If DT.Rows.Count = 0 Then
            DT.Columns.Add(New DataColumn("queueid", GetType(Integer)))
            DT.Columns.Add(New DataColumn("released", GetType(Date)))
            DT.Columns.Add(New DataColumn("jobid", GetType(Integer)))
            DT.Columns.Add(New DataColumn("userlistid", GetType(String)))
            DT.Columns.Add(New DataColumn("otherinfo", GetType(Object)))
            DT.Columns.Add(New DataColumn("is_inhouse", GetType(Boolean)))
            DT.Columns.Add(New DataColumn("is_hosted", GetType(Boolean)))
            DT.Columns.Add(New DataColumn("customerid", GetType(Integer)))
        End If
        Dim R As DataRow = DT.NewRow()
        R.Item("queueid") = -1
        R.Item("released") = New Date(1990, 1, 1)
        R.Item("jobid") = -1
        R.Item("userlistid") = String.Empty
        R.Item("otherinfo") = Nothing
        R.Item("is_inhouse") = False
        R.Item("is_hosted") = False
        R.Item("customerid") = -1
        DT.Rows.Add(R)
        ' The new row is last, so its index is Count - 1: with four rows already present, the item
        ' points at index 4.
        Return New tblSupportQueueItem(DT, DT.Rows.Count - 1)
    End Function
    ''' <summary>
    ''' The key is read from queueid at this moment; changing queueid later does not move the entry.
    ''' </summary>
    Public Overloads Sub Add(ByRef Item As tblSupportQueueItem)
        MyBase.Add(Item.queueid, Item)
    End Sub
    ''' <summary>
    ''' Returns the key at a 1-based position in Keys enumeration order, or -1 when Index is below 1
    ''' or above Count. With keys 7, 12 and 30, GetKey(2) gives 12 and GetKey(0) gives -1.
    ''' </summary>
    Public Function GetKey(ByVal Index As Integer) As Integer
        Dim i As Integer = -1
        Dim c As Integer = 0
        For Each k As Integer In Me.Keys
            c += 1
            If c = Index Then
                i = k
                Exit For
            End If
        Next
        Return i
    End Function
End Class
