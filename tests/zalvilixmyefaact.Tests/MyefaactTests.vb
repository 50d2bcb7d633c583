Imports System.Collections.Specialized
Imports System.Net
Imports System.Net.Sockets
Imports Xunit
Imports zalvilix.myefaact

''' <summary>
''' Each test creates its own rows, collections, temp file or listener, so no test depends on state
''' left by another.
''' </summary>
Public Class MyefaactTests

    <Fact>
    Public Sub ContactRowSurvivesCompressAndDecompress()
        ' ContactID is left alone: setting it loads the contact's securable items from the server.
        Dim C As New clstblContact_row With {.Email = "ann@example.test", .Name = "Ann Lee", .Office = "555-0100", .Cell = "555-0101",
            .Password = "s3cret", .HintQuestionID = 3, .HintAnswer = "blue", .IsPrimary = True, .IsCorpAdmin = True, .DenyAllExceptFilePortal = True}
        ' Compress turns the row into a single string. Comparing it with the copy's own Compress
        ' output catches any field that Decompress drops or alters. Three fields are then also
        ' checked by value.
        Dim Text As String = C.Compress
        Dim Back As New clstblContact_row
        Back.Decompress(Text)
        Assert.Equal(Text, Back.Compress)
        Assert.Equal("ann@example.test", Back.Email)
        Assert.Equal("s3cret", Back.Password)
        Assert.True(Back.DenyAllExceptFilePortal)
    End Sub

    <Fact>
    Public Sub SendMailDeliversToTheHostAndPortItIsGiven()
        ' A loopback listener speaking just enough SMTP for one message.
        Dim Listener As New TcpListener(IPAddress.Loopback, 0)
        Listener.Start()
        Dim Received As New Text.StringBuilder
        Dim Delivered As New Threading.ManualResetEventSlim
        ' The fake server runs on a pool thread and handles a single connection. After the 220
        ' greeting it answers 250 to each command and 354 to DATA, and takes body lines until a
        ' lone dot. QUIT ends the loop. Received collects commands and body lines alike.
        Task.Run(Sub()
                     Using Client As TcpClient = Listener.AcceptTcpClient(), Reader As New IO.StreamReader(Client.GetStream()),
                           Writer As New IO.StreamWriter(Client.GetStream()) With {.AutoFlush = True, .NewLine = vbCrLf}
                         Writer.WriteLine("220 test")
                         Dim InData As Boolean = False
                         Dim Line As String = Reader.ReadLine()
                         Do While Line IsNot Nothing
                             Received.AppendLine(Line)
                             If InData Then
                                 ' Statements joined by colons on a single-line If all belong to
                                 ' the Then branch, so the reply and the Delivered signal happen
                                 ' only at the terminating dot.
                                 If Line = "." Then InData = False : Writer.WriteLine("250 OK") : Delivered.Set()
                             ElseIf Line.StartsWith("DATA") Then
                                 InData = True : Writer.WriteLine("354 go on")
                             ElseIf Line.StartsWith("QUIT") Then
                                 Writer.WriteLine("221 bye") : Exit Do
                             Else
                                 Writer.WriteLine("250 OK")
                             End If
                             Line = Reader.ReadLine()
                         Loop
                     End Using
                 End Sub)

        Dim Mail As New clsSMTPMail(CType(Listener.LocalEndpoint, IPEndPoint).Port)
        Dim Recipients As New StringCollection From {"support@vendor.example"}
        Mail.SendMail("Recycle Data Only Customer", "Couldn't delete customer logo for customer id 512", "support@vendor.example", Recipients, Nothing, Nothing, Nothing, "", "127.0.0.1", 711, False)
        ' SendMail reports failure through the Exception property instead of throwing.
        ' Delivered.Wait then limits the wait for the server side to 10 seconds.
        Assert.Null(Mail.Exception)
        Assert.True(Delivered.Wait(10000))
        Assert.Contains("MAIL FROM:<support@vendor.example>", Received.ToString)
        Assert.Contains("RCPT TO:<support@vendor.example>", Received.ToString)
        Assert.Contains("Subject: Recycle Data Only Customer", Received.ToString)

        ' With nothing listening any more, the failure comes back through Exception.
        Listener.Stop()
        Mail.SendMail("Recycle Data Only Customer", "again", "support@vendor.example", Recipients, Nothing, Nothing, Nothing, "", "127.0.0.1", 711, False)
        Assert.NotNull(Mail.Exception)
    End Sub

    <Fact>
    Public Sub LoadWithNoServerGivesItsExceptionAndNoRows()
        ' Slow: the support connection gives up after its own 60 s timeout.
        Dim Customer As New clstblCustomer_row
        ' Assigning CustomerID is what starts the load. Afterwards the row holds the connection
        ' failure in Exception. Assert.Empty would fail on Nothing, so both activation collections
        ' must exist and be empty.
        Customer.CustomerID = 286
        Assert.Equal("Can not connect to the database.", Customer.Exception.Message)
        Assert.Empty(Customer.tblActivationCompanyFile)
        Assert.Empty(Customer.tblActivationWorkstation)
    End Sub

    <Fact>
    Public Sub TimeOutIsReadWhenItIsTheLastAttributeBeforeTheClosingSlash()
        Dim File As String = IO.Path.GetTempFileName()
        ' The forms element ends in timeout="45" with the slash right after the quote, which is
        ' the case this test covers.
        IO.File.WriteAllText(File, "<configuration><system.web><authentication mode=""Forms""><forms loginUrl=""login.aspx"" timeout=""45""/></authentication></system.web></configuration>")
        ' TimeOut starts at 20, so seeing 45 afterwards proves GetTimeOut wrote it back through
        ' the argument.
        Dim TimeOut As Integer = 20
        Dim Failure As Exception = Nothing
        clsCommon.GetTimeOut(File, TimeOut, Failure)
        ' The file is deleted before the asserts, so a failing assert does not leave it behind.
        IO.File.Delete(File)
        Assert.Null(Failure)
        Assert.Equal(45, TimeOut)
    End Sub

    <Fact>
    Public Sub VersionSetToShorterOrBlankTextClearsTheMissingParts()
        ' The four-part text fills all four fields first. After "5.1" the two missing parts go
        ' from 1 and 2 to -1 rather than keeping their old values.
        Dim V As New clsVersion("4.6.1.2")
        V.Version = "5.1"
        Assert.Equal(5, V.VersionMajor)
        Assert.Equal(1, V.VersionMinor1)
        Assert.Equal(-1, V.VersionMinor2)
        Assert.Equal(-1, V.VersionMinor3)
        ' Blank text resets the major part to -1 as well.
        V.Version = ""
        Assert.Equal(-1, V.VersionMajor)
    End Sub

    <Fact>
    Public Sub ChangingWhoInitiatedAMailMakesItDirty()
        ' ActionInitiatedBy is the only property set, so the dirty flag comes from that setter.
        Dim Entry As New clstblMailLog_row With {.ActionInitiatedBy = 711}
        Assert.True(Entry.IsDirty)
    End Sub

    <Fact>
    Public Sub ChangingPriceOrStateMakesATrainingEventDirty()
        Dim Priced As New clstblTrngSchedule_row With {.ActualPrice = 149.0}
        Assert.True(Priced.IsDirty)
        ' Each property is set on a separate row, because on a shared row the second assert would
        ' already pass from the first change.
        Dim Moved As New clstblTrngSchedule_row With {.State = "OH"}
        Assert.True(Moved.IsDirty)
    End Sub

    <Fact>
    Public Sub ClonedContactKeepsItsRowsSecurableItemsAndCoupons()
        ' The contact graph is built in memory with no database. Each collection's DataTable gets
        ' its columns by hand, and each item is bound to one row index of that table.
        Dim Items As New ContactSecurableItems
        Dim ItemRows As DataTable = Items.GetDataTable
        ItemRows.Columns.Add("ContactID", GetType(Integer)) : ItemRows.Columns.Add("ItemID", GetType(Integer))
        ItemRows.Rows.Add(5, 8) : ItemRows.Rows.Add(5, 9)
        ' The items are keyed 8 and 9, matching the ItemID values in rows 0 and 1.
        Items.Add(8, New ContactSecurableItemsItem(ItemRows, 0)) : Items.Add(9, New ContactSecurableItemsItem(ItemRows, 1))
        Dim Coupons As New Coupon
        ' The coupon table has a column but no rows, so its clone is checked only for schema.
        CType(Coupons.GetDataTable, DataTable).Columns.Add("CouponID", GetType(Integer))
        Dim Contacts As New Contact
        Dim ContactRows As DataTable = Contacts.GetDataTable
        ContactRows.Columns.Add("ContactID", GetType(Integer)) : ContactRows.Rows.Add(5)
        Contacts.Add(5, New ContactItem(ContactRows, 0) With {.tblContactSecurableItems = Items, .tblCoupon = Coupons})

        ' Only Copy is checked: its contact row count, the nested item row count, the lookup by
        ' key 9 and the coupon column name.
        Dim Copy As Contact = Contacts.Clone()
        Assert.Equal(1, CType(Copy.GetDataTable, DataTable).Rows.Count)
        Assert.Equal(2, CType(Copy(5).tblContactSecurableItems.GetDataTable, DataTable).Rows.Count)
        Assert.Equal(9, Copy(5).tblContactSecurableItems(9).ItemID)
        Assert.Equal("CouponID", CType(Copy(5).tblCoupon.GetDataTable, DataTable).Columns(0).ColumnName)
    End Sub

    <Fact>
    Public Sub ClonedSupportQueueKeepsItsRows()
        Dim Queue As New tblSupportQueue
        Dim Item As tblSupportQueueItem = Queue.NewItem()
        ' queueid is set before Add, and Copy(7) then finds the item by that value.
        Item.queueid = 7
        Queue.Add(Item)
        Dim Copy As tblSupportQueue = Queue.Clone()
        Assert.Equal(1, CType(Copy.GetDataTable, System.Data.DataTable).Rows.Count)
        Assert.Equal(7, Copy(7).queueid)
    End Sub

End Class
