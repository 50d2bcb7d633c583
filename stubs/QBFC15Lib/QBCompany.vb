' QuickBooks stand-in: the one company, kept in an XML file of stored qbXML entries (CompanyRet,
' HostRet, PreferencesRet, AccountRet, BillRet, ..., and ReportRet rows for the two reports).
' Process answers one qbXML request against it, as QuickBooks would: queries return the entries that
' match their filters, adds store what was sent with new ids, mods replace, TxnDel removes.
Imports System.Globalization

Namespace Global.QBFC15Lib

Friend Class QBCompany

    ' Entries of these kinds are list entries (ListID); all others are transactions (TxnID).
    Private Const Lists As String = " Account Class Customer Employee Vendor VendorType ItemService ItemInventory " &
        "ItemInventoryAssembly ItemNonInventory ItemFixedAsset ItemOtherCharge PayrollItemWage PayrollItemNonWage PriceLevel "

    Private ReadOnly FileName As String
    Private ReadOnly Doc As XDocument
    Private ReadOnly Root As XElement
    Private Changed As Boolean

    ''' <summary>A refusal: the status code and message QuickBooks answers a request with.</summary>
    Private Class Refusal
        Inherits Exception
        Public ReadOnly Code As Integer
        Public Sub New(code As Integer, message As String)
            MyBase.New(message)
            Me.Code = code
        End Sub
    End Class

    Friend Sub New(fileName As String)
        Me.FileName = fileName
        Doc = XDocument.Load(fileName)
        Root = Doc.Root
    End Sub

    Friend Sub Save()
        If Changed Then Doc.Save(FileName)
    End Sub

    Friend Function Ret(kind As String) As XElement
        Return Root.Element(kind & "Ret")
    End Function

    Friend Function Process(rq As XElement) As XElement
        Dim name = rq.Name.LocalName.Remove(rq.Name.LocalName.Length - 2)
        Dim rs As New XElement(name & "Rs", New XAttribute("requestID", If(rq.@requestID, "")))
        Dim code = 0, message = "Status OK"
        Try
            If name = "TxnDel" Then
                Delete(rq, rs)
            ElseIf name.EndsWith("ReportQuery") Then
                Report(rq, rs)
            ElseIf name.EndsWith("Query") Then
                Query(name.Remove(name.Length - 5), rq, rs)
            ElseIf name.EndsWith("Add") Then
                Add(name.Remove(name.Length - 3), rq.Element(name), rs)
            ElseIf name.EndsWith("Mod") Then
                Modify(name.Remove(name.Length - 3), rq.Element(name), rq, rs)
            Else
                Throw New Refusal(3250, name & " is not supported by this QuickBooks stand-in.")
            End If
        Catch ex As Refusal
            rs.RemoveNodes()
            code = ex.Code
            message = ex.Message
        End Try
        rs.Add(New XAttribute("statusCode", code), New XAttribute("statusSeverity", If(code <= 1, "Info", "Error")),
               New XAttribute("statusMessage", message))
        Return rs
    End Function

    ''' <summary>
    ''' Only ListID, TxnID, ActiveStatus, NameFilter and TxnDateRangeFilter narrow the result. Other
    ''' filters that QuickBooks honours, such as MaxReturned or a modified-date range, are ignored,
    ''' so every matching entry is returned.
    ''' </summary>
    Private Sub Query(kind As String, rq As XElement, rs As XElement)
        Dim ids = rq.Elements("ListID").Concat(rq.Elements("TxnID")).Select(Function(e) e.Value).ToList()
        Dim active = If(rq.Element("ActiveStatus")?.Value, "ActiveOnly")
        Dim nameFilter = rq.Element("NameFilter")
        Dim range = rq.Element("TxnDateRangeFilter")
        For Each entry In Root.Elements(kind & "Ret")
            If ids.Count > 0 Then
                If Not ids.Contains(Id(entry)) Then Continue For
            Else
                Dim isActive = entry.Element("IsActive")?.Value <> "false"
                If active = "ActiveOnly" And Not isActive Or active = "InactiveOnly" And isActive Then Continue For
                If nameFilter IsNot Nothing AndAlso Not NameMatches(entry, nameFilter) Then Continue For
                If range IsNot Nothing AndAlso Not InRange(entry.Element("TxnDate")?.Value, range.Element("FromTxnDate"), range.Element("ToTxnDate")) Then Continue For
            End If
            rs.Add(Shape(entry, rq))
        Next
        If Not rs.HasElements Then Throw New Refusal(1, "A query request did not find a matching object in QuickBooks")
    End Sub

    Private Shared Function NameMatches(entry As XElement, filter As XElement) As Boolean
        Dim name = If(entry.Element("Name")?.Value, "")
        Dim part = filter.Element("Name").Value
        Select Case filter.Element("MatchCriterion")?.Value
            Case "StartsWith" : Return name.StartsWith(part, StringComparison.OrdinalIgnoreCase)
            Case "EndsWith" : Return name.EndsWith(part, StringComparison.OrdinalIgnoreCase)
            Case Else : Return name.IndexOf(part, StringComparison.OrdinalIgnoreCase) >= 0
        End Select
    End Function

    ' Dates are kept as yyyy-MM-dd, so they compare as text.
    Private Shared Function InRange(value As String, from As XElement, till As XElement) As Boolean
        If value Is Nothing Then Return False
        value = value.Substring(0, Math.Min(10, value.Length))
        Return (from Is Nothing OrElse String.CompareOrdinal(value, from.Value) >= 0) AndAlso
               (till Is Nothing OrElse String.CompareOrdinal(value, till.Value) <= 0)
    End Function

    Private Shared Function Id(entry As XElement) As String
        Return If(entry.Element("ListID"), entry.Element("TxnID"))?.Value
    End Function

    ' The copy of an entry a response carries: lines only when asked for, and only the asked elements.
    Private Shared Function Shape(entry As XElement, rq As XElement) As XElement
        Dim copy As New XElement(entry)
        If rq.Element("IncludeLineItems")?.Value <> "true" Then
            copy.Elements().Where(Function(e) e.Name.LocalName.EndsWith("LineRet")).Remove()
        End If
        Dim wanted = rq.Elements("IncludeRetElement").Select(Function(e) e.Value.ToUpperInvariant()).ToList()
        If wanted.Count > 0 Then copy.Elements().Where(Function(e) Not wanted.Contains(e.Name.LocalName.ToUpperInvariant())).Remove()
        Return copy
    End Function

    Private Sub Add(kind As String, body As XElement, rs As XElement)
        Dim isList = Lists.Contains(" " & kind & " ")
        Dim entry As New XElement(kind & "Ret")
        Dim number = NextNumber()
        Dim stamp = Now.ToString("s", CultureInfo.InvariantCulture)
        entry.Add(New XElement(If(isList, "ListID", "TxnID"), NewId(number, isList)), New XElement("TimeCreated", stamp),
                  New XElement("TimeModified", stamp), New XElement("EditSequence", NextNumber()))
        If Not isList Then entry.Add(New XElement("TxnNumber", number))
        entry.Add(body.Elements().Select(AddressOf AsRet))
        If isList Then
            Dim name = entry.Element("Name")?.Value
            ' Names are checked only against entries of the same kind. QuickBooks also refuses a
            ' name already used by a customer, vendor, employee or other name.
            If Root.Elements(kind & "Ret").Any(Function(e) e.Element("Name")?.Value = name) Then
                Throw New Refusal(3100, String.Format("The name ""{0}"" of the list element is already in use.", name))
            End If
            ' FullName is set to the Name alone, and any ParentRef is ignored. QuickBooks builds a
            ' sub-entry's FullName from its parents' names joined by colons.
            entry.Element("Name")?.AddAfterSelf(New XElement("FullName", name))
            If entry.Element("IsActive") Is Nothing Then entry.Add(New XElement("IsActive", "true"))
        End If
        Check(entry, kind)
        Root.Add(entry)
        Changed = True
        rs.Add(New XElement(entry))
    End Sub

    Private Sub Modify(kind As String, body As XElement, rq As XElement, rs As XElement)
        Dim idName = If(body.Element("ListID") IsNot Nothing, "ListID", "TxnID")
        Dim key = body.Element(idName)?.Value
        Dim entry = Root.Elements(kind & "Ret").FirstOrDefault(Function(e) e.Element(idName)?.Value = key)
        If entry Is Nothing Then Throw New Refusal(3120, String.Format("Object ""{0}"" specified in the request cannot be found.", key))
        Dim sent = body.Element("EditSequence")?.Value
        If sent <> entry.Element("EditSequence").Value Then
            Throw New Refusal(3200, String.Format("The provided edit sequence ""{0}"" is out-of-date.", sent))
        End If
        Closed(entry)
        Dim changedEntry As New XElement(entry)
        ' Sent lines are matched only by element name, so each one merges into the first stored
        ' line of that name. QuickBooks matches lines by TxnLineID, adds those sent with -1, and
        ' drops stored lines of a sent kind that the request leaves out.
        For Each part In body.Elements().Where(Function(e) e.Name.LocalName <> idName AndAlso e.Name.LocalName <> "EditSequence")
            Merge(changedEntry, AsRet(part))
        Next
        If body.Element("Name") IsNot Nothing AndAlso changedEntry.Element("FullName") IsNot Nothing Then changedEntry.SetElementValue("FullName", changedEntry.Element("Name").Value)
        changedEntry.SetElementValue("TimeModified", Now.ToString("s", CultureInfo.InvariantCulture))
        changedEntry.SetElementValue("EditSequence", NextNumber())
        Check(changedEntry, kind)
        entry.ReplaceWith(changedEntry)
        Changed = True
        rs.Add(Shape(changedEntry, rq))
    End Sub

    ' A sent aggregate changes only the members it carries; a sent value replaces the stored one.
    Private Shared Sub Merge(target As XElement, part As XElement)
        Dim stored = target.Element(part.Name)
        If stored Is Nothing Then
            target.Add(part)
        ElseIf part.HasElements AndAlso stored.HasElements Then
            For Each member In part.Elements().ToList()
                Merge(stored, member)
            Next
        Else
            stored.ReplaceWith(part)
        End If
    End Sub

    Private Sub Delete(rq As XElement, rs As XElement)
        Dim kind = rq.Element("TxnDelType").Value
        Dim key = rq.Element("TxnID")?.Value
        Dim entry = Root.Elements(kind & "Ret").FirstOrDefault(Function(e) e.Element("TxnID")?.Value = key)
        If entry Is Nothing Then Throw New Refusal(3120, String.Format("Object ""{0}"" specified in the request cannot be found.", key))
        Closed(entry)
        entry.Remove()
        Changed = True
        rs.Add(New XElement("TxnDelType", kind), New XElement("TxnID", key),
               New XElement("TimeDeleted", Now.ToString("s", CultureInfo.InvariantCulture)))
    End Sub

    ' What was sent in an Add or Mod, named as a stored entry names it: ItemLineAdd is ItemLineRet.
    Private Shared Function AsRet(part As XElement) As XElement
        Dim name = part.Name.LocalName
        If name.EndsWith("LineAdd") OrElse name.EndsWith("LineMod") Then
            name = name.Remove(name.Length - 3) & "Ret"
        ElseIf name.EndsWith("Mod") Then
            name = name.Remove(name.Length - 3)
        End If
        Return New XElement(name, part.Attributes(),
                            part.Nodes().Select(Function(n) If(TypeOf n Is XElement, AsRet(DirectCast(n, XElement)), n)))
    End Function

    ' What QuickBooks refuses in an entry: references to missing list entries, dates on or before
    ' the closing date, and journal entries whose debits and credits differ.
    Private Sub Check(entry As XElement, kind As String)
        For Each ref In entry.Descendants().Where(Function(e) e.Name.LocalName.EndsWith("Ref")).ToList()
            Dim key = ref.Element("ListID")?.Value
            ' A reference given only by FullName is neither checked nor given a ListID. QuickBooks
            ' looks the name up and refuses one it cannot find.
            If key Is Nothing Then Continue For
            Dim target = Root.Elements().FirstOrDefault(Function(e) e.Element("ListID")?.Value = key)
            If target Is Nothing Then
                Throw New Refusal(3140, String.Format("There is an invalid reference to QuickBooks {0} ""{1}"" in the {2}: " &
                    "the record does not exist in the list.", ref.Name.LocalName.Replace("Ref", ""), key, kind))
            End If
            ref.SetElementValue("FullName", If(target.Element("FullName"), target.Element("Name"))?.Value)
        Next
        Closed(entry)
        If kind = "JournalEntry" Then
            Dim debits = Total(entry, "JournalDebitLine"), credits = Total(entry, "JournalCreditLine")
            If debits <> credits Then
                Throw New Refusal(3020, String.Format(CultureInfo.InvariantCulture,
                    "The journal entry is not in balance: debits {0:0.00}, credits {1:0.00}.", debits, credits))
            End If
        End If
    End Sub

    Private Sub Closed(entry As XElement)
        Dim closing = Ret("Preferences")?.Element("AccountingPreferences")?.Element("ClosingDate")
        If closing IsNot Nothing AndAlso InRange(entry.Element("TxnDate")?.Value, Nothing, closing) Then
            Throw New Refusal(3171, "The transaction date is on or before the closing date of the company (" & closing.Value & ").")
        End If
    End Sub

    Private Shared Function Total(entry As XElement, line As String) As Decimal
        Return entry.Elements(line).Sum(Function(e) Amount(e.Element("Amount")?.Value))
    End Function

    ' Report rows are stored per report type; the query picks its period, columns and rows.
    Private Sub Report(rq As XElement, rs As XElement)
        Dim kind = If(rq.Element("PayrollDetailReportType"), rq.Element("GeneralSummaryReportType"))?.Value
        Dim stored = Root.Elements("ReportRet").FirstOrDefault(Function(e) e.@reportType = kind)
        Dim report = If(stored Is Nothing, New XElement("ReportRet", New XElement("NumColTitleRows", 0), New XElement("ReportData")),
                        New XElement(stored))
        report.Attributes().Remove()
        ' A ReportDateMacro is ignored, so only explicit FromReportDate and ToReportDate limit the
        ' rows, whereas QuickBooks accepts either form.
        Dim period = rq.Element("ReportPeriod")
        Dim wanted = rq.Elements("IncludeColumn").Select(Function(e) e.Value).ToList()
        Dim totalOnly = rq.Element("SummarizeColumnsBy")?.Value = "TotalOnly"
        Dim dropped = report.Elements("ColDesc").Where(Function(c) c.@colID <> "1" AndAlso
            (wanted.Count > 0 AndAlso Not wanted.Contains(c.Element("ColType")?.Value) OrElse
             totalOnly AndAlso UCase(c.Element("ColTitle")?.Attribute("value")?.Value) <> "TOTAL")).Select(Function(c) c.@colID).ToList()
        report.Elements("ColDesc").Where(Function(c) dropped.Contains(c.@colID)).Remove()
        report.Descendants("ColData").Where(Function(c) dropped.Contains(c.@colID)).Remove()
        Dim dateCol = report.Elements("ColDesc").FirstOrDefault(Function(c) c.Element("ColType")?.Value = "Date")?.Attribute("colID").Value
        ' Only DataRow elements are filtered. TextRow, SubtotalRow and TotalRow entries keep their
        ' stored figures, while QuickBooks totals only the rows it returns.
        For Each row In report.Element("ReportData").Elements("DataRow").ToList()
            Dim cells = row.Elements("ColData").Where(Function(c) c.@colID <> "1")
            Dim day = cells.FirstOrDefault(Function(c) c.@colID = dateCol)?.Attribute("value").Value
            If period IsNot Nothing AndAlso dateCol IsNot Nothing AndAlso
               Not InRange(day, period.Element("FromReportDate"), period.Element("ToReportDate")) OrElse
               rq.Element("ReturnRows")?.Value = "NonZero" AndAlso cells.All(Function(c) Amount(c.@value) = 0) Then row.Remove()
        Next
        report.SetElementValue("NumRows", report.Element("ReportData").Elements("DataRow").Count())
        report.SetElementValue("NumColumns", report.Elements("ColDesc").Count())
        rs.Add(report)
    End Sub

    Private Shared Function Amount(text As String) As Decimal
        Dim value As Decimal
        Return If(Decimal.TryParse(text, NumberStyles.Number, CultureInfo.InvariantCulture, value), value, 0D)
    End Function

    Private Function NextNumber() As Integer
        Dim number = CInt(If(Root.@nextNumber, "1"))
        Root.@nextNumber = CStr(number + 1)
        Changed = True
        Return number
    End Function

    ' List ids look like 80000012-1767600000, transaction ids like 12-1767600000.
    Private Shared Function NewId(number As Integer, isList As Boolean) As String
        Return String.Format(If(isList, "8{0:X7}-{1}", "{0:X}-{1}"), number, CLng((Date.UtcNow - New Date(1970, 1, 1)).TotalSeconds))
    End Function

End Class

End Namespace
