''' <summary>
''' Presents one row of a shared DataTable as a typed customer record, and packs that record and its
''' purchase list into a delimited string and back. Every property reads or writes the bound row by
''' column name. It substitutes a fixed default when the column is absent, the cell is DBNull or the
''' access fails, and stores the failure in the public Exception field instead of throwing it.
''' Purchases live in eFAACT, filled either from a stored procedure keyed on CustomerID or from the
''' second segment of a compressed string. Compress needs eFAACT set first, and Decompress expects
''' text in the layout Compress writes.
''' </summary>
<Serializable()> _
Public Class CustomerItem
    ''' <summary>
    ''' Holds the most recent failure captured by a property, the constructor's load or
    ''' UpdateSource; callers check it after an operation because those members swallow errors here.
    ''' Each failure overwrites the previous one, and only the binding constructor and UpdateSource
    ''' reset it to Nothing.
    ''' </summary>
    Public Exception As Exception = Nothing
    ''' <summary>
    ''' Child purchase records; stays Nothing until Load_CustomerPurchases or Decompress assigns it,
    ''' and Compress dereferences it without a check.
    ''' </summary>
    Public eFAACT As CustomerPurchases = Nothing
    ''' <summary>
    ''' The table whose row backs every property. Only a reference is stored, so writes through this
    ''' item change the caller's table and are visible to anyone else holding it.
    ''' </summary>
    Private proParent As Data.DataTable = Nothing
    ''' <summary>
    ''' Position of the backing row in proParent.Rows; -1 is what an item built with the
    ''' parameterless constructor keeps. Because the index is positional, removing earlier rows from
    ''' the table makes this item address a different row.
    ''' </summary>
    Private proRowIndex As Integer = -1
    ''' <summary>
    ''' Leaves the item unbound: proParent is Nothing, so every getter lands in its Catch, records
    ''' the error and returns its default, and every setter records an error without storing
    ''' anything.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Binds the item to row RowIndex of Parent; ByRef on a reference type still only stores the
    ''' same table reference. The index is not range-checked here, so a bad index surfaces later as
    ''' getters returning defaults with Exception set. When LoadChildObjects is True the purchases
    ''' are fetched at once, and a failure there is captured, leaving eFAACT Nothing.
    ''' </summary>
    Public Sub New(ByRef Parent As Data.DataTable, RowIndex As Integer, Optional LoadChildObjects As Boolean = False)
        Me.Exception = Nothing
        Me.proParent = Parent
        Me.proRowIndex = RowIndex
        Try
            ' Loading reads CustomerID from the row, which is why the table and index must be
            ' assigned before this step.
            If LoadChildObjects Then Me.Load_CustomerPurchases()
        Catch ex As Exception
            Me.Exception = ex
        End Try
    End Sub
    ''' <summary>
    ''' Unlike the constructor path, this call has no Try, so any failure from the load reaches the
    ''' caller instead of landing in Exception.
    ''' </summary>
    Public Sub LoadChildObjects()
        Me.Load_CustomerPurchases()
    End Sub
    ''' <summary>
    ''' PIN shows the pattern each property follows: the getter checks that the column exists, then
    ''' checks for DBNull, then returns the cell converted implicitly to the property type, falling
    ''' back to an empty string in either case or on an exception. A DBNull PIN therefore reads as
    ''' "", the same as a stored empty string.
    ''' </summary>
    Public Property PIN As String
        Get
            Try
                If Not Me.proParent.Columns.Contains("PIN") Then Return ""
                If Me.proParent.Rows(proRowIndex).IsNull("PIN") Then Return ""
                ' The cell is an Object; the late-bound conversion to String happens on return,
                ' and a conversion error is caught below like any other.
                Return Me.proParent.Rows(proRowIndex)("PIN")
            Catch ex As Exception
                Me.Exception = ex
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Try
                ' Setters skip the column check, so writing to a missing column raises inside the
                ' Try and is only recorded in Exception; the value is discarded.
                Me.proParent.Rows(proRowIndex)("PIN") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Integer properties default to -1, so a missing column, a DBNull cell and a failed read all
    ''' look the same; for CustomerID this -1 is also what Load_CustomerPurchases would send as its
    ''' parameter.
    ''' </summary>
    Public Property CustomerID As Integer
        Get
            Try
                If Not Me.proParent.Columns.Contains("CustomerID") Then Return -1
                If Me.proParent.Rows(proRowIndex).IsNull("CustomerID") Then Return -1
                Return Me.proParent.Rows(proRowIndex)("CustomerID")
            Catch ex As Exception
                Me.Exception = ex
                Return -1
            End Try
        End Get
        Set(value As Integer)
            Try
                Me.proParent.Rows(proRowIndex)("CustomerID") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    Public Property Name As String
        Get
            Try
                If Not Me.proParent.Columns.Contains("Name") Then Return ""
                If Me.proParent.Rows(proRowIndex).IsNull("Name") Then Return ""
                Return Me.proParent.Rows(proRowIndex)("Name")
            Catch ex As Exception
                Me.Exception = ex
                Return ""
            End Try
        End Get
        Set(value As String)
            Try
                Me.proParent.Rows(proRowIndex)("Name") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    Public Property Address1 As String
        Get
            Try
                If Not Me.proParent.Columns.Contains("Address1") Then Return ""
                If Me.proParent.Rows(proRowIndex).IsNull("Address1") Then Return ""
                Return Me.proParent.Rows(proRowIndex)("Address1")
            Catch ex As Exception
                Me.Exception = ex
                Return ""
            End Try
        End Get
        Set(value As String)
            Try
                Me.proParent.Rows(proRowIndex)("Address1") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    Public Property Address2 As String
        Get
            Try
                If Not Me.proParent.Columns.Contains("Address2") Then Return ""
                If Me.proParent.Rows(proRowIndex).IsNull("Address2") Then Return ""
                Return Me.proParent.Rows(proRowIndex)("Address2")
            Catch ex As Exception
                Me.Exception = ex
                Return ""
            End Try
        End Get
        Set(value As String)
            Try
                Me.proParent.Rows(proRowIndex)("Address2") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    Public Property Address3 As String
        Get
            Try
                If Not Me.proParent.Columns.Contains("Address3") Then Return ""
                If Me.proParent.Rows(proRowIndex).IsNull("Address3") Then Return ""
                Return Me.proParent.Rows(proRowIndex)("Address3")
            Catch ex As Exception
                Me.Exception = ex
                Return ""
            End Try
        End Get
        Set(value As String)
            Try
                Me.proParent.Rows(proRowIndex)("Address3") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    Public Property Address4 As String
        Get
            Try
                If Not Me.proParent.Columns.Contains("Address4") Then Return ""
                If Me.proParent.Rows(proRowIndex).IsNull("Address4") Then Return ""
                Return Me.proParent.Rows(proRowIndex)("Address4")
            Catch ex As Exception
                Me.Exception = ex
                Return ""
            End Try
        End Get
        Set(value As String)
            Try
                Me.proParent.Rows(proRowIndex)("Address4") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    Public Property City As String
        Get
            Try
                If Not Me.proParent.Columns.Contains("City") Then Return ""
                If Me.proParent.Rows(proRowIndex).IsNull("City") Then Return ""
                Return Me.proParent.Rows(proRowIndex)("City")
            Catch ex As Exception
                Me.Exception = ex
                Return ""
            End Try
        End Get
        Set(value As String)
            Try
                Me.proParent.Rows(proRowIndex)("City") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    Public Property State As String
        Get
            Try
                If Not Me.proParent.Columns.Contains("State") Then Return ""
                If Me.proParent.Rows(proRowIndex).IsNull("State") Then Return ""
                Return Me.proParent.Rows(proRowIndex)("State")
            Catch ex As Exception
                Me.Exception = ex
                Return ""
            End Try
        End Get
        Set(value As String)
            Try
                Me.proParent.Rows(proRowIndex)("State") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    Public Property ZipCode As String
        Get
            Try
                If Not Me.proParent.Columns.Contains("ZipCode") Then Return ""
                If Me.proParent.Rows(proRowIndex).IsNull("ZipCode") Then Return ""
                Return Me.proParent.Rows(proRowIndex)("ZipCode")
            Catch ex As Exception
                Me.Exception = ex
                Return ""
            End Try
        End Get
        Set(value As String)
            Try
                Me.proParent.Rows(proRowIndex)("ZipCode") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Boolean properties default to False, so True is returned only when the cell holds a value
    ''' that converts to True.
    ''' </summary>
    Public Property IsAdvisor As Boolean
        Get
            Try
                If Not Me.proParent.Columns.Contains("IsAdvisor") Then Return False
                If Me.proParent.Rows(proRowIndex).IsNull("IsAdvisor") Then Return False
                Return Me.proParent.Rows(proRowIndex)("IsAdvisor")
            Catch ex As Exception
                Me.Exception = ex
                Return False
            End Try
        End Get
        Set(value As Boolean)
            Try
                Me.proParent.Rows(proRowIndex)("IsAdvisor") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    Public Property IsAffiliate As Boolean
        Get
            Try
                If Not Me.proParent.Columns.Contains("IsAffiliate") Then Return False
                If Me.proParent.Rows(proRowIndex).IsNull("IsAffiliate") Then Return False
                Return Me.proParent.Rows(proRowIndex)("IsAffiliate")
            Catch ex As Exception
                Me.Exception = ex
                Return False
            End Try
        End Get
        Set(value As Boolean)
            Try
                Me.proParent.Rows(proRowIndex)("IsAffiliate") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    Public Property IsCustomer As Boolean
        Get
            Try
                If Not Me.proParent.Columns.Contains("IsCustomer") Then Return False
                If Me.proParent.Rows(proRowIndex).IsNull("IsCustomer") Then Return False
                Return Me.proParent.Rows(proRowIndex)("IsCustomer")
            Catch ex As Exception
                Me.Exception = ex
                Return False
            End Try
        End Get
        Set(value As Boolean)
            Try
                Me.proParent.Rows(proRowIndex)("IsCustomer") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    Public Property IsHostProvider As Boolean
        Get
            Try
                If Not Me.proParent.Columns.Contains("IsHostProvider") Then Return False
                If Me.proParent.Rows(proRowIndex).IsNull("IsHostProvider") Then Return False
                Return Me.proParent.Rows(proRowIndex)("IsHostProvider")
            Catch ex As Exception
                Me.Exception = ex
                Return False
            End Try
        End Get
        Set(value As Boolean)
            Try
                Me.proParent.Rows(proRowIndex)("IsHostProvider") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    Public Property IsServiceProvider As Boolean
        Get
            Try
                If Not Me.proParent.Columns.Contains("IsServiceProvider") Then Return False
                If Me.proParent.Rows(proRowIndex).IsNull("IsServiceProvider") Then Return False
                Return Me.proParent.Rows(proRowIndex)("IsServiceProvider")
            Catch ex As Exception
                Me.Exception = ex
                Return False
            End Try
        End Get
        Set(value As Boolean)
            Try
                Me.proParent.Rows(proRowIndex)("IsServiceProvider") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    Public Property IsTrial As Boolean
        Get
            Try
                If Not Me.proParent.Columns.Contains("IsTrial") Then Return False
                If Me.proParent.Rows(proRowIndex).IsNull("IsTrial") Then Return False
                Return Me.proParent.Rows(proRowIndex)("IsTrial")
            Catch ex As Exception
                Me.Exception = ex
                Return False
            End Try
        End Get
        Set(value As Boolean)
            Try
                Me.proParent.Rows(proRowIndex)("IsTrial") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    Public Property IsProspect As Boolean
        Get
            Try
                If Not Me.proParent.Columns.Contains("IsProspect") Then Return False
                If Me.proParent.Rows(proRowIndex).IsNull("IsProspect") Then Return False
                Return Me.proParent.Rows(proRowIndex)("IsProspect")
            Catch ex As Exception
                Me.Exception = ex
                Return False
            End Try
        End Get
        Set(value As Boolean)
            Try
                Me.proParent.Rows(proRowIndex)("IsProspect") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    Public Property IsDeveloper As Boolean
        Get
            Try
                If Not Me.proParent.Columns.Contains("IsDeveloper") Then Return False
                If Me.proParent.Rows(proRowIndex).IsNull("IsDeveloper") Then Return False
                Return Me.proParent.Rows(proRowIndex)("IsDeveloper")
            Catch ex As Exception
                Me.Exception = ex
                Return False
            End Try
        End Get
        Set(value As Boolean)
            Try
                Me.proParent.Rows(proRowIndex)("IsDeveloper") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    Public Property IsSeminar As Boolean
        Get
            Try
                If Not Me.proParent.Columns.Contains("IsSeminar") Then Return False
                If Me.proParent.Rows(proRowIndex).IsNull("IsSeminar") Then Return False
                Return Me.proParent.Rows(proRowIndex)("IsSeminar")
            Catch ex As Exception
                Me.Exception = ex
                Return False
            End Try
        End Get
        Set(value As Boolean)
            Try
                Me.proParent.Rows(proRowIndex)("IsSeminar") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    Public Property HostProviderID As Integer
        Get
            Try
                If Not Me.proParent.Columns.Contains("HostProviderID") Then Return -1
                If Me.proParent.Rows(proRowIndex).IsNull("HostProviderID") Then Return -1
                Return Me.proParent.Rows(proRowIndex)("HostProviderID")
            Catch ex As Exception
                Me.Exception = ex
                Return -1
            End Try
        End Get
        Set(value As Integer)
            Try
                Me.proParent.Rows(proRowIndex)("HostProviderID") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    Public Property ServiceProviderID As Integer
        Get
            Try
                If Not Me.proParent.Columns.Contains("ServiceProviderID") Then Return -1
                If Me.proParent.Rows(proRowIndex).IsNull("ServiceProviderID") Then Return -1
                Return Me.proParent.Rows(proRowIndex)("ServiceProviderID")
            Catch ex As Exception
                Me.Exception = ex
                Return -1
            End Try
        End Get
        Set(value As Integer)
            Try
                Me.proParent.Rows(proRowIndex)("ServiceProviderID") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    Public Property AffiliateID As Integer
        Get
            Try
                If Not Me.proParent.Columns.Contains("AffiliateID") Then Return -1
                If Me.proParent.Rows(proRowIndex).IsNull("AffiliateID") Then Return -1
                Return Me.proParent.Rows(proRowIndex)("AffiliateID")
            Catch ex As Exception
                Me.Exception = ex
                Return -1
            End Try
        End Get
        Set(value As Integer)
            Try
                Me.proParent.Rows(proRowIndex)("AffiliateID") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    Public Property AdvisorID As Integer
        Get
            Try
                If Not Me.proParent.Columns.Contains("AdvisorID") Then Return -1
                If Me.proParent.Rows(proRowIndex).IsNull("AdvisorID") Then Return -1
                Return Me.proParent.Rows(proRowIndex)("AdvisorID")
            Catch ex As Exception
                Me.Exception = ex
                Return -1
            End Try
        End Get
        Set(value As Integer)
            Try
                Me.proParent.Rows(proRowIndex)("AdvisorID") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    Public Property Referral As String
        Get
            Try
                If Not Me.proParent.Columns.Contains("Referral") Then Return ""
                If Me.proParent.Rows(proRowIndex).IsNull("Referral") Then Return ""
                Return Me.proParent.Rows(proRowIndex)("Referral")
            Catch ex As Exception
                Me.Exception = ex
                Return ""
            End Try
        End Get
        Set(value As String)
            Try
                Me.proParent.Rows(proRowIndex)("Referral") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    Public Property CompanyEIN As String
        Get
            Try
                If Not Me.proParent.Columns.Contains("CompanyEIN") Then Return ""
                If Me.proParent.Rows(proRowIndex).IsNull("CompanyEIN") Then Return ""
                Return Me.proParent.Rows(proRowIndex)("CompanyEIN")
            Catch ex As Exception
                Me.Exception = ex
                Return ""
            End Try
        End Get
        Set(value As String)
            Try
                Me.proParent.Rows(proRowIndex)("CompanyEIN") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Date properties use #1/1/1990# as their sentinel rather than Date.MinValue; code testing for
    ''' an unset date must compare against that exact value.
    ''' </summary>
    Public Property CreateDate As Date
        Get
            Try
                If Not Me.proParent.Columns.Contains("CreateDate") Then Return #1/1/1990#
                If Me.proParent.Rows(proRowIndex).IsNull("CreateDate") Then Return #1/1/1990#
                Return Me.proParent.Rows(proRowIndex)("CreateDate")
            Catch ex As Exception
                Me.Exception = ex
                Return #1/1/1990#
            End Try
        End Get
        Set(value As Date)
            Try
                Me.proParent.Rows(proRowIndex)("CreateDate") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    Public Property ModifiedDate As Date
        Get
            Try
                If Not Me.proParent.Columns.Contains("ModifiedDate") Then Return #1/1/1990#
                If Me.proParent.Rows(proRowIndex).IsNull("ModifiedDate") Then Return #1/1/1990#
                Return Me.proParent.Rows(proRowIndex)("ModifiedDate")
            Catch ex As Exception
                Me.Exception = ex
                Return #1/1/1990#
            End Try
        End Get
        Set(value As Date)
            Try
                Me.proParent.Rows(proRowIndex)("ModifiedDate") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    Public Property ModifiedBy As Integer
        Get
            Try
                If Not Me.proParent.Columns.Contains("ModifiedBy") Then Return -1
                If Me.proParent.Rows(proRowIndex).IsNull("ModifiedBy") Then Return -1
                Return Me.proParent.Rows(proRowIndex)("ModifiedBy")
            Catch ex As Exception
                Me.Exception = ex
                Return -1
            End Try
        End Get
        Set(value As Integer)
            Try
                Me.proParent.Rows(proRowIndex)("ModifiedBy") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    Public Property NameKey As String
        Get
            Try
                If Not Me.proParent.Columns.Contains("NameKey") Then Return ""
                If Me.proParent.Rows(proRowIndex).IsNull("NameKey") Then Return ""
                Return Me.proParent.Rows(proRowIndex)("NameKey")
            Catch ex As Exception
                Me.Exception = ex
                Return ""
            End Try
        End Get
        Set(value As String)
            Try
                Me.proParent.Rows(proRowIndex)("NameKey") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    ''' <summary>
    ''' IsBetaTester is the one property whose column check sits before the Try, so an exception
    ''' raised by that check, such as on an unbound item, reaches the caller instead of being stored
    ''' in Exception.
    ''' </summary>
    Public Property IsBetaTester As Boolean
        Get
            If Not Me.proParent.Columns.Contains("IsBetaTester") Then Return False
            Try
                If Me.proParent.Rows(proRowIndex).IsNull("IsBetaTester") Then Return False
                Return Me.proParent.Rows(proRowIndex)("IsBetaTester")
            Catch ex As Exception
                Me.Exception = ex
                Return False
            End Try
        End Get
        Set(value As Boolean)
            Try
                Me.proParent.Rows(proRowIndex)("IsBetaTester") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    Public Property DisplayGetDeviceInfo As Boolean
        Get
            Try
                If Not Me.proParent.Columns.Contains("DisplayGetDeviceInfo") Then Return False
                If Me.proParent.Rows(proRowIndex).IsNull("DisplayGetDeviceInfo") Then Return False
                Return Me.proParent.Rows(proRowIndex)("DisplayGetDeviceInfo")
            Catch ex As Exception
                Me.Exception = ex
                Return False
            End Try
        End Get
        Set(value As Boolean)
            Try
                Me.proParent.Rows(proRowIndex)("DisplayGetDeviceInfo") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Defaulting to -1 keeps an unknown count distinct from a real count of zero.
    ''' </summary>
    Public Property ActiveEmployeeCount As Integer
        Get
            Try
                If Not Me.proParent.Columns.Contains("ActiveEmployeeCount") Then Return -1
                If Me.proParent.Rows(proRowIndex).IsNull("ActiveEmployeeCount") Then Return -1
                Return Me.proParent.Rows(proRowIndex)("ActiveEmployeeCount")
            Catch ex As Exception
                Me.Exception = ex
                Return -1
            End Try
        End Get
        Set(value As Integer)
            Try
                Me.proParent.Rows(proRowIndex)("ActiveEmployeeCount") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    Public Property LastASessionEndDate As Date
        Get
            Try
                If Not Me.proParent.Columns.Contains("LastASessionEndDate") Then Return #1/1/1990#
                If Me.proParent.Rows(proRowIndex).IsNull("LastASessionEndDate") Then Return #1/1/1990#
                Return Me.proParent.Rows(proRowIndex)("LastASessionEndDate")
            Catch ex As Exception
                Me.Exception = ex
                Return #1/1/1990#
            End Try
        End Get
        Set(value As Date)
            Try
                Me.proParent.Rows(proRowIndex)("LastASessionEndDate") = value
            Catch ex As Exception
                Me.Exception = ex
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Calls AcceptChanges on the bound row only: ADO.NET copies its current values over its
    ''' original values and marks it Unchanged. Nothing is written to a database here, and a later
    ''' DataAdapter update no longer sees these edits as pending.
    ''' </summary>
    Public Sub UpdateSource()
        ' Cleared first so that Exception being Nothing afterwards means this call succeeded.
        Me.Exception = Nothing
        Try
            Me.proParent.Rows(Me.proRowIndex).AcceptChanges()
        Catch ex As Exception
            Me.Exception = ex
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Builds one integer parameter from CustomerID and hands it, with a stored procedure name and
    ''' CommandType.StoredProcedure, to the CustomerPurchases constructor. It has no Try, so errors
    ''' propagate; the binding constructor catches them, direct callers do not.
    ''' </summary>
    Public Sub Load_CustomerPurchases()
        Dim parms As New sql.Parms
        Dim parm As sql.Parm
        parm = New sql.Parm
        parm.Name = "CustomerID"
        parm.DataType = SqlDbType.Int
        ' The value is passed as text even though the declared type is Int; an unreadable
        ' CustomerID sends the getter's default as "-1".
        parm.Value = CStr(Me.CustomerID)
        parms.Add(parm)
        ' eFAACT is assigned only after the constructor returns, so a failure leaves the previous
        ' purchases in place.
        Me.eFAACT = New CustomerPurchases("zalvilix_licensing_customerpurchases_GETtblCustomerPurchases", CommandType.StoredProcedure, parms)
    End Sub
    ''' <summary>
    ''' Flattens the record to name/value pairs: each pair is the name, Chr(191) and the value,
    ''' followed by Chr(192). For CustomerID 42 and Name "Acme" the text starts "CustomerID" &amp;
    ''' Chr(191) &amp; "42" &amp; Chr(192) &amp; "Name" &amp; Chr(191) &amp; "Acme" &amp; Chr(192).
    ''' The Exception pair comes last, then Chr(195) separates the record from the eFAACT.Compress
    ''' output. A value containing any of the three separator characters would be split apart by
    ''' Decompress.
    ''' </summary>
    Public Function Compress() As String
        ' The exception text is captured before any getter runs, so errors the getters below
        ' record during this call are not included in the output.
        Dim exception As String = String.Empty
        If Me.Exception IsNot Nothing Then
            exception = Me.Exception.ToString
        End If

        Dim Data As String = String.Empty
        ' Values come through the getters, so missing or null columns are written as their
        ' defaults, CustomerID as -1 for example, and Decompress writes those defaults back rather
        ' than DBNull.
        Data &= "CustomerID" & Chr(191) & Me.CustomerID.ToString & Chr(192)
        Data &= "Name" & Chr(191) & Me.Name & Chr(192)
        Data &= "Address1" & Chr(191) & Me.Address1 & Chr(192)
        Data &= "Address2" & Chr(191) & Me.Address2 & Chr(192)
        Data &= "Address3" & Chr(191) & Me.Address3 & Chr(192)
        Data &= "Address4" & Chr(191) & Me.Address4 & Chr(192)
        Data &= "City" & Chr(191) & Me.City & Chr(192)
        Data &= "State" & Chr(191) & Me.State & Chr(192)
        Data &= "ZipCode" & Chr(191) & Me.ZipCode & Chr(192)
        ' Booleans serialize as True or False, which convert back implicitly when Decompress
        ' assigns them.
        Data &= "IsAdvisor" & Chr(191) & Me.IsAdvisor.ToString & Chr(192)
        Data &= "IsAffiliate" & Chr(191) & Me.IsAffiliate.ToString & Chr(192)
        Data &= "IsCustomer" & Chr(191) & Me.IsCustomer.ToString & Chr(192)
        Data &= "IsHostProvider" & Chr(191) & Me.IsHostProvider.ToString & Chr(192)
        Data &= "IsServiceProvider" & Chr(191) & Me.IsServiceProvider.ToString & Chr(192)
        Data &= "IsTrial" & Chr(191) & Me.IsTrial.ToString & Chr(192)
        Data &= "IsProspect" & Chr(191) & Me.IsProspect.ToString & Chr(192)
        Data &= "IsDeveloper" & Chr(191) & Me.IsDeveloper.ToString & Chr(192)
        Data &= "IsSeminar" & Chr(191) & Me.IsSeminar.ToString & Chr(192)
        Data &= "HostProviderID" & Chr(191) & Me.HostProviderID.ToString & Chr(192)
        Data &= "ServiceProviderID" & Chr(191) & Me.ServiceProviderID.ToString & Chr(192)
        Data &= "AffiliateID" & Chr(191) & Me.AffiliateID.ToString & Chr(192)
        Data &= "AdvisorID" & Chr(191) & Me.AdvisorID.ToString & Chr(192)
        Data &= "Referral" & Chr(191) & Me.Referral & Chr(192)
        Data &= "CompanyEIN" & Chr(191) & Me.CompanyEIN & Chr(192)
        ' Dates use Date.ToString in the current culture and are converted back implicitly in
        ' Decompress, so a round trip depends on both ends formatting and parsing dates the same
        ' way.
        Data &= "CreateDate" & Chr(191) & Me.CreateDate.ToString & Chr(192)
        Data &= "ModifiedDate" & Chr(191) & Me.ModifiedDate.ToString & Chr(192)
        Data &= "ModifiedBy" & Chr(191) & Me.ModifiedBy.ToString & Chr(192)
        Data &= "NameKey" & Chr(191) & Me.NameKey & Chr(192)
        Data &= "IsBetaTester" & Chr(191) & Me.IsBetaTester.ToString & Chr(192)
        Data &= "DisplayGetDeviceInfo" & Chr(191) & Me.DisplayGetDeviceInfo.ToString & Chr(192)
        Data &= "ActiveEmployeeCount" & Chr(191) & Me.ActiveEmployeeCount.ToString & Chr(192)
        Data &= "LastASessionEndDate" & Chr(191) & Me.LastASessionEndDate.ToString & Chr(192)
        ' Field order is free here because Decompress matches pairs by name rather than by
        ' position.
        Data &= "PIN" & Chr(191) & Me.PIN & Chr(192)
        ' No Chr(192) follows, so the last chunk Decompress gets from the record segment is this
        ' pair itself and no empty chunk trails it.
        Data &= "Exception" & Chr(191) & exception
        ' eFAACT must already be set; an item whose purchases were never loaded or decompressed
        ' fails here with an exception that is not caught.
        Data &= Chr(195) & Me.eFAACT.Compress

        Return Data
    End Function
    ''' <summary>
    ''' Reverses Compress: the text before the first Chr(195) is split into pairs, and each
    ''' recognized name is written through its setter into the bound row; the text after it rebuilds
    ''' eFAACT. Names with no matching Case are ignored, and fields absent from the input keep their
    ''' current row values.
    ''' </summary>
    Public Sub Decompress(ByVal Value As String)
        Dim Data As String
        Dim Values As String()
        Dim Chunks As String()
        Dim Nuggets As String()
        ' An empty string leaves the row, Exception and eFAACT untouched.
        If Value.Length = 0 Then Exit Sub
        ' The input must contain at least one Chr(195), otherwise Values(1) below is out of range.
        ' Anything after a second Chr(195) is dropped, since only Values(0) and Values(1) are
        ' read.
        Values = Value.Split(Chr(195))
        Data = Values(0)
        Chunks = Data.Split(Chr(192))
        For x As Integer = 0 To Chunks.Length - 1
            ' A chunk without Chr(191) yields a single element, so Nuggets(1) would be out of
            ' range if its name matched a Case; an empty chunk matches none and is skipped.
            Nuggets = Chunks(x).Split(Chr(191))
            Select Case Nuggets(0)
                Case "CustomerID"
                    ' The string is converted to Integer at the call, before the setter's Try is
                    ' entered, so a non-numeric value throws here and stops Decompress.
                    Me.CustomerID = Nuggets(1)
                Case "Name"
                    Me.Name = Nuggets(1)
                Case "Address1"
                    Me.Address1 = Nuggets(1)
                Case "Address2"
                    Me.Address2 = Nuggets(1)
                Case "Address3"
                    Me.Address3 = Nuggets(1)
                Case "Address4"
                    Me.Address4 = Nuggets(1)
                Case "City"
                    Me.City = Nuggets(1)
                Case "State"
                    Me.State = Nuggets(1)
                Case "ZipCode"
                    Me.ZipCode = Nuggets(1)
                Case "IsAdvisor"
                    ' "True" or "False" from Compress converts cleanly; any other text raises
                    ' before the setter runs.
                    Me.IsAdvisor = Nuggets(1)
                Case "IsAffiliate"
                    Me.IsAffiliate = Nuggets(1)
                Case "IsCustomer"
                    Me.IsCustomer = Nuggets(1)
                Case "IsHostProvider"
                    Me.IsHostProvider = Nuggets(1)
                Case "IsServiceProvider"
                    Me.IsServiceProvider = Nuggets(1)
                Case "IsTrial"
                    Me.IsTrial = Nuggets(1)
                Case "IsProspect"
                    Me.IsProspect = Nuggets(1)
                Case "IsDeveloper"
                    Me.IsDeveloper = Nuggets(1)
                Case "IsSeminar"
                    Me.IsSeminar = Nuggets(1)
                Case "HostProviderID"
                    Me.HostProviderID = Nuggets(1)
                Case "ServiceProviderID"
                    Me.ServiceProviderID = Nuggets(1)
                Case "AffiliateID"
                    Me.AffiliateID = Nuggets(1)
                Case "AdvisorID"
                    Me.AdvisorID = Nuggets(1)
                Case "Referral"
                    Me.Referral = Nuggets(1)
                Case "CompanyEIN"
                    Me.CompanyEIN = Nuggets(1)
                Case "CreateDate"
                    ' Converted with the current culture, so text written under a different date
                    ' format can fail here or produce a different date.
                    Me.CreateDate = Nuggets(1)
                Case "ModifiedDate"
                    Me.ModifiedDate = Nuggets(1)
                Case "ModifiedBy"
                    Me.ModifiedBy = Nuggets(1)
                Case "NameKey"
                    Me.NameKey = Nuggets(1)
                Case "IsBetaTester"
                    Me.IsBetaTester = Nuggets(1)
                Case "DisplayGetDeviceInfo"
                    Me.DisplayGetDeviceInfo = Nuggets(1)
                Case "ActiveEmployeeCount"
                    Me.ActiveEmployeeCount = Nuggets(1)
                Case "LastASessionEndDate"
                    Me.LastASessionEndDate = Nuggets(1)
                Case "PIN"
                    Me.PIN = Nuggets(1)
                Case "Exception"
                    ' Only non-empty text restores an Exception. It comes back as a plain
                    ' Exception whose message is the original's full ToString text, without its
                    ' type or stack trace, and an empty value leaves any existing Exception in
                    ' place.
                    If Nuggets(1).Length > 0 Then Me.Exception = New Exception(Nuggets(1))
            End Select
        Next
        ' Whenever the input is non-empty, eFAACT is replaced with a fresh instance filled from
        ' the segment after the first Chr(195), discarding any purchases loaded earlier.
        Me.eFAACT = New CustomerPurchases
        Me.eFAACT.Decompress(Values(1))
    End Sub
End Class
