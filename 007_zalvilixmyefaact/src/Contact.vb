' Loads contact records and their related rows from SQL Server into dictionaries keyed by ID. Each
' item is a thin view over one row of a shared DataTable, not a copy of its values. The loading
' constructor runs the same command twice: the first reader fills the table, and the second only
' advances row by row so that each item gets its row's index. Property reads and writes go
' straight to that row, so items match their rows only while the table keeps its row order. Load
' and update failures are stored in each object's Exception field instead of being thrown.
Imports System.Data.SqlClient
Imports SqlParameter = System.Data.SqlClient.SqlParameter
Imports zalvilix.sql
<Serializable>
Public Class Contact
    Inherits Dictionary(Of Integer, ContactItem)
    ''' <summary>
    ''' Cleared at the start of a load and set to the caught exception if the load fails. The
    ''' loading constructor does not throw, so callers must check this field after construction.
    ''' </summary>
    Public Exception As Exception = Nothing
    ''' <summary>
    ''' Holds every row the load returned. Each ContactItem keeps a reference to this table plus a
    ''' row index, so the table is the only store of contact values, and it is serialized alongside
    ''' the dictionary entries.
    ''' </summary>
    Private DT As New DataTable
    ''' <summary>
    ''' Deserialization constructor, reached through Clone. The base restores the dictionary
    ''' entries, then the table is read back under the same "DT" key that GetObjectData writes. The
    ''' formatter keeps object identity within one graph, so restored items point at this restored
    ''' table.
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
    ''' <summary>
    ''' Creates an empty collection without touching the database.
    ''' </summary>
    Sub New()
    End Sub
    ''' <summary>
    ''' Runs CommandText (a query or a stored procedure name, according to CommandType) with the
    ''' given parameters. It loads the result into DT and adds one ContactItem per row, keyed by
    ''' ContactID. Parms may be Nothing for a command without parameters. Child objects are not
    ''' fetched here; call LoadChildObjects on an item for that.
    ''' </summary>
    Sub New(ByVal CommandText As String, ByVal CommandType As System.Data.CommandType, Optional ByRef Parms As zalvilix.sql.Parms = Nothing)
        'We can always make a copy of the code that we use to loadobjecsts as a new sub which we can then call from other subs, but, it seems a lot more readable to just repeat those lines d-if needed, which I currently think it is not.
        Exception = Nothing
        Dim Conn As SqlConnection = Nothing
        Dim cmd1 As SqlCommand = Nothing,
            DR1 As SqlDataReader = Nothing
        Dim cmd2 As SqlCommand = Nothing,
            DR2 As SqlDataReader = Nothing,
            Parm As SqlClient.SqlParameter = Nothing,
            Parm2 As SqlClient.SqlParameter = Nothing
        Try
            ' Exception is handed to the connection helper. If it is not Nothing afterwards, its
            ' message is appended to the error thrown below.
            Conn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            ' A connection that is not open becomes an exception so the Catch records it. If Conn
            ' comes back Nothing, reading State throws and is recorded the same way.
            If Conn.State <> ConnectionState.Open Then
                If Exception Is Nothing Then Throw New Exception("Can not connect to the database.") Else Throw New Exception("Can not connect to the database - " & Exception.Message)
            End If
            'Get DataTable CommandText
            cmd1 = Conn.CreateCommand
            ' Two commands are needed because the text is executed twice, once per reader. An
            ' SqlParameter can belong to only one command's collection, which is why every
            ' parameter is built twice below.
            cmd2 = Conn.CreateCommand
            If Parms IsNot Nothing Then
                ' Each Value is converted with the VB conversion matching its declared SqlDbType;
                ' for example, DataType Int with Value "42" becomes the Integer 42 via CInt. A
                ' value that cannot convert, such as "abc" for Int, throws and ends the load
                ' through the Catch. Types absent from both Case lists, such as Time or Xml, get
                ' no Value.
                For I As Integer = 0 To Parms.Count - 1
                    Parm = New SqlParameter
                    With Parm
                        .ParameterName = Parms(I).Name
                        .SqlDbType = Parms(I).DataType
                        Select Case Parms(I).DataType
                            Case SqlDbType.BigInt : .Value = CLng(Parms(I).Value)
                            Case SqlDbType.Int, SqlDbType.SmallInt : .Value = CInt(Parms(I).Value)
                            Case SqlDbType.Bit : .Value = CBool(Parms(I).Value)
                            Case SqlDbType.Date, SqlDbType.DateTime, SqlDbType.DateTime2 : .Value = CDate(Parms(I).Value)
                            Case SqlDbType.Decimal, SqlDbType.Money : .Value = CDec(Parms(I).Value)
                            Case SqlDbType.Float : .Value = CDbl(Parms(I).Value)
                            ' These types pass the caller's value through unchanged, so it must
                            ' already be in a form the provider accepts for that type.
                            Case SqlDbType.NChar, SqlDbType.NText, SqlDbType.NVarChar, SqlDbType.Text, SqlDbType.VarChar, SqlDbType.Binary, SqlDbType.Char, SqlDbType.Image, SqlDbType.Real, SqlDbType.UniqueIdentifier, SqlDbType.SmallDateTime, SqlDbType.SmallMoney, SqlDbType.Timestamp, SqlDbType.TinyInt, SqlDbType.VarBinary : .Value = Parms(I).Value
                        End Select
                    End With
                    cmd1.Parameters.Add(Parm)

                    Parm2 = New SqlClient.SqlParameter
                    With Parm2
                        .ParameterName = Parms(I).Name
                        .SqlDbType = Parms(I).DataType
                        Select Case Parms(I).DataType
                            Case SqlDbType.BigInt : .Value = CLng(Parms(I).Value)
                            Case SqlDbType.Int, SqlDbType.SmallInt : .Value = CInt(Parms(I).Value)
                            Case SqlDbType.Bit : .Value = CBool(Parms(I).Value)
                            Case SqlDbType.Date, SqlDbType.DateTime, SqlDbType.DateTime2 : .Value = CDate(Parms(I).Value)
                            Case SqlDbType.Decimal, SqlDbType.Money : .Value = CDec(Parms(I).Value)
                            Case SqlDbType.Float : .Value = CDbl(Parms(I).Value)
                            Case SqlDbType.NChar, SqlDbType.NText, SqlDbType.NVarChar, SqlDbType.Text, SqlDbType.VarChar, SqlDbType.Binary, SqlDbType.Char, SqlDbType.Image, SqlDbType.Real, SqlDbType.UniqueIdentifier, SqlDbType.SmallDateTime, SqlDbType.SmallMoney, SqlDbType.Timestamp, SqlDbType.TinyInt, SqlDbType.VarBinary : .Value = Parms(I).Value
                        End Select
                    End With
                    cmd2.Parameters.Add(Parm2)
                Next
            End If

            ' Each of the two executions may run for up to 120 seconds before the provider raises
            ' a timeout.
            cmd1.CommandTimeout = 120
            cmd1.CommandText = CommandText
            cmd1.CommandType = CommandType
            DR1 = cmd1.ExecuteReader
            ' With no rows, Load is skipped and DT keeps no columns, so GetDataTable then returns
            ' a table without a schema.
            If DR1.HasRows Then DT.Load(DR1)

            'Get DataRows
            cmd2.CommandTimeout = 120
            cmd2.CommandText = CommandText
            cmd2.CommandType = CommandType
            ' The second reader's field values are never read; it only drives the loop below. This
            ' gives one item per row index, and it assumes both executions return the same rows in
            ' the same order.
            DR2 = cmd2.ExecuteReader()
            If DR2.HasRows Then
                Dim I As Object = -1
                While DR2.Read
                    I += 1
                    ' LoadChildObjects is False, so no per-contact queries run during the bulk
                    ' load.
                    Dim Item As New ContactItem(DT, I, False)
                    ' The key is the ContactID read from column 0 of that row. A repeated ID makes
                    ' Add throw, which stops adding items, although DT already holds every row.
                    Add(Item.ContactID, Item)
                End While
            End If
        Catch ex As Exception
            ' Work done before the failure is kept: rows already in DT and items already added
            ' stay in place.
            Exception = ex
        Finally
            ' Each close has its own Try, so a reader that is still Nothing after an early
            ' failure, or a close that fails, does not skip the remaining closes.
            Try : DR1.Close() : Catch ex As Exception : End Try
            Try : DR2.Close() : Catch ex As Exception : End Try
            Try : Conn.Close() : Catch ex As Exception : End Try
        End Try
    End Sub

    Public Sub Insert()
        Exception = Nothing
    End Sub

    Public Sub Delete(ByVal ContactID As Integer)
        Exception = Nothing
    End Sub

    ''' <summary>
    ''' Deep copy made by serializing to memory and reading the result back. The dictionary, its
    ''' items and DT travel in one graph, so the copy's items point at the copy's table rather than
    ''' the original.
    ''' </summary>
    Public Function Clone() As Contact
        Dim ms As New IO.MemoryStream
        Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        bf.Serialize(ms, Me)
        ' Deserialize reads from the current position, which sits at the end of the stream after
        ' Serialize, so the stream must be rewound first.
        ms.Position = 0
        Dim O As Contact = bf.Deserialize(ms)
        Return O
    End Function
    ''' <summary>
    ''' Returns the live table, not a copy, so edits made through it change what every item reports.
    ''' The property has no declared type, so callers receive Object.
    ''' </summary>
    Public ReadOnly Property GetDataTable()
        Get
            Return DT
        End Get
    End Property
End Class
''' <summary>
''' View of one contact row. It stores the parent table and a row index, and each property reads or
''' writes that row by column position: 0 ContactID, 1 Email, 2 Name, and so on up to 18
''' HelpDeskAlias. The column order of the command's result therefore defines the mapping.
''' </summary>
<Serializable>
Public Class ContactItem
    Public Exception As Exception = Nothing
    ''' <summary>
    ''' Stays Nothing until LoadChildObjects runs or the item is built with LoadChildObjects set to
    ''' True, as is the next field.
    ''' </summary>
    Public tblContactSecurableItems As ContactSecurableItems = Nothing
    Public tblCoupon As Coupon = Nothing

    Private proParent As DataTable = Nothing
    ''' <summary>
    ''' -1 means the item is not bound to a row. Any property access on an item made with the
    ''' parameterless constructor throws, because its table is Nothing.
    ''' </summary>
    Private proRowIndex As Integer = -1
    Sub New()
        tblContactSecurableItems = Nothing
        tblCoupon = Nothing
        proParent = Nothing
        proRowIndex = -1
    End Sub
    ''' <summary>
    ''' With LoadChildObjects True, two extra database queries run for this item. A failure in
    ''' either is stored in Exception, and the item can still be used for its row.
    ''' </summary>
    Sub New(ByRef Parent As DataTable, ByVal RowIndex As Integer, Optional ByVal LoadChildObjects As Boolean = False)
        tblContactSecurableItems = Nothing
        tblCoupon = Nothing
        proParent = Nothing
        proRowIndex = -1
        Exception = Nothing
        proParent = Parent
        proRowIndex = RowIndex
        Try
            If LoadChildObjects Then
                tblContactSecurableItems = GetContactSecurableItems()
                tblCoupon = GetCoupon()
            End If
        Catch ex As Exception
            Exception = ex
        End Try
    End Sub
    ''' <summary>
    ''' Unlike the constructor path, this method lets exceptions propagate and leaves Exception
    ''' untouched. If the first call throws, tblCoupon is not assigned.
    ''' </summary>
    Public Sub LoadChildObjects()
        tblContactSecurableItems = GetContactSecurableItems()
        tblCoupon = GetCoupon()
    End Sub
    ''' <summary>
    ''' Getters return the cell as Object, converted implicitly to the declared type. A DBNull in a
    ''' column read without an IsNull check, as here, makes that conversion throw. Setters change
    ''' only the in-memory row and write nothing to the database.
    ''' </summary>
    Public Property ContactID() As Integer
        Get
            Return proParent.Rows(proRowIndex)(0)
        End Get
        Set(ByVal value As Integer)
            proParent.Rows(proRowIndex)(0) = value
        End Set
    End Property

    Public Property Email() As String
        Get
            Return proParent.Rows(proRowIndex)(1)
        End Get
        Set(ByVal value As String)
            proParent.Rows(proRowIndex)(1) = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return proParent.Rows(proRowIndex)(2)
        End Get
        Set(ByVal value As String)
            proParent.Rows(proRowIndex)(2) = value
        End Set
    End Property

    Public Property Office() As String
        Get
            Return proParent.Rows(proRowIndex)(3)
        End Get
        Set(ByVal value As String)
            proParent.Rows(proRowIndex)(3) = value
        End Set
    End Property

    Public Property Cell() As String
        Get
            ' NULL reads as an empty string. Assigning "" stores an empty string rather than NULL,
            ' so a read-then-write round trip changes the stored value.
            If Me.proParent.Rows(proRowIndex).IsNull(4) Then Return "" Else Return proParent.Rows(proRowIndex)(4)
        End Get
        Set(ByVal value As String)
            proParent.Rows(proRowIndex)(4) = value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return proParent.Rows(proRowIndex)(5)
        End Get
        Set(ByVal value As String)
            proParent.Rows(proRowIndex)(5) = value
        End Set
    End Property

    Public Property HintQuestionID() As Integer
        Get
            ' NULL reads as -1. Setting -1 stores the number -1, not NULL.
            If Me.proParent.Rows(proRowIndex).IsNull(6) Then Return -1 Else Return proParent.Rows(proRowIndex)(6)
        End Get
        Set(ByVal value As Integer)
            proParent.Rows(proRowIndex)(6) = value
        End Set
    End Property

    Public Property HintAnswer() As String
        Get
            If Me.proParent.Rows(proRowIndex).IsNull(7) Then Return "" Else Return proParent.Rows(proRowIndex)(7)
        End Get
        Set(ByVal value As String)
            proParent.Rows(proRowIndex)(7) = value
        End Set
    End Property

    Public Property IsPrimary() As Boolean
        Get
            Return proParent.Rows(proRowIndex)(8)
        End Get
        Set(ByVal value As Boolean)
            proParent.Rows(proRowIndex)(8) = value
        End Set
    End Property

    Public Property CreateDate() As Date
        Get
            Return proParent.Rows(proRowIndex)(9)
        End Get
        Set(ByVal value As Date)
            proParent.Rows(proRowIndex)(9) = value
        End Set
    End Property

    Public Property ModifiedDate() As Date
        Get
            Return proParent.Rows(proRowIndex)(10)
        End Get
        Set(ByVal value As Date)
            proParent.Rows(proRowIndex)(10) = value
        End Set
    End Property

    Public Property IsInstructor() As Boolean
        Get
            Return proParent.Rows(proRowIndex)(11)
        End Get
        Set(ByVal value As Boolean)
            proParent.Rows(proRowIndex)(11) = value
        End Set
    End Property

    Public Property IsCorpAdmin() As Boolean
        Get
            Return proParent.Rows(proRowIndex)(12)
        End Get
        Set(ByVal value As Boolean)
            proParent.Rows(proRowIndex)(12) = value
        End Set
    End Property

    Public Property DenyAllExceptFilePortal() As Boolean
        Get
            Return proParent.Rows(proRowIndex)(13)
        End Get
        Set(ByVal value As Boolean)
            proParent.Rows(proRowIndex)(13) = value
        End Set
    End Property
    Public Property eFGCLogin() As String
        Get
            If Me.proParent.Rows(proRowIndex).IsNull(14) Then Return "" Else Return proParent.Rows(proRowIndex)(14)
        End Get
        Set(ByVal value As String)
            proParent.Rows(proRowIndex)(14) = value
        End Set
    End Property

    Public Property IsHelpDesk() As Boolean
        Get
            Return proParent.Rows(proRowIndex)(15)
        End Get
        Set(ByVal value As Boolean)
            proParent.Rows(proRowIndex)(15) = value
        End Set
    End Property

    Public Property IsZalvilixEmployee() As Boolean
        Get
            Return proParent.Rows(proRowIndex)(16)
        End Get
        Set(ByVal value As Boolean)
            proParent.Rows(proRowIndex)(16) = value
        End Set
    End Property

    Public Property IsHelpDeskAdmin() As String
        Get
            Return proParent.Rows(proRowIndex)(17)
        End Get
        Set(ByVal value As String)
            proParent.Rows(proRowIndex)(17) = value
        End Set
    End Property

    Public Property HelpDeskAlias() As String
        Get
            If Me.proParent.Rows(proRowIndex).IsNull(18) Then Return "" Else Return proParent.Rows(proRowIndex)(18)
        End Get
        Set(ByVal value As String)
            proParent.Rows(proRowIndex)(18) = value
        End Set
    End Property

    ''' <summary>
    ''' Accepts the row's pending edits in the DataTable, so its RowState becomes Unchanged and its
    ''' original values are discarded. No database command is issued.
    ''' </summary>
    Public Sub Update()
        Exception = Nothing
        Try : proParent.Rows(proRowIndex).AcceptChanges() : Catch ex As Exception : Exception = ex : End Try
    End Sub

    ''' <summary>
    ''' Builds one Int parameter from this row's ContactID and runs the stored procedure through the
    ''' ContactSecurableItems loading constructor, which opens its own connection. Calling this for
    ''' every item in a large Contact costs one round trip per contact.
    ''' </summary>
    Public Function GetContactSecurableItems() As ContactSecurableItems
        Dim Parms As New zalvilix.sql.Parms
        Dim P As zalvilix.sql.Parm

        P = New zalvilix.sql.Parm
        With P
            .Name = "ContactID"
            .DataType = System.Data.SqlDbType.Int
            .Value = Me.ContactID
        End With : Parms.Add(P)

        Dim ContactSecurableItems As New ContactSecurableItems("GETtblContactSecurableItems", CommandType.StoredProcedure, Parms)
        Return ContactSecurableItems
    End Function
    ''' <summary>
    ''' Same pattern as GetContactSecurableItems: a single ContactID Int parameter is passed with
    ''' the stored procedure name to the Coupon constructor.
    ''' </summary>
    Public Function GetCoupon() As Coupon
        Dim Parms As New zalvilix.sql.Parms
        Dim P As zalvilix.sql.Parm

        P = New zalvilix.sql.Parm
        With P
            .Name = "ContactID"
            .DataType = System.Data.SqlDbType.Int
            .Value = Me.ContactID
        End With : Parms.Add(P)

        Dim Coupon As New Coupon("GETtblCoupon", CommandType.StoredProcedure, Parms)
        Return Coupon
    End Function
End Class
''' <summary>
''' Uses the same load-and-index scheme as Contact, applied to rows that pair a contact with an
''' item. The dictionary is keyed by ItemID from column 1, so a repeated ItemID in one result makes
''' Add throw and stops adding items.
''' </summary>
<Serializable>
Public Class ContactSecurableItems
    Inherits Dictionary(Of Integer, ContactSecurableItemsItem)
    Public Exception As Exception = Nothing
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
    Sub New()
    End Sub
    Sub New(ByVal CommandText As String, ByVal CommandType As System.Data.CommandType, Optional ByRef Parms As zalvilix.sql.Parms = Nothing)
        'We can always make a copy of the code that we use to loadobjecsts as a new sub which we can then call from other subs, but, it seems a lot more readable to just repeat those lines d-if needed, which I currently think it is not.
        Exception = Nothing
        Dim Conn As SqlConnection = Nothing
        Dim cmd1 As SqlCommand = Nothing,
            DR1 As SqlDataReader = Nothing
        Dim cmd2 As SqlCommand = Nothing,
            DR2 As SqlDataReader = Nothing,
            Parm As SqlClient.SqlParameter = Nothing,
            Parm2 As SqlClient.SqlParameter = Nothing
        Try
            Conn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If Conn.State <> ConnectionState.Open Then
                If Exception Is Nothing Then Throw New Exception("Can not connect to the database.") Else Throw New Exception("Can not connect to the database - " & Exception.Message)
            End If
            'Get DataTable CommandText
            cmd1 = Conn.CreateCommand
            cmd2 = Conn.CreateCommand
            If Parms IsNot Nothing Then
                For I As Integer = 0 To Parms.Count - 1
                    Parm = New SqlParameter
                    With Parm
                        .ParameterName = Parms(I).Name
                        .SqlDbType = Parms(I).DataType
                        Select Case Parms(I).DataType
                            Case SqlDbType.BigInt : .Value = CLng(Parms(I).Value)
                            Case SqlDbType.Int, SqlDbType.SmallInt : .Value = CInt(Parms(I).Value)
                            Case SqlDbType.Bit : .Value = CBool(Parms(I).Value)
                            Case SqlDbType.Date, SqlDbType.DateTime, SqlDbType.DateTime2 : .Value = CDate(Parms(I).Value)
                            Case SqlDbType.Decimal, SqlDbType.Money : .Value = CDec(Parms(I).Value)
                            Case SqlDbType.Float : .Value = CDbl(Parms(I).Value)
                            Case SqlDbType.NChar, SqlDbType.NText, SqlDbType.NVarChar, SqlDbType.Text, SqlDbType.VarChar, SqlDbType.Binary, SqlDbType.Char, SqlDbType.Image, SqlDbType.Real, SqlDbType.UniqueIdentifier, SqlDbType.SmallDateTime, SqlDbType.SmallMoney, SqlDbType.Timestamp, SqlDbType.TinyInt, SqlDbType.VarBinary : .Value = Parms(I).Value
                        End Select
                    End With
                    cmd1.Parameters.Add(Parm)

                    Parm2 = New SqlClient.SqlParameter
                    With Parm2
                        .ParameterName = Parms(I).Name
                        .SqlDbType = Parms(I).DataType
                        Select Case Parms(I).DataType
                            Case SqlDbType.BigInt : .Value = CLng(Parms(I).Value)
                            Case SqlDbType.Int, SqlDbType.SmallInt : .Value = CInt(Parms(I).Value)
                            Case SqlDbType.Bit : .Value = CBool(Parms(I).Value)
                            Case SqlDbType.Date, SqlDbType.DateTime, SqlDbType.DateTime2 : .Value = CDate(Parms(I).Value)
                            Case SqlDbType.Decimal, SqlDbType.Money : .Value = CDec(Parms(I).Value)
                            Case SqlDbType.Float : .Value = CDbl(Parms(I).Value)
                            Case SqlDbType.NChar, SqlDbType.NText, SqlDbType.NVarChar, SqlDbType.Text, SqlDbType.VarChar, SqlDbType.Binary, SqlDbType.Char, SqlDbType.Image, SqlDbType.Real, SqlDbType.UniqueIdentifier, SqlDbType.SmallDateTime, SqlDbType.SmallMoney, SqlDbType.Timestamp, SqlDbType.TinyInt, SqlDbType.VarBinary : .Value = Parms(I).Value
                        End Select
                    End With
                    cmd2.Parameters.Add(Parm2)
                Next
            End If

            cmd1.CommandTimeout = 120
            cmd1.CommandText = CommandText
            cmd1.CommandType = CommandType
            DR1 = cmd1.ExecuteReader
            If DR1.HasRows Then DT.Load(DR1)

            'Get DataRows
            cmd2.CommandTimeout = 120
            cmd2.CommandText = CommandText
            cmd2.CommandType = CommandType
            DR2 = cmd2.ExecuteReader()
            If DR2.HasRows Then
                Dim I As Object = -1
                While DR2.Read
                    I += 1
                    ' As in Contact, items get row indexes counting up from 0 in DT's row order.
                    Dim Item As New ContactSecurableItemsItem(DT, I)
                    Add(Item.ItemID, Item)
                End While
            End If
        Catch ex As Exception
            Exception = ex
        Finally
            Try : DR1.Close() : Catch ex As Exception : End Try
            Try : DR2.Close() : Catch ex As Exception : End Try
            Try : Conn.Close() : Catch ex As Exception : End Try
        End Try
    End Sub

    Public Sub Insert()
        Exception = Nothing
    End Sub

    Public Sub Delete(ByVal ContactID As Integer)
        Exception = Nothing
    End Sub

    ''' <summary>
    ''' Deep copy through binary serialization; as in Contact.Clone, the copy's items share the
    ''' copy's table.
    ''' </summary>
    Public Function Clone() As ContactSecurableItems
        Dim ms As New IO.MemoryStream
        Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        bf.Serialize(ms, Me)
        ms.Position = 0
        Dim O As ContactSecurableItems = bf.Deserialize(ms)
        Return O
    End Function
    Public ReadOnly Property GetDataTable()
        Get
            Return DT
        End Get
    End Property
End Class
''' <summary>
''' Two-column row view, with column 0 as ContactID and column 1 as ItemID. Values are read and
''' written in place, as in ContactItem, and the class has no child objects.
''' </summary>
<Serializable>
Public Class ContactSecurableItemsItem
    Public Exception As Exception = Nothing
    Private proParent As DataTable = Nothing
    Private proRowIndex As Integer = -1

    Sub New()
        proParent = Nothing
        proRowIndex = -1
    End Sub
    Sub New(ByRef Parent As DataTable, ByVal RowIndex As Integer)
        proParent = Nothing
        proRowIndex = -1
        Exception = Nothing
        proParent = Parent
        proRowIndex = RowIndex
    End Sub

    Public Property ContactID() As Integer
        Get
            Return proParent.Rows(proRowIndex)(0)
        End Get
        Set(ByVal value As Integer)
            proParent.Rows(proRowIndex)(0) = value
        End Set
    End Property

    Public Property ItemID() As Integer
        Get
            Return proParent.Rows(proRowIndex)(1)
        End Get
        Set(ByVal value As Integer)
            proParent.Rows(proRowIndex)(1) = value
        End Set
    End Property

    ''' <summary>
    ''' As in ContactItem, this accepts the row's changes locally without writing to the database.
    ''' </summary>
    Public Sub Update()
        Exception = Nothing
        Try : proParent.Rows(proRowIndex).AcceptChanges() : Catch ex As Exception : Exception = ex : End Try
    End Sub

End Class
