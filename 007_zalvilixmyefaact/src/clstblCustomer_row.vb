' Represents one customer record from the support database as an in-memory object, and loads,
' inserts, updates and deletes that record through stored procedures and inline SQL. A load by ID
' or by name fills the private fields from one result row and also rebuilds the public
' related-record collections keyed to the customer ID. Update writes the fields back and, when the
' advisor or service-provider flag has been turned off since the last load, reassigns dependent
' customers and removes authorization rows. The database operations catch their errors and store
' them in the public Exception field instead of throwing, so callers check that field after each
' call. Other methods move a customer's contacts and purchases to another ID, switch hosting mode,
' regenerate PIN and product code, recycle a data-only customer and queue a blanking job.
Imports System.Data.SqlClient
Imports SqlParameter = System.Data.SqlClient.SqlParameter
Imports zalvilix.sql

''' <summary>
''' Instances start with sentinel values (ID -1, dates of 1/1/1990, related-party IDs 332) and keep
''' them until a load fills the fields. A load that finds no row changes nothing, so a freshly
''' constructed object whose CustomerID is still -1 after constructing by ID or name means no
''' customer matched.
''' </summary>
Public Class clstblCustomer_row

    ''' <summary>
    ''' The related-record collections below start as default-constructed instances, so code can
    ''' read them without a null check. A load by ID or name, or setting CustomerID without
    ''' QuickLoad, replaces them with instances loaded for the current customer ID.
    ''' </summary>
    Public tblActivationCompanyFile As New clstblActivationCompanyFile
    Public tblActivationWorkstation As New clstblActivationWorkstation
    Public tblContact As New clstblContact
    Public tblCustomerPurchases As New clstblCustomerPurchases
    Public tblAuthorizedEntity As New clstblAuthorizedEntity
    ''' <summary>
    ''' Filled by calling LoadAssigned with the customer ID on a fresh instance, a separate call
    ''' from the ID constructor that fills tblAuthorizedEntity.
    ''' </summary>
    Public MyAuthorizedEntities As New clstblAuthorizedEntity
    Public tblCustomerADDSLogins As New clstblCustomerADDSLogin
    Public tblCustomerQuickBooksInfo As New clstblCustomerQuickBooksInfo
    Public Files_eFAACTeLite As System.IO.DirectoryInfo = Nothing
    ''' <summary>
    ''' Unlike the other collections, this object is not recreated on load; LoadAssigned is called
    ''' on the same instance each time, so it stays the same object across reloads.
    ''' </summary>
    Public ConnectionPools As New clstblAuthorizedEntity
    Public tblCustomerCookie As New clstblCustomerCookie
    Public tblHostSQLInstanceID As New clstblHostSQLInstanceID
    Public HostedBackupFiles As New System.Collections.Specialized.StringCollection
    Public tblCustomerLoginPage As New clstblCustomerLoginPage_row
    ''' <summary>
    ''' Error channel for the whole class: failures are caught and stored here. Most methods clear
    ''' it first, but Insert, Delete and GetServerExternalIP do not, so after a successful call to
    ''' one of those a value left by an earlier call can still be here.
    ''' </summary>
    Public Exception As Exception

    ''' <summary>
    ''' Stays -1 until a load or Insert sets it. Update, Delete, the transfer methods and the switch
    ''' methods all use whatever value is here, so calling them on an unloaded object targets ID -1.
    ''' </summary>
    Private proCustomerID As Integer = -1
    Private proName As String = String.Empty
    Private proAddress1 As String = String.Empty
    Private proAddress2 As String = String.Empty
    Private proAddress3 As String = String.Empty
    Private proAddress4 As String = String.Empty
    Private proCity As String = String.Empty
    Private proState As String = String.Empty
    Private proZipCode As String = String.Empty
    Private proIsAdvisor As Boolean = False
    ''' <summary>
    ''' Snapshot of IsAdvisor taken at load time. Update compares the two: when the snapshot is True
    ''' and the current value False, it runs the advisor-drop steps and then copies the current
    ''' value back, so those steps run once per change.
    ''' </summary>
    Private proIsAdvisor_orig As Boolean = False
    Private proIsAffiliate As Boolean = False
    Private proIsCustomer As Boolean = False
    Private proIsHostProvider As Boolean = False
    Private proIsServiceProvider As Boolean = False
    ''' <summary>
    ''' Load-time snapshot of IsServiceProvider, used by Update the same way to detect a service
    ''' provider being turned off.
    ''' </summary>
    Private proIsServiceProvider_orig As Boolean = False
    Private proIsTrial As Boolean = False
    Private proIsProspect As Boolean = False
    ''' <summary>
    ''' IsDeveloper and IsSeminar are sent by Insert and Update but none of the load methods read
    ''' them, so after a load they keep whatever value the object already had.
    ''' </summary>
    Private proIsDeveloper As Boolean = False
    Private proIsSeminar As Boolean = False
    Private proIsBetaTester As Boolean = False
    ''' <summary>
    ''' The four related-party IDs start at 332, the same value Update writes into other customers'
    ''' AdvisorID or ServiceProviderID when this customer stops being an advisor or service
    ''' provider.
    ''' </summary>
    Private proHostProviderID As Integer = 332
    Private proServiceProviderID As Integer = 332
    Private proAffiliateID As Integer = 332
    Private proAdvisorID As Integer = 332
    Private proReferral As String = String.Empty
    Private proCompanyEIN As String = String.Empty
    ''' <summary>
    ''' Filled from the PIN column on load and by SwitchPinAndProductCode; Insert and Update do not
    ''' send it, so assigning CustomerPIN changes only the object.
    ''' </summary>
    Private proCustomerPIN As String = String.Empty
    ''' <summary>
    ''' Placeholder dates kept until a load reads CreateDate and ModifiedDate; neither value is sent
    ''' by Insert or Update.
    ''' </summary>
    Private proCreateDate As DateTime = #1/1/1990#
    Private proProductCode As String = String.Empty
    Private proModifiedDate As DateTime = #1/1/1990#
    Private proModifiedBy As Integer = -1
    ''' <summary>
    ''' Set only by the ID constructor and read only by the CustomerID setter; LoadByCustomerID
    ''' loads the related collections regardless of its value.
    ''' </summary>
    Private proQuickLoad As Boolean = False
    ''' <summary>
    ''' Raised by the AdvisorID setter and cleared by ResetDirty. Loads write proAdvisorID directly,
    ''' so loading does not raise it.
    ''' </summary>
    Private IsDirtyAdvisorID As Boolean = False

    ''' <summary>
    ''' Sent by Update as a plain string; SwitchHostingStatus clears it and saves it before
    ''' converting a customer to in-house.
    ''' </summary>
    Private proNameKey As String = String.Empty


    ''' <summary>
    ''' Setting the ID reloads only the related collections, not the scalar fields, so Name, the
    ''' flags and the addresses still describe the previous customer until a load runs.
    ''' </summary>
    Public Property CustomerID() As Integer
        Get
            Return proCustomerID
        End Get
        Set(ByVal Value As Integer)
            ' Cleared first so Exception reflects only this assignment; a related-collection
            ' failure is rethrown below and ends up here through the Catch.
            Exception = Nothing
            Try
                proCustomerID = Value
                ' QuickLoad lets callers assign the ID without running the dozen queries below; it
                ' affects only this setter.
                If Not proQuickLoad Then
                    ' Each related collection reports its own failure through its Exception
                    ' property, and the check after each load rethrows it. The first failure
                    ' therefore stops the sequence, and the collections after it keep their
                    ' previous instances.
                    tblActivationCompanyFile = New clstblActivationCompanyFile("SELECT * FROM tblActivationCompanyFile WHERE CustomerID = " & proCustomerID.ToString)
                    If Not tblActivationCompanyFile.Exception Is Nothing Then Throw tblActivationCompanyFile.Exception
                    tblActivationWorkstation = New clstblActivationWorkstation("SELECT * FROM tblActivationWorkstation WHERE CustomerID = " & proCustomerID.ToString)
                    If Not tblActivationWorkstation.Exception Is Nothing Then Throw tblActivationWorkstation.Exception
                    ' Contacts come through the tblCustomerContact link table and are ordered by
                    ' contact name.
                    tblContact = New clstblContact("SELECT tblContact.* FROM tblContact INNER JOIN tblCustomerContact ON tblContact.ContactID = tblCustomerContact.ContactID WHERE (tblCustomerContact.CustomerID = " & proCustomerID.ToString & ") ORDER BY tblContact.Name")
                    If Not tblContact.Exception Is Nothing Then Throw tblContact.Exception
                    ' Purchases are ordered by ProductID and then PurchaseDate.
                    tblCustomerPurchases = New clstblCustomerPurchases("SELECT * FROM tblCustomerPurchases WHERE CustomerID = " & proCustomerID.ToString & " ORDER BY ProductID, PurchaseDate")
                    If Not tblCustomerPurchases.Exception Is Nothing Then Throw tblCustomerPurchases.Exception
                    tblAuthorizedEntity = New clstblAuthorizedEntity(proCustomerID)
                    If Not tblAuthorizedEntity.Exception Is Nothing Then Throw tblAuthorizedEntity.Exception
                    ' A new instance is created before LoadAssigned so entities from a previous
                    ' customer are not carried into this one.
                    MyAuthorizedEntities = New clstblAuthorizedEntity
                    MyAuthorizedEntities.LoadAssigned(proCustomerID)
                    If Not tblAuthorizedEntity.Exception Is Nothing Then Throw tblAuthorizedEntity.Exception
                    ' ConnectionPools is reused rather than recreated, unlike the collections
                    ' around it.
                    ConnectionPools.LoadAssigned(proCustomerID)
                    If Not ConnectionPools.Exception Is Nothing Then Throw ConnectionPools.Exception
                    tblCustomerCookie = New clstblCustomerCookie(proCustomerID)
                    If Not tblCustomerCookie.Exception Is Nothing Then Throw tblCustomerCookie.Exception
                    tblHostSQLInstanceID = New clstblHostSQLInstanceID(proCustomerID)
                    If Not tblHostSQLInstanceID.Exception Is Nothing Then Throw tblHostSQLInstanceID.Exception
                    tblCustomerADDSLogins = New clstblCustomerADDSLogin(proCustomerID)
                    If Not tblCustomerADDSLogins.Exception Is Nothing Then Throw tblCustomerADDSLogins.Exception

                    tblCustomerQuickBooksInfo = New clstblCustomerQuickBooksInfo(proCustomerID)
                    If Not tblCustomerQuickBooksInfo.Exception Is Nothing Then Throw tblCustomerQuickBooksInfo.Exception

                    tblCustomerLoginPage = New clstblCustomerLoginPage_row(proCustomerID)
                    If Not tblCustomerLoginPage.Exception Is Nothing Then Throw tblCustomerLoginPage.Exception
                End If
            Catch ex As Exception
                Exception = ex
            End Try
        End Set
    End Property

    Public Property NameKey() As String
        Get
            Return proNameKey
        End Get
        Set(ByVal Value As String)
            proNameKey = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return proName
        End Get
        Set(ByVal Value As String)
            proName = Value
        End Set
    End Property

    ''' <summary>
    ''' Joins Address1 with each non-empty later line using ", ". Example: "1 Main St", "", "Floor
    ''' 2", "" gives "1 Main St, Floor 2". Address1 is included even when empty, so "" and "Suite 5"
    ''' gives ", Suite 5".
    ''' </summary>
    Public ReadOnly Property Address() As String
        Get
            Dim Addresses As String = proAddress1
            If proAddress2.Length > 0 Then Addresses &= ", " & proAddress2
            If proAddress3.Length > 0 Then Addresses &= ", " & proAddress3
            If proAddress4.Length > 0 Then Addresses &= ", " & proAddress4
            Return Addresses
        End Get
    End Property

    Public Property Address1() As String
        Get
            Return proAddress1
        End Get
        Set(ByVal Value As String)
            proAddress1 = Value
        End Set
    End Property

    Public Property Address2() As String
        Get
            Return proAddress2
        End Get
        Set(ByVal Value As String)
            proAddress2 = Value
        End Set
    End Property

    Public Property Address3() As String
        Get
            Return proAddress3
        End Get
        Set(ByVal Value As String)
            proAddress3 = Value
        End Set
    End Property

    Public Property Address4() As String
        Get
            Return proAddress4
        End Get
        Set(ByVal Value As String)
            proAddress4 = Value
        End Set
    End Property

    Public Property City() As String
        Get
            Return proCity
        End Get
        Set(ByVal Value As String)
            proCity = Value
        End Set
    End Property

    Public Property State() As String
        Get
            Return proState
        End Get
        Set(ByVal Value As String)
            proState = Value
        End Set
    End Property

    Public Property ZipCode() As String
        Get
            Return proZipCode
        End Get
        Set(ByVal Value As String)
            proZipCode = Value
        End Set
    End Property

    Public Property IsAdvisor() As Boolean
        Get
            Return proIsAdvisor
        End Get
        Set(ByVal Value As Boolean)
            proIsAdvisor = Value
        End Set
    End Property

    ''' <summary>
    ''' Writable so callers can reset the snapshot; setting it equal to IsAdvisor before calling
    ''' Update suppresses the advisor-drop steps.
    ''' </summary>
    Public Property IsAdvisor_Orig() As Boolean
        Get
            Return proIsAdvisor_orig
        End Get
        Set(ByVal Value As Boolean)
            proIsAdvisor_orig = Value
        End Set
    End Property

    Public Property IsAffiliate() As Boolean
        Get
            Return proIsAffiliate
        End Get
        Set(ByVal Value As Boolean)
            proIsAffiliate = Value
        End Set
    End Property

    Public Property IsCustomer() As Boolean
        Get
            Return proIsCustomer
        End Get
        Set(ByVal Value As Boolean)
            proIsCustomer = Value
        End Set
    End Property

    Public Property IsHostProvider() As Boolean
        Get
            Return proIsHostProvider
        End Get
        Set(ByVal Value As Boolean)
            proIsHostProvider = Value
        End Set
    End Property

    Public Property IsServiceProvider() As Boolean
        Get
            Return proIsServiceProvider
        End Get
        Set(ByVal Value As Boolean)
            proIsServiceProvider = Value
        End Set
    End Property

    ''' <summary>
    ''' Writable for the same reason as IsAdvisor_Orig; matching it to IsServiceProvider before
    ''' Update skips the service-provider reassignment.
    ''' </summary>
    Public Property IsServiceProvider_Orig() As Boolean
        Get
            Return proIsServiceProvider_orig
        End Get
        Set(ByVal Value As Boolean)
            proIsServiceProvider_orig = Value
        End Set
    End Property

    Public Property IsTrial() As Boolean
        Get
            Return proIsTrial
        End Get
        Set(ByVal Value As Boolean)
            proIsTrial = Value
        End Set
    End Property

    Public Property IsProspect() As Boolean
        Get
            Return proIsProspect
        End Get
        Set(ByVal Value As Boolean)
            proIsProspect = Value
        End Set
    End Property

    Public Property IsBetaTester() As Boolean
        Get
            Return proIsBetaTester
        End Get
        Set(ByVal Value As Boolean)
            proIsBetaTester = Value
        End Set
    End Property

    Public Property HostProviderID() As Integer
        Get
            Return proHostProviderID
        End Get
        Set(ByVal Value As Integer)
            proHostProviderID = Value
        End Set
    End Property

    Public Property ServiceProviderID() As Integer
        Get
            Return proServiceProviderID
        End Get
        Set(ByVal Value As Integer)
            proServiceProviderID = Value
        End Set
    End Property

    Public Property AffiliateID() As Integer
        Get
            Return proAffiliateID
        End Get
        Set(ByVal Value As Integer)
            proAffiliateID = Value
        End Set
    End Property

    ''' <summary>
    ''' The only property setter in the class that marks a field dirty.
    ''' </summary>
    Public Property AdvisorID() As Integer
        Get
            Return proAdvisorID
        End Get
        Set(ByVal Value As Integer)
            proAdvisorID = Value
            IsDirtyAdvisorID = True
        End Set
    End Property

    Public Property Referral() As String
        Get
            Return proReferral
        End Get
        Set(ByVal Value As String)
            proReferral = Value
        End Set
    End Property

    Public Property CompanyEIN() As String
        Get
            Return proCompanyEIN
        End Get
        Set(ByVal Value As String)
            proCompanyEIN = Value
        End Set
    End Property

    Public Property CustomerPIN() As String
        Get
            Return proCustomerPIN
        End Get
        Set(ByVal Value As String)
            proCustomerPIN = Value
        End Set
    End Property

    Public Property ProductCode() As String
        Get
            Return proProductCode
        End Get
        Set(ByVal Value As String)
            proProductCode = Value
        End Set
    End Property

    Public Property CreateDate() As Date
        Get
            Return proCreateDate
        End Get
        Set(ByVal Value As Date)
            proCreateDate = Value
        End Set
    End Property

    Public Property ModifiedDate() As Date
        Get
            Return proModifiedDate
        End Get
        Set(ByVal Value As Date)
            proModifiedDate = Value
        End Set
    End Property

    Public Property ModifiedBy() As Integer
        Get
            Return proModifiedBy
        End Get
        Set(ByVal Value As Integer)
            proModifiedBy = Value
        End Set
    End Property

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Loads the row by ID through LoadByCustomerID, which loads the related collections whenever
    ''' the row is found; QuickLoad is only remembered for later CustomerID assignments.
    ''' </summary>
    Public Sub New(ByVal CustomerID As Integer, Optional ByVal QuickLoad As Boolean = False)
        proQuickLoad = QuickLoad
        LoadByCustomerID(CustomerID)
    End Sub

    ''' <summary>
    ''' Looks the customer up by name through efs_GETtblCustomer_1 and fills the same fields as
    ''' LoadByCustomerID; when several rows come back, only the first is used.
    ''' </summary>
    Public Sub New(ByVal CustomerName As String)
        Dim dbConn As SqlConnection = Nothing
        Dim dbRead As SqlDataReader = Nothing
        Dim dbParam As SqlParameter = Nothing

        Try
            ' If the returned connection is not open, Exception gets a generic message and is
            ' thrown so the Catch below stores it.
            dbConn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If dbConn.State <> ConnectionState.Open Then
                Exception = New Exception("Can not connect to the database.")
                Throw Exception
            End If

            Dim dbComm As SqlCommand = dbConn.CreateCommand
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "Name"
                .SqlDbType = SqlDbType.NVarChar
                .SqlValue = CustomerName
            End With
            dbComm.Parameters.Add(dbParam)
            With dbComm
                .CommandTimeout = 120
                .CommandText = "efs_GETtblCustomer_1"
                .CommandType = CommandType.StoredProcedure
            End With

            dbRead = dbComm.ExecuteReader

            ' HasRows guards the single Read. With no match every field keeps its initial value
            ' and Exception stays Nothing, so callers detect a miss by CustomerID still being -1.
            If dbRead.HasRows Then
                dbRead.Read()
                ' The related collections are loaded before the scalar columns are read, so a
                ' failing collection leaves Name and the other fields at their initial values.
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("CustomerID")) Then
                    proCustomerID = CInt(dbRead.Item(dbRead.GetOrdinal("CustomerID")))
                    tblActivationCompanyFile = New clstblActivationCompanyFile("SELECT * FROM tblActivationCompanyFile WHERE CustomerID = " & proCustomerID.ToString)
                    If Not tblActivationCompanyFile.Exception Is Nothing Then Throw tblActivationCompanyFile.Exception
                    tblActivationWorkstation = New clstblActivationWorkstation("SELECT * FROM tblActivationWorkstation WHERE CustomerID = " & proCustomerID.ToString)
                    If Not tblActivationWorkstation.Exception Is Nothing Then Throw tblActivationWorkstation.Exception
                    tblContact = New clstblContact("SELECT tblContact.* FROM tblContact INNER JOIN tblCustomerContact ON tblContact.ContactID = tblCustomerContact.ContactID WHERE (tblCustomerContact.CustomerID = " & proCustomerID.ToString & ") ORDER BY tblContact.Name")
                    If Not tblContact.Exception Is Nothing Then Throw tblContact.Exception
                    tblCustomerPurchases = New clstblCustomerPurchases("SELECT * FROM tblCustomerPurchases WHERE CustomerID = " & proCustomerID.ToString & " ORDER BY ProductID, PurchaseDate")
                    If Not tblCustomerPurchases.Exception Is Nothing Then Throw tblCustomerPurchases.Exception
                    tblAuthorizedEntity = New clstblAuthorizedEntity(proCustomerID)
                    If Not tblAuthorizedEntity.Exception Is Nothing Then Throw tblAuthorizedEntity.Exception
                    MyAuthorizedEntities = New clstblAuthorizedEntity
                    MyAuthorizedEntities.LoadAssigned(proCustomerID)
                    If Not tblAuthorizedEntity.Exception Is Nothing Then Throw tblAuthorizedEntity.Exception
                    ConnectionPools.LoadAssigned(proCustomerID)
                    If Not ConnectionPools.Exception Is Nothing Then Throw ConnectionPools.Exception
                    tblCustomerCookie = New clstblCustomerCookie(proCustomerID)
                    If Not tblCustomerCookie.Exception Is Nothing Then Throw tblCustomerCookie.Exception
                    tblHostSQLInstanceID = New clstblHostSQLInstanceID(proCustomerID)
                    If Not tblHostSQLInstanceID.Exception Is Nothing Then Throw tblHostSQLInstanceID.Exception
                    tblCustomerADDSLogins = New clstblCustomerADDSLogin(proCustomerID)
                    If Not tblCustomerADDSLogins.Exception Is Nothing Then Throw tblCustomerADDSLogins.Exception
                    ' The CustomerID property returns proCustomerID, which was assigned just
                    ' above, so this is the same ID the other collections use.
                    tblCustomerQuickBooksInfo = New clstblCustomerQuickBooksInfo(CustomerID)
                    If Not tblCustomerQuickBooksInfo.Exception Is Nothing Then Throw tblCustomerQuickBooksInfo.Exception
                    tblCustomerLoginPage = New clstblCustomerLoginPage_row(proCustomerID)
                    If Not tblCustomerLoginPage.Exception Is Nothing Then Throw tblCustomerLoginPage.Exception
                End If

                ' Each column is copied only when it is not NULL, so a NULL keeps the field's
                ' initial value instead of becoming an empty string or zero. GetOrdinal throws if
                ' the result lacks a column, which skips the remaining assignments.
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("Name")) Then proName = CStr(dbRead.Item(dbRead.GetOrdinal("Name")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("Address1")) Then proAddress1 = CStr(dbRead.Item(dbRead.GetOrdinal("Address1")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("Address2")) Then proAddress2 = CStr(dbRead.Item(dbRead.GetOrdinal("Address2")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("Address3")) Then proAddress3 = CStr(dbRead.Item(dbRead.GetOrdinal("Address3")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("Address4")) Then proAddress4 = CStr(dbRead.Item(dbRead.GetOrdinal("Address4")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("City")) Then proCity = CStr(dbRead.Item(dbRead.GetOrdinal("City")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("State")) Then proState = CStr(dbRead.Item(dbRead.GetOrdinal("State")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("ZipCode")) Then proZipCode = CStr(dbRead.Item(dbRead.GetOrdinal("ZipCode")))
                ' The snapshot is taken together with the value so that a following Update sees no
                ' change.
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("IsAdvisor")) Then
                    proIsAdvisor = CBool(dbRead.Item(dbRead.GetOrdinal("IsAdvisor")))
                    proIsAdvisor_orig = proIsAdvisor
                End If
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("IsAffiliate")) Then proIsAffiliate = CBool(dbRead.Item(dbRead.GetOrdinal("IsAffiliate")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("IsCustomer")) Then proIsCustomer = CBool(dbRead.Item(dbRead.GetOrdinal("IsCustomer")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("IsHostProvider")) Then proIsHostProvider = CBool(dbRead.Item(dbRead.GetOrdinal("IsHostProvider")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("IsServiceProvider")) Then
                    proIsServiceProvider = CBool(dbRead.Item(dbRead.GetOrdinal("IsServiceProvider")))
                    proIsServiceProvider_orig = proIsServiceProvider
                End If
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("IsBetaTester")) Then proIsBetaTester = CBool(dbRead.Item(dbRead.GetOrdinal("IsBetaTester")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("IsTrial")) Then proIsTrial = CBool(dbRead.Item(dbRead.GetOrdinal("IsTrial")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("IsProspect")) Then proIsProspect = CBool(dbRead.Item(dbRead.GetOrdinal("IsProspect")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("HostProviderID")) Then proHostProviderID = CInt(dbRead.Item(dbRead.GetOrdinal("HostProviderID")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("ServiceProviderID")) Then proServiceProviderID = CInt(dbRead.Item(dbRead.GetOrdinal("ServiceProviderID")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("AffiliateID")) Then proAffiliateID = CInt(dbRead.Item(dbRead.GetOrdinal("AffiliateID")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("AdvisorID")) Then proAdvisorID = CInt(dbRead.Item(dbRead.GetOrdinal("AdvisorID")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("Referral")) Then proReferral = CStr(dbRead.Item(dbRead.GetOrdinal("Referral")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("CompanyEIN")) Then proCompanyEIN = CStr(dbRead.Item(dbRead.GetOrdinal("CompanyEIN")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("PIN")) Then proCustomerPIN = CStr(dbRead.Item(dbRead.GetOrdinal("PIN")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("ProductCode")) Then proProductCode = CStr(dbRead.Item(dbRead.GetOrdinal("ProductCode")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("CreateDate")) Then proCreateDate = CDate(dbRead.Item(dbRead.GetOrdinal("CreateDate")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("ModifiedDate")) Then proModifiedDate = CDate(dbRead.Item(dbRead.GetOrdinal("ModifiedDate")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("ModifiedBy")) Then proModifiedBy = CInt(dbRead.Item(dbRead.GetOrdinal("ModifiedBy")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("NameKey")) Then proNameKey = CStr(dbRead.Item(dbRead.GetOrdinal("NameKey")))
            End If
        Catch ex As Exception
            Exception = ex
        Finally
            ' dbRead is still Nothing when the failure happened before ExecuteReader; the empty
            ' Catch absorbs that so the connection below is still closed.
            Try
                dbRead.Close()
            Catch ex As Exception
            End Try
            Try
                dbConn.Close()
            Catch ex As Exception
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Creates the customer through efs_INStblCustomer_1 and takes the new CustomerID from the
    ''' first column of the first row returned. NameKey, ModifiedBy, PIN and ProductCode are not
    ''' sent.
    ''' </summary>
    Public Sub Insert()
        Dim dbConn As SqlConnection = Nothing
        Dim dbDataReader As SqlDataReader = Nothing
        Dim dbParam As SqlParameter

        Try
            dbConn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If dbConn.State <> ConnectionState.Open Then
                Exception = New Exception("Can not connect to the database.")
                Throw Exception
            End If

            Dim dbCmd As SqlCommand = dbConn.CreateCommand
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "Name"
                .SqlDbType = SqlDbType.NVarChar
                .SqlValue = proName
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "Address1"
                .SqlDbType = SqlDbType.NVarChar
                .SqlValue = proAddress1
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "Address2"
                .SqlDbType = SqlDbType.NVarChar
                ' The optional text fields (Address2 to Address4, Referral, CompanyEIN) go in as
                ' NULL when empty, while Name, Address1, City, State and ZipCode are sent even
                ' when they are empty strings.
                If proAddress2.Length > 0 Then
                    .SqlValue = proAddress2
                Else
                    .SqlValue = DBNull.Value
                End If
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "Address3"
                .SqlDbType = SqlDbType.NVarChar
                If proAddress3.Length > 0 Then
                    .SqlValue = proAddress3
                Else
                    .SqlValue = DBNull.Value
                End If
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "Address4"
                .SqlDbType = SqlDbType.NVarChar
                If proAddress4.Length > 0 Then
                    .SqlValue = proAddress4
                Else
                    .SqlValue = DBNull.Value
                End If
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "City"
                .SqlDbType = SqlDbType.NVarChar
                .SqlValue = proCity
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "State"
                ' State is typed as fixed-length Char, unlike the NVarChar text fields.
                .SqlDbType = SqlDbType.Char
                .SqlValue = proState
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "ZipCode"
                .SqlDbType = SqlDbType.NVarChar
                .SqlValue = proZipCode
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "IsAdvisor"
                .SqlDbType = SqlDbType.Bit
                .SqlValue = proIsAdvisor
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "IsAffiliate"
                .SqlDbType = SqlDbType.Bit
                .SqlValue = proIsAffiliate
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "IsCustomer"
                .SqlDbType = SqlDbType.Bit
                .SqlValue = proIsCustomer
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "IsHostProvider"
                .SqlDbType = SqlDbType.Bit
                .SqlValue = proIsHostProvider
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "IsServiceProvider"
                .SqlDbType = SqlDbType.Bit
                .SqlValue = proIsServiceProvider
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "IsTrial"
                .SqlDbType = SqlDbType.Bit
                .SqlValue = proIsTrial
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "IsProspect"
                .SqlDbType = SqlDbType.Bit
                .SqlValue = proIsProspect
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "IsDeveloper"
                .SqlDbType = SqlDbType.Bit
                .SqlValue = proIsDeveloper
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "IsSeminar"
                .SqlDbType = SqlDbType.Bit
                .SqlValue = proIsSeminar
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "HostProviderID"
                .SqlDbType = SqlDbType.Int
                .SqlValue = proHostProviderID
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "ServiceProviderID"
                .SqlDbType = SqlDbType.Int
                .SqlValue = proServiceProviderID
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "AffiliateID"
                .SqlDbType = SqlDbType.Int
                .SqlValue = proAffiliateID
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "AdvisorID"
                .SqlDbType = SqlDbType.Int
                .SqlValue = proAdvisorID
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "Referral"
                .SqlDbType = SqlDbType.NVarChar
                If proReferral.Length > 0 Then
                    .SqlValue = proReferral
                Else
                    .SqlValue = DBNull.Value
                End If
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "CompanyEIN"
                .SqlDbType = SqlDbType.NVarChar
                If proCompanyEIN.Length > 0 Then
                    .SqlValue = proCompanyEIN
                Else
                    .SqlValue = DBNull.Value
                End If
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "IsBetaTester"
                .SqlDbType = SqlDbType.Bit
                .SqlValue = proIsBetaTester
            End With
            dbCmd.Parameters.Add(dbParam)

            With dbCmd
                .CommandTimeout = 120
                .CommandText = "efs_INStblCustomer_1"
                .CommandType = CommandType.StoredProcedure
            End With

            ' If the procedure returns no row, Item(0) throws, the Catch stores it and
            ' proCustomerID keeps its prior value. The related collections are not loaded here;
            ' Refresh after a successful insert fills them.
            dbDataReader = dbCmd.ExecuteReader
            dbDataReader.Read()
            proCustomerID = CInt(dbDataReader.Item(0))
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                dbDataReader.Close()
            Catch ex As Exception
            End Try
            Try
                dbConn.Close()
            Catch ex As Exception
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Writes the editable fields through efs_UPDtblCustomer_1, keyed by proCustomerID. After that
    ''' it handles advisor and service-provider flags that went from True to False since the last
    ''' load.
    ''' </summary>
    Public Sub Update()
        Exception = Nothing

        Dim dbConn As SqlConnection = Nothing
        Dim dbCmd As SqlCommand = Nothing
        Dim dbParam As SqlParameter
        Dim Args As String = String.Empty

        Try
            dbConn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If dbConn.State <> ConnectionState.Open Then
                Exception = New Exception("Can not connect to the database.")
                Throw Exception
            End If

            dbCmd = dbConn.CreateCommand
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "CustomerID"
                .SqlDbType = SqlDbType.Int
                .SqlValue = proCustomerID
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "Name"
                .SqlDbType = SqlDbType.NVarChar
                .SqlValue = proName
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "Address1"
                .SqlDbType = SqlDbType.NVarChar
                .SqlValue = proAddress1
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "Address2"
                .SqlDbType = SqlDbType.NVarChar
                If proAddress2.Length > 0 Then
                    .SqlValue = proAddress2
                Else
                    .SqlValue = DBNull.Value
                End If
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "Address3"
                .SqlDbType = SqlDbType.NVarChar
                If proAddress3.Length > 0 Then
                    .SqlValue = proAddress3
                Else
                    .SqlValue = DBNull.Value
                End If
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "Address4"
                .SqlDbType = SqlDbType.NVarChar
                If proAddress4.Length > 0 Then
                    .SqlValue = proAddress4
                Else
                    .SqlValue = DBNull.Value
                End If
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "City"
                .SqlDbType = SqlDbType.NVarChar
                .SqlValue = proCity
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "State"
                .SqlDbType = SqlDbType.Char
                .SqlValue = proState
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "ZipCode"
                .SqlDbType = SqlDbType.NVarChar
                .SqlValue = proZipCode
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "IsAdvisor"
                .SqlDbType = SqlDbType.Bit
                .SqlValue = proIsAdvisor
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "IsAffiliate"
                .SqlDbType = SqlDbType.Bit
                .SqlValue = proIsAffiliate
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "IsCustomer"
                .SqlDbType = SqlDbType.Bit
                .SqlValue = proIsCustomer
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "IsHostProvider"
                .SqlDbType = SqlDbType.Bit
                .SqlValue = proIsHostProvider
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "IsServiceProvider"
                .SqlDbType = SqlDbType.Bit
                .SqlValue = proIsServiceProvider
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "IsTrial"
                .SqlDbType = SqlDbType.Bit
                .SqlValue = proIsTrial
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "IsProspect"
                .SqlDbType = SqlDbType.Bit
                .SqlValue = proIsProspect
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "IsDeveloper"
                .SqlDbType = SqlDbType.Bit
                .SqlValue = proIsDeveloper
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "IsSeminar"
                .SqlDbType = SqlDbType.Bit
                .SqlValue = proIsSeminar
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "HostProviderID"
                .SqlDbType = SqlDbType.Int
                .SqlValue = proHostProviderID
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "ServiceProviderID"
                .SqlDbType = SqlDbType.Int
                .SqlValue = proServiceProviderID
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "AffiliateID"
                .SqlDbType = SqlDbType.Int
                .SqlValue = proAffiliateID
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "AdvisorID"
                .SqlDbType = SqlDbType.Int
                .SqlValue = proAdvisorID
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "Referral"
                .SqlDbType = SqlDbType.NVarChar
                If proReferral.Length > 0 Then
                    .SqlValue = proReferral
                Else
                    .SqlValue = DBNull.Value
                End If
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "CompanyEIN"
                .SqlDbType = SqlDbType.NVarChar
                If proCompanyEIN.Length > 0 Then
                    .SqlValue = proCompanyEIN
                Else
                    .SqlValue = DBNull.Value
                End If
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "ModifiedBy"
                .SqlDbType = SqlDbType.Int
                ' ModifiedBy is sent as held: the loaded or assigned value, or -1 if neither
                ' happened.
                .SqlValue = proModifiedBy
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "NameKey"
                .SqlDbType = SqlDbType.NVarChar
                ' NameKey is sent as the string itself, so an empty value is stored as an empty
                ' string rather than NULL.
                .SqlValue = proNameKey
            End With
            dbCmd.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "IsBetaTester"
                .SqlDbType = SqlDbType.Bit
                .SqlValue = proIsBetaTester
            End With
            dbCmd.Parameters.Add(dbParam)

            With dbCmd
                .CommandTimeout = 120
                .CommandText = "efs_UPDtblCustomer_1"
                .CommandType = CommandType.StoredProcedure
                .ExecuteNonQuery()
            End With

            'proIsAdvisor, proIsAdvisor_orig
            If proIsAdvisor <> proIsAdvisor_orig And proIsAdvisor_orig Then
                ' VB's And evaluates both sides, and the test passes only for a True-to-False
                ' change. The notification runs before the reassignment because it lists customers
                ' whose AdvisorID is still this customer's ID; after the UPDATE below none would
                ' match. A mail failure is stored in Exception but does not stop the steps that
                ' follow.
                SendAdvisorDropNotification()

                With dbCmd
                    ' The stored-procedure parameters are cleared so the same command can run
                    ' plain SQL text.
                    .Parameters.Clear()
                    .CommandTimeout = 120
                    ' Customers advised by this one are pointed at 332, the same value the ID
                    ' fields start with.
                    .CommandText = "UPDATE tblCustomer SET AdvisorID = 332 WHERE AdvisorID = " & proCustomerID.ToString
                    .CommandType = CommandType.Text
                    .ExecuteNonQuery()

                    .CommandTimeout = 120
                    ' Removes the authorization rows whose AuthorizedEntityID equals this
                    ' customer's ID.
                    .CommandText = "DELETE FROM tblAuthorizedEntity WHERE AuthorizedEntityID = " & proCustomerID.ToString
                    .CommandType = CommandType.Text
                    .ExecuteNonQuery()
                End With
                ' Updating the snapshot stops a second Update from repeating the notification and
                ' reassignment.
                proIsAdvisor_orig = proIsAdvisor
            End If
            'proIsServiceProvider, proIsServiceProvider_orig
            If proIsServiceProvider <> proIsServiceProvider_orig And proIsServiceProvider_orig Then
                ' Same True-to-False test for service providers, without a notification: dependent
                ' customers get ServiceProviderID 332 and the same authorization rows are removed.
                With dbCmd
                    .Parameters.Clear()
                    .CommandTimeout = 120
                    .CommandText = "UPDATE tblCustomer SET ServiceProviderID = 332 WHERE ServiceProviderID = " & proCustomerID.ToString
                    .CommandType = CommandType.Text
                    .ExecuteNonQuery()

                    .CommandTimeout = 120
                    .CommandText = "DELETE FROM tblAuthorizedEntity WHERE AuthorizedEntityID = " & proCustomerID.ToString
                    .CommandType = CommandType.Text
                    .ExecuteNonQuery()
                End With
                proIsServiceProvider_orig = proIsServiceProvider
            End If

        Catch ex As Exception
            ' A failing step skips the ones after it. The statements are separate commands with no
            ' transaction, so those that already ran stay applied.
            Exception = ex
        Finally
            Try
                dbConn.Close()
            Catch ex As Exception
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the record for proCustomerID through efs_DELtblCustomer. The object's fields and
    ''' collections are left as they were, and Exception is not cleared first.
    ''' </summary>
    Public Sub Delete()
        Dim dbConn As SqlConnection = Nothing
        Dim dbCmd As SqlCommand
        Dim dbParam As SqlParameter

        Try
            dbConn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If dbConn.State <> ConnectionState.Open Then
                Exception = New Exception("Can not connect to the database.")
                Throw Exception
            End If

            dbCmd = dbConn.CreateCommand
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "CustomerID"
                .SqlDbType = SqlDbType.Int
                .SqlValue = proCustomerID
            End With
            dbCmd.Parameters.Add(dbParam)
            With dbCmd
                .CommandTimeout = 120
                .CommandText = "efs_DELtblCustomer"
                .CommandType = CommandType.StoredProcedure
                .ExecuteNonQuery()
            End With

        Catch ex As Exception
            Exception = ex
        Finally
            Try
                dbConn.Close()
            Catch ex As Exception
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Builds a multi-line text summary. The hosting lines appear only when tblCustomerPurchases
    ''' reports a positive eFAACTProductID, and the hosted login lines only when it equals 2.
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Clearing Exception here discards any error left by an earlier call, even though this
        ' method opens no connection of its own.
        Exception = Nothing
        Dim Ret As String = String.Empty
        ' Example output lines, each ending in CRLF: "Customer: Acme", "Address: 1 Main St, Floor
        ' 2", "Springfield, IL 62701", "Customer Purchase ID: 1201".
        Ret &= "Customer: " & proName & vbCrLf
        Ret &= "Address: " & proAddress1
        If proAddress2.Length > 0 Then Ret &= ", " & proAddress2
        If proAddress3.Length > 0 Then Ret &= ", " & proAddress3
        If proAddress4.Length > 0 Then Ret &= ", " & proAddress4
        Ret &= vbCrLf & proCity & ", " & proState & " " & proZipCode & vbCrLf

        Ret &= "Customer Purchase ID: " & proCustomerID & vbCrLf

        ' A zero or negative product ID gives only the name, address and ID lines.
        If tblCustomerPurchases.eFAACTProductID > 0 Then
            Ret &= "Product Code: " & proProductCode & vbCrLf
            Ret &= "PIN: " & proCustomerPIN & vbCrLf

            Ret &= "SQL Instance ID: " & tblHostSQLInstanceID.SQLInstanceID & vbCrLf

            ' A ServerID of 0 or less skips the hosted-server line.
            If tblHostSQLInstanceID.ServerID > 0 Then
                Dim HostedServers As New clsHostedServers
                Dim PortNumber As String = String.Empty
                ' The port comes from the activation company-file entry keyed by this customer's
                ' ID; with no such entry the server line ends with a bare colon.
                If tblActivationCompanyFile.ContainsKey(proCustomerID) Then
                    PortNumber = tblActivationCompanyFile.Item(proCustomerID).PortNumber
                End If
                Ret &= "Hosted Server: " & HostedServers.Item(tblHostSQLInstanceID.ServerID).DomainName & "\" & HostedServers.Item(tblHostSQLInstanceID.ServerID).ServerIPAddress & ":" & PortNumber & vbCrLf
            End If

            ' Product 2 adds a username built from a fixed prefix and the PIN, and a password
            ' built from a fixed prefix and the first seven ProductCode characters.
            If tblCustomerPurchases.eFAACTProductID = 2 Then
                Ret &= "Hosted Username: eF" & proCustomerPIN & vbCrLf
                ' A ProductCode shorter than seven characters makes Substring throw; ToString has
                ' no handler, so the exception reaches the caller.
                Ret &= "Hosted Password: eF_HOSTED_PASSWORD_PREFIX_" & proProductCode.Substring(0, 7) & vbCrLf
            End If
        End If
        Return Ret
    End Function


    Public Property IsDeveloper() As Boolean
        Get
            Return proIsDeveloper
        End Get
        Set(ByVal Value As Boolean)
            proIsDeveloper = Value
        End Set
    End Property

    Public Property IsSeminar() As Boolean
        Get
            Return proIsSeminar
        End Get
        Set(ByVal Value As Boolean)
            proIsSeminar = Value
        End Set
    End Property

    ''' <summary>
    ''' Converts the customer between hosted and in-house modes and then reloads the object. Product
    ''' 1 converts to in-house under the same ID; any other value converts to hosted under a new ID
    ''' from GetNextHostedCustomerID, and the reload then moves the object to that ID.
    ''' </summary>
    Public Sub SwitchHostingStatus(ByVal New_ProductID As Integer, Optional ByVal ServerID As Integer = -1)
        Exception = Nothing
        Dim dbConn As SqlConnection = Nothing
        Dim dbComm As SqlCommand = Nothing

        ' Starts as the current ID so the reload in Finally targets the same customer unless the
        ' hosted branch replaces it.
        Dim NextID As Integer = CustomerID

        Try
            dbConn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If dbConn.State <> ConnectionState.Open Then
                Exception = New Exception("Can not connect to the database.")
                Throw Exception
            End If
            dbComm = dbConn.CreateCommand
            With dbComm
                .CommandTimeout = 120
                ' Only 1 selects the in-house conversion; every other product ID takes the hosted
                ' branch.
                If New_ProductID = 1 Then
                    ' A non-empty NameKey is cleared and saved first. Update reports through
                    ' Exception without throwing, so the conversion below runs even if that save
                    ' failed.
                    If proNameKey.Length > 0 Then
                        proNameKey = String.Empty
                        Update()
                    End If
                    .CommandText = "efs_ConvertFromHostedToInHouse"
                    Dim dbParam As New SqlParameter
                    With dbParam
                        .ParameterName = "CustomerID"
                        .SqlDbType = SqlDbType.Int
                        .SqlValue = proCustomerID
                    End With
                    dbComm.Parameters.Add(dbParam)
                Else
                    .CommandText = "efs_ConvertFromInHostedToHosted"
                    Dim dbParam As New SqlParameter
                    With dbParam
                        .ParameterName = "OldCustomerID"
                        .SqlDbType = SqlDbType.Int
                        .SqlValue = proCustomerID
                    End With
                    dbComm.Parameters.Add(dbParam)
                    Dim Cust As New clstblCustomer
                    ' NextID is replaced before the procedure runs, so a failed conversion still
                    ' reloads from the new ID. A load that finds no row leaves every field,
                    ' CustomerID included, as it was.
                    NextID = Cust.GetNextHostedCustomerID(False)
                    dbParam = New SqlParameter
                    With dbParam
                        .ParameterName = "NewCustomerID"
                        .SqlDbType = SqlDbType.Int
                        .SqlValue = NextID
                    End With
                    dbComm.Parameters.Add(dbParam)
                End If
                ' CommandType is set after the branch so it covers both procedures.
                .CommandType = CommandType.StoredProcedure
                .ExecuteNonQuery()
            End With
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                dbConn.Close()
            Catch ex As Exception
            End Try
            ' The reload runs in Finally, after success or failure alike. Because LoadByCustomerID
            ' clears Exception first, the value left afterwards is the reload's own result.
            LoadByCustomerID(NextID)
        End Try
    End Sub

    ''' <summary>
    ''' Asks efs_SwitchPINandProductCode for new values and stores them in the fields, so the object
    ''' reflects them without a reload.
    ''' </summary>
    Public Sub SwitchPinAndProductCode()
        Exception = Nothing
        Dim dbConn As SqlConnection = Nothing
        Dim dbReader As SqlDataReader = Nothing

        Try
            dbConn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If dbConn.State <> ConnectionState.Open Then
                Exception = New Exception("Can not connect to the database.")
                Throw Exception
            End If
            Dim dbComm As SqlCommand = dbConn.CreateCommand
            Dim dbParam As New SqlParameter
            With dbParam
                .ParameterName = "CustomerID"
                .SqlDbType = SqlDbType.Int
                .SqlValue = proCustomerID
            End With
            With dbComm
                .CommandTimeout = 120
                .CommandText = "efs_SwitchPINandProductCode"
                .CommandType = CommandType.StoredProcedure
                .Parameters.Add(dbParam)
            End With

            dbReader = dbComm.ExecuteReader
            dbReader.Read()
            ' Column 0 is the PIN and column 1 the ProductCode from the first row. No row makes
            ' Item throw, which leaves both fields unchanged.
            proCustomerPIN = CStr(dbReader.Item(0))
            proProductCode = CStr(dbReader.Item(1))

        Catch ex As Exception
            Exception = ex
        Finally
            Try
                dbReader.Close()
            Catch ex As Exception
            End Try
            Try
                dbConn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Clears the flag that the AdvisorID setter raises.
    ''' </summary>
    Public Sub ResetDirty()
        IsDirtyAdvisorID = False
    End Sub

    ''' <summary>
    ''' Reads ServerIPAddress for the ServerID held by tblHostSQLInstanceID at call time, so the
    ''' related collections must already be loaded. An empty string comes back on any failure, with
    ''' the error in Exception.
    ''' </summary>
    Private Function GetServerExternalIP() As String
        Dim g_IPAddress As String = String.Empty
        Dim dbConn As SqlConnection = Nothing
        Dim dbReader As SqlDataReader = Nothing
        Try
            dbConn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If dbConn.State <> ConnectionState.Open Then
                ' This throw does not assign Exception first; the Catch stores it anyway.
                Throw New Exception("Can't connect to database...")
            End If

            Dim dbComm As SqlCommand = dbConn.CreateCommand
            With dbComm
                .CommandTimeout = 120
                .CommandText = "SELECT ServerIPAddress FROM tblHostServers WHERE ServerID = " & tblHostSQLInstanceID.ServerID
                .CommandType = CommandType.Text
            End With
            dbReader = dbComm.ExecuteReader
            dbReader.Read()
            ' Only the first row is read. With no row, Read returns False, the Item access throws
            ' and the result stays empty.
            g_IPAddress = CStr(dbReader.Item(dbReader.GetOrdinal("ServerIPAddress")))
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                dbReader.Close()
            Catch ex As Exception
            End Try
            Try
                dbConn.Close()
            Catch ex As Exception
            End Try
        End Try
        Return g_IPAddress
    End Function

    ''' <summary>
    ''' Reloads from the database using the current ID. Unsaved edits are overwritten for every
    ''' column the row holds non-NULL; IsDeveloper, IsSeminar and fields with NULL columns keep
    ''' their edited values.
    ''' </summary>
    Public Sub Refresh()
        LoadByCustomerID(proCustomerID)
    End Sub

    ''' <summary>
    ''' Shared loader for the ID constructor, Refresh and SwitchHostingStatus: reads the
    ''' efv_Customer view row, rebuilds the related collections, then copies the non-NULL columns
    ''' into the fields.
    ''' </summary>
    Private Sub LoadByCustomerID(ByVal CustomerID As Integer)
        Exception = Nothing
        Dim dbConn As SqlConnection = Nothing
        Dim dbRead As SqlDataReader = Nothing

        Try
            dbConn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If dbConn.State <> ConnectionState.Open Then
                Exception = New Exception("Can not connect to the database.")
                Throw Exception
            End If

            Dim dbComm As SqlCommand = dbConn.CreateCommand
            With dbComm
                .CommandTimeout = 120
                .CommandText = "SELECT * FROM efv_Customer WHERE CustomerID = " & CustomerID
                .CommandType = CommandType.Text
            End With
            dbRead = dbComm.ExecuteReader
            ' With no matching row nothing is changed and Exception stays Nothing.
            If dbRead.HasRows Then
                dbRead.Read()
                ' When the ID column is NULL the collections are skipped, but the scalar columns
                ' below are still copied.
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("CustomerID")) Then
                    proCustomerID = CInt(dbRead.Item(dbRead.GetOrdinal("CustomerID")))
                    tblActivationCompanyFile = New clstblActivationCompanyFile("SELECT * FROM tblActivationCompanyFile WHERE CustomerID = " & proCustomerID.ToString)
                    If Not tblActivationCompanyFile.Exception Is Nothing Then Throw tblActivationCompanyFile.Exception
                    tblActivationWorkstation = New clstblActivationWorkstation("SELECT * FROM tblActivationWorkstation WHERE CustomerID = " & proCustomerID.ToString)
                    If Not tblActivationWorkstation.Exception Is Nothing Then Throw tblActivationWorkstation.Exception
                    tblContact = New clstblContact("SELECT tblContact.* FROM tblContact INNER JOIN tblCustomerContact ON tblContact.ContactID = tblCustomerContact.ContactID WHERE (tblCustomerContact.CustomerID = " & proCustomerID.ToString & ") ORDER BY tblContact.Name")
                    If Not tblContact.Exception Is Nothing Then Throw tblContact.Exception
                    tblCustomerPurchases = New clstblCustomerPurchases("SELECT * FROM tblCustomerPurchases WHERE CustomerID = " & proCustomerID.ToString & " ORDER BY ProductID, PurchaseDate")
                    If Not tblCustomerPurchases.Exception Is Nothing Then Throw tblCustomerPurchases.Exception
                    tblAuthorizedEntity = New clstblAuthorizedEntity(proCustomerID)
                    If Not tblAuthorizedEntity.Exception Is Nothing Then Throw tblAuthorizedEntity.Exception
                    MyAuthorizedEntities = New clstblAuthorizedEntity
                    MyAuthorizedEntities.LoadAssigned(proCustomerID)
                    If Not tblAuthorizedEntity.Exception Is Nothing Then Throw tblAuthorizedEntity.Exception
                    ConnectionPools.LoadAssigned(proCustomerID)
                    If Not ConnectionPools.Exception Is Nothing Then Throw ConnectionPools.Exception
                    tblCustomerCookie = New clstblCustomerCookie(proCustomerID)
                    If Not tblCustomerCookie.Exception Is Nothing Then Throw tblCustomerCookie.Exception
                    tblHostSQLInstanceID = New clstblHostSQLInstanceID(proCustomerID)
                    If Not tblHostSQLInstanceID.Exception Is Nothing Then Throw tblHostSQLInstanceID.Exception
                    tblCustomerADDSLogins = New clstblCustomerADDSLogin(proCustomerID)
                    If Not tblCustomerADDSLogins.Exception Is Nothing Then Throw tblCustomerADDSLogins.Exception
                    ' Uses the parameter, which equals the ID just read, since the query filtered
                    ' on it.
                    tblCustomerQuickBooksInfo = New clstblCustomerQuickBooksInfo(CustomerID)
                    If Not tblCustomerQuickBooksInfo.Exception Is Nothing Then Throw tblCustomerQuickBooksInfo.Exception
                    tblCustomerLoginPage = New clstblCustomerLoginPage_row(proCustomerID)
                    If Not tblCustomerLoginPage.Exception Is Nothing Then Throw tblCustomerLoginPage.Exception
                End If

                ' Same NULL rule as in the name constructor: a NULL column keeps the field's
                ' existing value.
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("Name")) Then proName = CStr(dbRead.Item(dbRead.GetOrdinal("Name")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("Address1")) Then proAddress1 = CStr(dbRead.Item(dbRead.GetOrdinal("Address1")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("Address2")) Then proAddress2 = CStr(dbRead.Item(dbRead.GetOrdinal("Address2")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("Address3")) Then proAddress3 = CStr(dbRead.Item(dbRead.GetOrdinal("Address3")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("Address4")) Then proAddress4 = CStr(dbRead.Item(dbRead.GetOrdinal("Address4")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("City")) Then proCity = CStr(dbRead.Item(dbRead.GetOrdinal("City")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("State")) Then proState = CStr(dbRead.Item(dbRead.GetOrdinal("State")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("ZipCode")) Then proZipCode = CStr(dbRead.Item(dbRead.GetOrdinal("ZipCode")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("IsAdvisor")) Then
                    proIsAdvisor = CBool(dbRead.Item(dbRead.GetOrdinal("IsAdvisor")))
                    proIsAdvisor_orig = proIsAdvisor
                End If
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("IsAffiliate")) Then proIsAffiliate = CBool(dbRead.Item(dbRead.GetOrdinal("IsAffiliate")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("IsCustomer")) Then proIsCustomer = CBool(dbRead.Item(dbRead.GetOrdinal("IsCustomer")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("IsHostProvider")) Then proIsHostProvider = CBool(dbRead.Item(dbRead.GetOrdinal("IsHostProvider")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("IsServiceProvider")) Then
                    proIsServiceProvider = CBool(dbRead.Item(dbRead.GetOrdinal("IsServiceProvider")))
                    proIsServiceProvider_orig = proIsServiceProvider
                End If
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("IsTrial")) Then proIsTrial = CBool(dbRead.Item(dbRead.GetOrdinal("IsTrial")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("IsProspect")) Then proIsProspect = CBool(dbRead.Item(dbRead.GetOrdinal("IsProspect")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("IsBetaTester")) Then proIsBetaTester = CBool(dbRead.Item(dbRead.GetOrdinal("IsBetaTester")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("HostProviderID")) Then proHostProviderID = CInt(dbRead.Item(dbRead.GetOrdinal("HostProviderID")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("ServiceProviderID")) Then proServiceProviderID = CInt(dbRead.Item(dbRead.GetOrdinal("ServiceProviderID")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("AffiliateID")) Then proAffiliateID = CInt(dbRead.Item(dbRead.GetOrdinal("AffiliateID")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("AdvisorID")) Then proAdvisorID = CInt(dbRead.Item(dbRead.GetOrdinal("AdvisorID")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("Referral")) Then proReferral = CStr(dbRead.Item(dbRead.GetOrdinal("Referral")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("CompanyEIN")) Then proCompanyEIN = CStr(dbRead.Item(dbRead.GetOrdinal("CompanyEIN")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("PIN")) Then proCustomerPIN = CStr(dbRead.Item(dbRead.GetOrdinal("PIN")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("ProductCode")) Then proProductCode = CStr(dbRead.Item(dbRead.GetOrdinal("ProductCode")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("CreateDate")) Then proCreateDate = CDate(dbRead.Item(dbRead.GetOrdinal("CreateDate")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("ModifiedDate")) Then proModifiedDate = CDate(dbRead.Item(dbRead.GetOrdinal("ModifiedDate")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("ModifiedBy")) Then proModifiedBy = CInt(dbRead.Item(dbRead.GetOrdinal("ModifiedBy")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("NameKey")) Then proNameKey = CStr(dbRead.Item(dbRead.GetOrdinal("NameKey")))
            End If
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                dbRead.Close()
            Catch ex As Exception
            End Try
            Try
                dbConn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Moves this customer's contacts and purchases to a newly allocated hosted ID, deletes this
    ''' customer's row, and returns a row object for the new ID carrying over name, address, advisor
    ''' and affiliate. Returns Nothing if anything fails before that object is built.
    ''' </summary>
    Public Function TransferToTemplateCustomer() As clstblCustomer_row
        Exception = Nothing
        Dim Ret As clstblCustomer_row = Nothing
        Dim dbConn As SqlConnection = Nothing
        Dim dbComm As SqlCommand = Nothing
        Dim NewCustomerID As Integer = -1
        Try
            ' Contacts are reloaded first so the moves below see the current links rather than
            ' those from the last load.
            tblContact = New clstblContact("SELECT tblContact.* FROM tblContact INNER JOIN tblCustomerContact ON tblContact.ContactID = tblCustomerContact.ContactID WHERE (tblCustomerContact.CustomerID = " & proCustomerID.ToString & ") ORDER BY tblContact.Name")
            Dim nextid As New clstblCustomer
            NewCustomerID = nextid.GetNextHostedCustomerID(False)
            dbConn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If dbConn.State <> ConnectionState.Open Then
                Exception = New Exception("Can not connect to the database.")
                Throw Exception
            End If
            dbComm = dbConn.CreateCommand
            ' Links are copied to the new ID before the old ones are deleted, so a failure between
            ' the two loops leaves contacts linked to both IDs rather than to neither. Example:
            ' keys 88 and 90 with new ID 4567 insert the pairs (4567, 88) and (4567, 90).
            For Each i As Integer In tblContact.Keys
                With dbComm
                    .CommandTimeout = 120
                    .CommandText = "INSERT INTO tblCustomerContact(CustomerID, ContactID) VALUES(" & NewCustomerID.ToString & ", " & i.ToString & ")"
                    .ExecuteNonQuery()
                End With
            Next
            For Each i As Integer In tblContact.Keys
                With dbComm
                    .CommandTimeout = 120
                    .CommandText = "DELETE FROM tblCustomerContact WHERE CustomerID = " & proCustomerID.ToString & " AND ContactID = " & i.ToString
                    .ExecuteNonQuery()
                End With
            Next
            With dbComm
                .CommandTimeout = 120
                ' All purchases move, whatever the product; the overload below leaves some
                ' products behind.
                .CommandText = "UPDATE tblCustomerPurchases SET CustomerID = " & NewCustomerID.ToString & " WHERE CustomerID = " & proCustomerID.ToString
                .ExecuteNonQuery()
                .CommandTimeout = 120
                ' The old customer row is deleted before the new object is loaded. The statements
                ' run without a transaction, so an error after this point leaves the old customer
                ' gone.
                .CommandText = "DELETE FROM tblCustomer WHERE CustomerID = " & proCustomerID.ToString
                .ExecuteNonQuery()
            End With
            ' Ret is found by this load only if a customer row already exists at the new ID;
            ' otherwise Ret keeps ID -1 and its Update below is keyed by -1.
            Ret = New clstblCustomer_row(NewCustomerID, False)
            Ret.Name = proName
            Ret.Address1 = proAddress1
            Ret.Address2 = proAddress2
            Ret.Address3 = proAddress3
            Ret.Address4 = proAddress4
            ' AdvisorID goes through its setter, so Ret is marked dirty; these assignments
            ' overwrite what Ret's load read.
            Ret.AdvisorID = proAdvisorID
            Ret.AffiliateID = proAffiliateID
            Ret.City = proCity
            Ret.State = proState
            Ret.ZipCode = proZipCode
            ' Ret reports its own errors through Ret.Exception, separate from this object's
            ' Exception, so callers check both.
            Ret.Update()
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                dbConn.Close()
            Catch ex As Exception
            End Try
        End Try
        Return Ret
    End Function

    ''' <summary>
    ''' Uses a caller-supplied target ID and leaves this customer in place. Contacts from the
    ''' currently loaded tblContact are linked to NewCustID without removing the old links, and only
    ''' purchases whose ProductID is not 1, 2, 4 or 5 move.
    ''' </summary>
    Public Function TransferToTemplateCustomer(ByVal NewCustID As Integer, ByVal eFAACTPurchaseExcluded As Boolean) As clstblCustomer_row
        Exception = Nothing
        Dim Ret As clstblCustomer_row = Nothing
        Dim dbConn As SqlConnection = Nothing
        Dim dbComm As SqlCommand = Nothing

        Try
            dbConn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If dbConn.State <> ConnectionState.Open Then
                Exception = New Exception("Can not connect to the database.")
                Throw Exception
            End If
            dbComm = dbConn.CreateCommand
            ' Uses tblContact as last loaded, so contacts linked since then are not copied.
            For Each i As Integer In tblContact.Keys
                With dbComm
                    .CommandTimeout = 120
                    .CommandText = "INSERT INTO tblCustomerContact(CustomerID, ContactID) VALUES(" & NewCustID.ToString & ", " & i.ToString & ")"
                    .ExecuteNonQuery()
                End With
            Next

            With dbComm
                .CommandTimeout = 120
                ' Example: if the old customer has purchases with ProductID 2 and 7, the one with
                ' 2 stays and the one with 7 moves to NewCustID.
                .CommandText = "UPDATE tblCustomerPurchases SET CustomerID = " & NewCustID.ToString & " WHERE CustomerID = " & proCustomerID.ToString & " AND NOT ProductID IN(1,2,5,4)"
                .ExecuteNonQuery()
            End With

            Ret = New clstblCustomer_row(NewCustID, False)
            Ret.Name = proName
            Ret.Address1 = proAddress1
            Ret.Address2 = proAddress2
            Ret.Address3 = proAddress3
            Ret.Address4 = proAddress4
            Ret.AdvisorID = proAdvisorID
            Ret.AffiliateID = proAffiliateID
            Ret.City = proCity
            Ret.State = proState
            Ret.ZipCode = proZipCode
            Ret.Update()
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                dbConn.Close()
            Catch ex As Exception
            End Try
        End Try
        Return Ret
    End Function

    ''' <summary>
    ''' Lists the customers whose AdvisorID is this customer's ID and emails the list to a fixed
    ''' recipient. Failures are reported only through Exception, so Update carries on afterwards.
    ''' </summary>
    Private Sub SendAdvisorDropNotification()
        Dim dbConn As SqlConnection = Nothing
        Dim dbDataReader As SqlDataReader = Nothing
        Dim Message As String = String.Empty

        Exception = Nothing

        Try
            dbConn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If dbConn.State <> ConnectionState.Open Then
                Exception = New Exception("Can not connect to the database.")
                Throw Exception
            End If
            Dim dbComm As SqlCommand = dbConn.CreateCommand
            With dbComm
                .CommandTimeout = 120
                .CommandText = "SELECT * FROM efv_Customer WHERE AdvisorID = " & proCustomerID.ToString
                .CommandType = CommandType.Text
            End With
            dbDataReader = dbComm.ExecuteReader
            ' Each match adds one "CustomerID - Name" line; customers 1201 Acme and 1202 Birch
            ' give "1201 - Acme" and "1202 - Birch" on separate lines. A NULL Name makes CStr
            ' throw, which ends the method before any mail is sent.
            Do While dbDataReader.Read
                Message &= CStr(dbDataReader.Item(dbDataReader.GetOrdinal("CustomerID"))) & " - " & CStr(dbDataReader.Item(dbDataReader.GetOrdinal("Name"))) & vbCrLf
            Loop

            ' An empty list, meaning no dependent customers, sends no mail.
            If Message.Length > 0 Then
                Dim SMTP_Mail As New clsSMTPMail(1025)
                Dim Recipients As New System.Collections.Specialized.StringCollection
                Recipients.Add("support@vendor.example")
                SMTP_Mail.SendMail("Advisor Dropped - Notify Customers", "The Advisor, " & proName & ", is no longer an advisor.  Contact the following customers and let them know what their options are." & vbCrLf & Message, "", Recipients, Nothing, Nothing, Nothing, "", "", -1, False)
                If Not SMTP_Mail.Exception Is Nothing Then
                    ' A failed send puts the customer list into Exception so the affected names
                    ' are still available to the caller.
                    Exception = New Exception("The notification email could not be sent due to the following error - " & SMTP_Mail.Exception.ToString & vbCrLf & "The affected customers are the following" & vbCrLf & Message)
                    Throw Exception
                End If
            End If
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                dbDataReader.Close()
            Catch ex As Exception
            End Try
            Try
                dbConn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Deletes this customer's logo files from the shared logo directory, then runs the
    ''' reset-template procedure for this customer and the given contact. Returns the newcustomerid
    ''' it reports, or -1 when none is found or a step fails.
    ''' </summary>
    Public Function RecycleDataOnlyCustomer(ByVal ContactID As Integer) As Integer
        Exception = Nothing
        Dim dbConn As SqlConnection = Nothing
        Dim dbParam As SqlParameter = Nothing
        Dim dbReader As SqlDataReader = Nothing
        Dim newcustomerid As Integer = -1

        Try

            'Delete previous customer's logo in the new app server logo directory
            Dim LogoDirectory As System.IO.DirectoryInfo
            LogoDirectory = New System.IO.DirectoryInfo("\\apphosting.example\web\companylogos")

            ' Matches files named by the customer ID with any extension, for example "1201.png"
            ' and "1201.jpg" for ID 1201. A file that cannot be deleted triggers a notification
            ' mail and the loop moves on. A failure of GetFiles itself reaches the outer Catch,
            ' and the procedure never runs.
            For Each LogoFile As System.IO.FileInfo In LogoDirectory.GetFiles(proCustomerID.ToString & ".*")
                Try
                    LogoFile.Delete()
                Catch ex As Exception
                    Dim mail_message As New System.Collections.Specialized.StringCollection
                    mail_message.Add("support@vendor.example")
                    Dim smtp_mail As New clsSMTPMail(1025)
                    smtp_mail.SendMail("Recycle Data Only Customer", "Couldn't delete customer logo for customer id " & proCustomerID.ToString, "support@vendor.example", mail_message, Nothing, Nothing, Nothing, "", "mail.vendor.example", 711, False)
                End Try
            Next

            dbConn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If dbConn.State <> ConnectionState.Open Then
                Exception = New Exception("Can not connect to the database.")
                Throw Exception
            End If
            Dim comm As SqlCommand = dbConn.CreateCommand
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "oldcustomerid"
                .SqlDbType = SqlDbType.Int
                .SqlValue = proCustomerID
            End With
            comm.Parameters.Add(dbParam)

            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "user_contactid"
                .SqlDbType = SqlDbType.Int
                .SqlValue = ContactID
            End With
            comm.Parameters.Add(dbParam)
            With comm
                .CommandText = "zalvilix_myefaact_customer_resettemplatecustomer"
                .CommandType = CommandType.StoredProcedure
                .CommandTimeout = 120
            End With

            dbReader = comm.ExecuteReader

            ' Scans the result sets for the first one containing a newcustomerid column. Read
            ' takes the first row of the current set; if the column is missing, NextResult moves
            ' on and the loop's Read tries the next set. Example: a set with only a status column,
            ' then one with newcustomerid 4567, returns 4567. A set with no rows ends the loop, so
            ' a later set is not reached.
            Do While dbReader.Read
                If ColumnExists(dbReader, "newcustomerid") Then
                    newcustomerid = CInt(dbReader.Item(dbReader.GetOrdinal("newcustomerid")))
                    Exit Do
                Else
                    dbReader.NextResult()
                End If
            Loop

        Catch ex As Exception
            Exception = ex
        Finally
            Try
                dbReader.Close()
            Catch ex As Exception
            End Try
            Try
                dbConn.Close()
            Catch ex As Exception
            End Try
        End Try

        Return newcustomerid
    End Function

    ''' <summary>
    ''' Compares names case-insensitively across the reader's current result set, so "NewCustomerID"
    ''' matches "newcustomerid". A reader with no fields returns False.
    ''' </summary>
    Private Function ColumnExists(ByRef reader As System.Data.IDataReader, ByVal columnname As String) As Boolean
        Dim bColumnExist As Object = False
        For i As Integer = 0 To reader.FieldCount - 1
            If reader.GetName(i).ToLower = columnname.ToLower Then
                bColumnExist = True
                Exit For
            End If
        Next
        Return CBool(bColumnExist)
    End Function

    ''' <summary>
    ''' Deletes this customer's cookie rows in the support database, then queues a job in the
    ''' customer's own system database with JobID 50, a fixed UserListID and the requester's email
    ''' as OtherInfo.
    ''' </summary>
    Public Sub BlankDatabase(ByVal RequestByEmail As String)
        Dim dbConn As SqlConnection = Nothing
        Dim dbConn2 As SqlConnection = Nothing
        Dim dbParam As SqlParameter = Nothing
        Exception = Nothing
        Try
            dbConn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            ' A connection that is not open makes ExecuteNonQuery throw, which the Catch stores.
            Dim dbComm As SqlCommand = dbConn.CreateCommand
            With dbComm
                .CommandTimeout = 120
                ' Cookie rows are removed before the job is queued and stay removed if queuing
                ' fails; tblCustomerCookie in memory is not reloaded.
                .CommandText = "DELETE FROM tblCustomerCookie WHERE CustomerID = " & proCustomerID.ToString
                .CommandType = CommandType.Text

                .ExecuteNonQuery()
            End With
            ' Connects to a database chosen by the customer ID rather than the support database,
            ' so the job lands in this customer's own queue table.
            dbConn2 = Connection.GetSQLClientConnection(proCustomerID, "eFAACTSystem", Exception)
            If dbConn2.State <> ConnectionState.Open Then
                Exception = New Exception("Can not connect to the database.")
                Throw Exception
            End If
            Dim dbComm2 As SqlCommand = dbConn2.CreateCommand
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "JobID"
                .SqlDbType = SqlDbType.Int
                .SqlValue = 50
            End With
            dbComm2.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "UserListID"
                .SqlDbType = SqlDbType.NVarChar
                .SqlValue = "SYS000000000000000000000000000000000"
            End With
            dbComm2.Parameters.Add(dbParam)
            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "OtherInfo"
                ' Typed Variant, so the procedure receives the email as sql_variant.
                .SqlDbType = SqlDbType.Variant
                .SqlValue = RequestByEmail
            End With
            dbComm2.Parameters.Add(dbParam)
            With dbComm2
                .CommandTimeout = 120
                .CommandText = "efs_INStblJobQueue"
                .CommandType = CommandType.StoredProcedure
                .ExecuteNonQuery()
            End With

        Catch ex As Exception
            Exception = ex
        Finally
            Try
                dbConn.Close()
            Catch ex As Exception
            End Try
            Try
                ' dbConn2 is Nothing if the cookie step failed; the empty Catch absorbs that.
                dbConn2.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Loads the scalar fields for the customer matched by a login name through
    ''' efs_GettblCustomerByLoginName. Unlike the ID and name loads, it does not rebuild the related
    ''' collections, so they still belong to whichever customer was loaded before; Refresh
    ''' afterwards loads them.
    ''' </summary>
    Public Sub LoadByADDSUserName(ByVal LoginName As String)
        Exception = Nothing

        Dim dbConn As SqlConnection = Nothing
        Dim dbRead As SqlDataReader = Nothing
        Dim dbParam As SqlParameter = Nothing

        Try
            dbConn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If dbConn.State <> ConnectionState.Open Then
                Exception = New Exception("Can not connect to the database.")
                Throw Exception
            End If

            Dim dbComm As SqlCommand = dbConn.CreateCommand

            dbParam = New SqlParameter
            With dbParam
                .ParameterName = "LoginName"
                .SqlDbType = SqlDbType.NVarChar
                .SqlValue = LoginName
            End With
            dbComm.Parameters.Add(dbParam)
            With dbComm
                .CommandTimeout = 120
                .CommandText = "efs_GettblCustomerByLoginName"
                .CommandType = CommandType.StoredProcedure
            End With

            dbRead = dbComm.ExecuteReader
            If dbRead.HasRows Then
                dbRead.Read()
                ' With no match every field stays unchanged and Exception stays Nothing; a NULL
                ' CustomerID still lets the other columns be copied.
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("CustomerID")) Then proCustomerID = CInt(dbRead.Item(dbRead.GetOrdinal("CustomerID")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("Name")) Then proName = CStr(dbRead.Item(dbRead.GetOrdinal("Name")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("Address1")) Then proAddress1 = CStr(dbRead.Item(dbRead.GetOrdinal("Address1")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("Address2")) Then proAddress2 = CStr(dbRead.Item(dbRead.GetOrdinal("Address2")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("Address3")) Then proAddress3 = CStr(dbRead.Item(dbRead.GetOrdinal("Address3")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("Address4")) Then proAddress4 = CStr(dbRead.Item(dbRead.GetOrdinal("Address4")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("City")) Then proCity = CStr(dbRead.Item(dbRead.GetOrdinal("City")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("State")) Then proState = CStr(dbRead.Item(dbRead.GetOrdinal("State")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("ZipCode")) Then proZipCode = CStr(dbRead.Item(dbRead.GetOrdinal("ZipCode")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("IsAdvisor")) Then
                    proIsAdvisor = CBool(dbRead.Item(dbRead.GetOrdinal("IsAdvisor")))
                    proIsAdvisor_orig = proIsAdvisor
                End If
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("IsAffiliate")) Then proIsAffiliate = CBool(dbRead.Item(dbRead.GetOrdinal("IsAffiliate")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("IsCustomer")) Then proIsCustomer = CBool(dbRead.Item(dbRead.GetOrdinal("IsCustomer")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("IsHostProvider")) Then proIsHostProvider = CBool(dbRead.Item(dbRead.GetOrdinal("IsHostProvider")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("IsServiceProvider")) Then
                    proIsServiceProvider = CBool(dbRead.Item(dbRead.GetOrdinal("IsServiceProvider")))
                    proIsServiceProvider_orig = proIsServiceProvider
                End If
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("IsTrial")) Then proIsTrial = CBool(dbRead.Item(dbRead.GetOrdinal("IsTrial")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("IsProspect")) Then proIsProspect = CBool(dbRead.Item(dbRead.GetOrdinal("IsProspect")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("IsBetaTester")) Then proIsBetaTester = CBool(dbRead.Item(dbRead.GetOrdinal("IsBetaTester")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("HostProviderID")) Then proHostProviderID = CInt(dbRead.Item(dbRead.GetOrdinal("HostProviderID")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("ServiceProviderID")) Then proServiceProviderID = CInt(dbRead.Item(dbRead.GetOrdinal("ServiceProviderID")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("AffiliateID")) Then proAffiliateID = CInt(dbRead.Item(dbRead.GetOrdinal("AffiliateID")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("AdvisorID")) Then proAdvisorID = CInt(dbRead.Item(dbRead.GetOrdinal("AdvisorID")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("Referral")) Then proReferral = CStr(dbRead.Item(dbRead.GetOrdinal("Referral")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("CompanyEIN")) Then proCompanyEIN = CStr(dbRead.Item(dbRead.GetOrdinal("CompanyEIN")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("PIN")) Then proCustomerPIN = CStr(dbRead.Item(dbRead.GetOrdinal("PIN")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("ProductCode")) Then proProductCode = CStr(dbRead.Item(dbRead.GetOrdinal("ProductCode")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("CreateDate")) Then proCreateDate = CDate(dbRead.Item(dbRead.GetOrdinal("CreateDate")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("ModifiedDate")) Then proModifiedDate = CDate(dbRead.Item(dbRead.GetOrdinal("ModifiedDate")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("ModifiedBy")) Then proModifiedBy = CInt(dbRead.Item(dbRead.GetOrdinal("ModifiedBy")))
                If Not dbRead.IsDBNull(dbRead.GetOrdinal("NameKey")) Then proNameKey = CStr(dbRead.Item(dbRead.GetOrdinal("NameKey")))
            End If
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                dbRead.Close()
            Catch ex As Exception
            End Try
            Try
                dbConn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub

End Class
