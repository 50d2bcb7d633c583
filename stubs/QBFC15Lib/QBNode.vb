' QuickBooks stand-in: one object for every QBFC15Lib interface 002 uses. A QBNode stands for one
' qbXML element: a message set, a request or response, an entry, a filter, a value, a list. On the
' request side (Build) a member the caller reaches is written as a child element; on the response
' side a missing element reads as Nothing, as in QBFC.
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace Global.QBFC15Lib

Partial Friend Class QBNode

    Private Shared ReadOnly Invariant As CultureInfo = CultureInfo.InvariantCulture
    ' Aggregates that have no element of their own in qbXML: their members sit in the parent.
    Private Shared ReadOnly Flat As String() = {"ListFilter", "TxnFilter", "BillFilter", "DepositFilter", "ChargeFilter",
        "TimeTrackingTxnFilter", "AccountListFilter", "VendorListFilter", "CustomerListFilter", "ListWithClassFilter",
        "PriceLevelFilter", "TxnDateFilter"}
    ' Item elements of the lists whose name does not give them.
    Private Shared ReadOnly ListItems As New Dictionary(Of String, String()) From {
        {"ResponseList", {"*"}}, {"RequestList", {"*"}}, {"ORItemLineAddList", {"ItemLineAdd"}},
        {"ORItemLineRetList", {"ItemLineRet"}}, {"ORInvoiceLineAddList", {"InvoiceLineAdd"}},
        {"ORJournalLineList", {"JournalDebitLine", "JournalCreditLine"}},
        {"ORReportDataList", {"DataRow", "TextRow", "SubtotalRow", "TotalRow"}}}

    Friend El As XElement
    Private ReadOnly Build As Boolean
    Private ReadOnly Attr As String        ' a value kept in this attribute of El (report cells)
    Private ReadOnly Items As String()     ' a list over these children of El
    Private ReadOnly IsLine As Boolean     ' an item of an OR list: its one member is the line itself
    Private ReadOnly Owner As XElement     ' an appended OR line not written yet goes into Owner

    Friend Sub New(el As XElement, build As Boolean, Optional attr As String = Nothing, Optional items As String() = Nothing,
                   Optional isLine As Boolean = False, Optional owner As XElement = Nothing)
        Me.El = el
        Me.Build = build
        Me.Attr = attr
        Me.Items = items
        Me.IsLine = isLine
        Me.Owner = owner
    End Sub

    Private Function Nav(name As String) As QBNode
        If IsLine Then
            If El Is Nothing Then
                El = New XElement(name)
                Owner.Add(El)
            End If
            Return If(El.Name.LocalName = name, New QBNode(El, Build), Nothing)
        End If
        If name = "value" Then Return New QBNode(El, Build, "value")
        If name.EndsWith("List") Then
            Dim names As String() = Nothing
            If Not ListItems.TryGetValue(name, names) Then names = {name.Remove(name.Length - 4)}
            Dim list As New QBNode(El, Build, items:=names, isLine:=name.StartsWith("OR"))
            Return If(Build OrElse list.ItemEls().Any(), list, Nothing)
        End If
        If name.StartsWith("OR") OrElse Flat.Contains(name) Then Return New QBNode(El, Build)
        Dim child = El.Element(name)
        If child Is Nothing AndAlso Build Then
            child = New XElement(name)
            El.Add(child)
        End If
        Return If(child Is Nothing, Nothing, New QBNode(child, Build))
    End Function

    ' The items of a list; for a single entry, the entries of its kind beside it (a query's RetList).
    Private Function ItemEls() As IEnumerable(Of XElement)
        If Items Is Nothing Then Return El.Parent.Elements(El.Name)
        Return El.Elements().Where(Function(e) Items(0) = "*" OrElse Items.Contains(e.Name.LocalName))
    End Function

    Private Function Item(index As Integer) As QBNode
        Return New QBNode(ItemEls().ElementAt(index), Build, isLine:=IsLine)
    End Function

    Private Function AppendItem() As QBNode
        If IsLine Then Return New QBNode(Nothing, Build, isLine:=True, owner:=El)
        Dim line As New XElement(Items(0))
        El.Add(line)
        Return New QBNode(line, Build)
    End Function

    Private Sub AddItem(val As String)
        El.Add(New XElement(Items(0), val))
    End Sub

    ' A request's body is its Add or Mod element, or the request itself; a response's is its Ret.
    Private Function DetailNode() As QBNode
        Dim name = El.Name.LocalName
        Dim body = If(name.EndsWith("Rq"), If(El.Element(name.Remove(name.Length - 2)), El),
                      El.Elements().FirstOrDefault(Function(e) e.Name.LocalName.EndsWith("Ret")))
        Return If(body Is Nothing, Nothing, New QBNode(body, Build))
    End Function

    Private Function AppendRq(name As String) As QBNode
        Dim rq As New XElement(name & "Rq", New XAttribute("requestID", El.Elements().Count() + 1))
        El.Add(rq)
        If Not (name.EndsWith("Add") OrElse name.EndsWith("Mod")) Then Return New QBNode(rq, True)
        Dim body As New XElement(name)
        rq.Add(body)
        Return New QBNode(body, True)
    End Function

    Private Function TypeName() As String
        Dim name = El.Name.LocalName
        Return If(name.EndsWith("Rq"), name.Remove(name.Length - 2), name)
    End Function

    Private Function ResponseType() As ENResponseType
        Dim value As ENResponseType
        Return If([Enum].TryParse("rt" & El.Name.LocalName, value), value, CType(-1, ENResponseType))
    End Function

    Private Function GetOnError() As ENRqOnError
        Return If(El.@onError = "continueOnError", ENRqOnError.roeContinue, ENRqOnError.roeStop)
    End Function

    Private Sub SetOnError(val As ENRqOnError)
        El.@onError = If(val = ENRqOnError.roeContinue, "continueOnError", "stopOnError")
    End Sub

    Private Property Text As String
        Get
            Return If(Attr Is Nothing, El.Value, El.Attribute(Attr)?.Value)
        End Get
        Set(val As String)
            If Attr Is Nothing Then El.Value = val Else El.SetAttributeValue(Attr, val)
        End Set
    End Property

    ' qbXML spells an enum value as its member name without the prefix: asActiveOnly is ActiveOnly.
    Friend Shared Function EnumText(val As [Enum]) As String
        Return Regex.Replace(val.ToString(), "^[a-z]+(?=[A-Z])", "")
    End Function

    Friend Function XmlText() As String
        Return "<?xml version=""1.0"" encoding=""utf-8""?>" & vbLf & El.Document.ToString()
    End Function

End Class

End Namespace
