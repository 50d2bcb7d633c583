Imports Xunit
Imports zalvilix.licensing2

''' <summary>
''' Checks the licensing objects without a server. A customer is built with purchases, each holding
''' one company file and one workstation, and the tests check that it comes back the same after
''' compressing and decompressing. They also check workstation key lookup, the connection strings a
''' purchase builds from its company file, and a failed load. Each test builds its own objects
''' through the shared purchase helper, so no state passes between tests.
''' </summary>
Public Class LicensingTests

    ' A purchase of customer 286 with one company file (hosted on server 3, instance 2) and one workstation.
    Private Shared Function NewPurchase(ByVal Purchases As CustomerPurchases, ByVal ProductID As Integer, ByVal ComputerName As String) As CustomerPurchasesItem
        ' NewItem only creates the item. It joins its collection at the Add at the end, after its
        ' nested company file and workstation are filled in.
        Dim P As CustomerPurchasesItem = Purchases.NewItem
        P.CustomerID = 286 : P.ProductID = ProductID : P.Licenses = 3 : P.Subscription = "annual"
        P.ActivationCompanyFile = New ActivationCompanyFile
        Dim F As ActivationCompanyFileItem = P.ActivationCompanyFile.NewItem
        F.CustomerID = 286 : F.ServerID = 3 : F.SQLInstanceID = "2" : F.PortNumber = "1433"
        F.InternalIPV4Addr = "192.0.2.10" : F.ExternalIPV4Addr = "198.51.100.7" : F.SQLUserName = "u" : F.SQLPassword = "p"
        P.ActivationCompanyFile.Add(F)
        P.ActivationWorkstation = New ActivationWorkstation
        Dim W As ActivationWorkstationItem = P.ActivationWorkstation.NewItem
        ' A fresh Guid per workstation gives GetKey a non-empty id to find. Two calls never share
        ' a key.
        W.CustomerID = 286 : W.ComputerName = ComputerName : W.UserName = "jdoe" : W.unique_id = Guid.NewGuid
        P.ActivationWorkstation.Add(W)
        Purchases.Add(P)
        Return P
    End Function

    <Fact>
    Public Sub CustomerWithPurchasesWorkstationsAndCompanyFilesSurvivesCompressAndDecompress()
        Dim C As New Customer
        Dim CI As CustomerItem = C.NewItem
        CI.CustomerID = 286 : CI.Name = "Smith Hardware" : CI.IsTrial = True : CI.PIN = "4711"
        CI.eFAACT = New CustomerPurchases
        NewPurchase(CI.eFAACT, 1, "PC-01")
        NewPurchase(CI.eFAACT, 2, "PC-02")
        C.Add(CI)

        ' Compress turns the whole customer tree, with purchases, company files and workstations,
        ' into one string. Decompress rebuilds a new Customer from that string.
        Dim Text As String = C.Compress
        Dim Back As New Customer
        Back.Decompress(Text)

        ' Compressing the rebuilt customer again must give the same text, so nothing in the tree
        ' is lost or reordered on the way through.
        Assert.Equal(Text, Back.Compress)
        Assert.Equal("Smith Hardware", Back(286).Name)
        Assert.Equal(2, Back(286).eFAACT.Count)
        ' The collections are read by id: Back(286) by customer, eFAACT(2) by product, and the
        ' company file again by customer 286.
        Assert.Equal("198.51.100.7", Back(286).eFAACT(2).ActivationCompanyFile(286).ExternalIPV4Addr)
        Assert.Equal("PC-02", Back(286).eFAACT(2).ActivationWorkstation.Values.First.ComputerName)
        Assert.Equal(1, Back.ActivatedInstances)
    End Sub

    <Fact>
    Public Sub WorkstationGetKeyFindsUserAndComputerIgnoringCase()
        Dim W As ActivationWorkstation = NewPurchase(New CustomerPurchases, 1, "PC-01").ActivationWorkstation
        Dim Id As Guid = W.GetKey(1)
        Assert.NotEqual(Guid.Empty, Id)
        ' The same key comes back for the user and computer written in a different case. An
        ' unknown computer or other number gives Guid.Empty instead of failing.
        Assert.Equal(Id, W.GetKey("JDOE", "pc-01"))
        Assert.Equal(Guid.Empty, W.GetKey("jdoe", "PC-09"))
        Assert.Equal(Guid.Empty, W.GetKey(2))
        Assert.False(W.Activated)
    End Sub

    <Fact>
    Public Sub ConnectionStringsUseTheInternalExternalOrAutoConfigAddress()
        Dim Purchases As New CustomerPurchases
        Dim Hosted As CustomerPurchasesItem = NewPurchase(Purchases, 2, "PC-01")
        ' For the hosted purchase the catalog name gets a 286_2_ prefix, and the port follows the
        ' address after a comma.
        Assert.Equal("Data Source=192.0.2.10,1433;Initial Catalog=286_2_eFAACT;Persist Security Info=True;MultipleActiveResultSets=True;User ID=u;Password=p;Encrypt=True;TrustServerCertificate=True;",
                     Hosted.GET_SqlClient_ConnectionString_Internal("eFAACT"))
        Assert.StartsWith("Data Source=198.51.100.7,1433;Initial Catalog=286_2_eFAACTImage;", Hosted.GET_SqlClient_ConnectionString_External("eFAACTImage"))
        ' A hosted customer (ServerID > 0) outside the hosting domain is reached at its external address.
        Assert.StartsWith("Data Source=198.51.100.7,1433;Initial Catalog=286_2_eFAACT;", Hosted.GET_SqlClient_ConnectionString_AutoConfig("eFAACT"))
        ' The OLE DB form carries the credentials inside Extended Properties rather than as
        ' separate keys.
        Assert.Equal("Provider=SQLOLEDB;Server=198.51.100.7,1433;Database=master;Persist Security Info=True;Extended Properties=UID=u;PWD=p;",
                     Hosted.GET_Oledb_ConnectionString_AutoConfig("master"))

        ' In-house (ServerID 0): the internal address and the database name as given.
        Dim InHouse As CustomerPurchasesItem = NewPurchase(Purchases, 1, "PC-02")
        ' ServerID 0 switches AutoConfig to the internal address and leaves the catalog name
        ' unchanged.
        InHouse.ActivationCompanyFile(286).ServerID = 0
        Assert.StartsWith("Data Source=192.0.2.10,1433;Initial Catalog=eFAACT;", InHouse.GET_SqlClient_ConnectionString_AutoConfig("eFAACT"))
    End Sub

    <Fact>
    Public Sub LoadWithNoServerGivesItsExceptionAndNoRows()
        ' Slow: the support connection gives up after its own 60 s timeout.
        Dim P As New CustomerPurchasesItem
        P.Load_ActivationWorkstation()
        ' A failed load is recorded on the collection's Exception and not thrown, so the test can
        ' then see an empty, unactivated collection.
        Assert.Contains("Can not connect to the database - zalvilix.sql.connection.getsqlclientconnectiontosupport", P.ActivationWorkstation.Exception.Message)
        Assert.Empty(P.ActivationWorkstation)
        Assert.False(P.ActivationWorkstation.Activated)
    End Sub

End Class
