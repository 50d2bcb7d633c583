''' <summary>
''' Parses a key string made of Name=value; pairs into four read-only values: session ID, contract
''' list ID, voucher number and invoice number. The constructor runs one extractor per value, each
''' locating its name with IndexOf and taking the text up to the next semicolon. The session and
''' contract IDs are expected in every key. Voucher and invoice numbers fall back to an empty string
''' when their names are absent. Every value that is present must be followed by a semicolon.
''' </summary>
Public Class clsInvoiceVoucher
    Dim proSessionID As String = ""
    Public ReadOnly Property SessionID() As String
        Get
            Return proSessionID
        End Get
    End Property
    Dim proContractListID As String = ""
    Public ReadOnly Property ContractListID() As String
        Get
            Return proContractListID
        End Get
    End Property
    Dim proContractDesc As String = ""
    Dim proVoucherNumber As String = ""
    Public ReadOnly Property VoucherNumber() As String
        Get
            Return proVoucherNumber
        End Get
    End Property
    Dim proInvoiceNumber As String = ""
    Public ReadOnly Property InvoiceNumber() As String
        Get
            Return proInvoiceNumber
        End Get
    End Property
    Public Sub New(ByVal Key As String)
        proSessionID = fnExtractSessionID(Key)
        proContractListID = fnExtractContractListID(Key)
        proVoucherNumber = fnExtractVoucherNumber(Key)
        proInvoiceNumber = fnExtractInvoiceNumber(Key)
    End Sub
    Private Function fnExtractSessionID(ByVal Key As String) As String
        ' 10 is the length of "SessionID=". Example: Key "SessionID=42;ContractListID=A1;" gives i
        ' = 0 and j = 12, so Substring(10, 2) returns "42". There is no test for a missing name,
        ' so the key must contain it.
        Dim i As Integer = Key.IndexOf("SessionID=")
        Dim j As Integer = Key.IndexOf(";", i + 1)
        Return (Key.Substring(i + 10, j - (i + 10)))
    End Function
    Private Function fnExtractContractListID(ByVal Key As String) As String
        ' 15 is the length of "ContractListID=". In the example key above, i is 13 and j is 30, so
        ' Substring(28, 2) returns "A1".
        Dim i As Integer = Key.IndexOf("ContractListID=")
        Dim j As Integer = Key.IndexOf(";", i + 1)
        Return (Key.Substring(i + 15, j - (i + 15)))
    End Function
    Private Function fnExtractVoucherNumber(ByVal Key As String) As String
        Dim retval As String = ""
        Dim i As Integer = Key.IndexOf("VoucherNbr=")
        Dim j As Integer
        ' Voucher and invoice numbers are optional. Because the test is i >= 0, a name at the very
        ' start of Key counts as present. 11 is the length of "VoucherNbr=".
        If i >= 0 Then
            j = Key.IndexOf(";", i + 1)
            retval = Key.Substring(i + 11, j - (i + 11))
        End If
        Return retval
    End Function
    Private Function fnExtractInvoiceNumber(ByVal Key As String) As String
        Dim retval As String = ""
        Dim i As Integer = Key.IndexOf("InvoiceNbr=")
        Dim j As Integer
        ' Same rule as VoucherNbr: the name may start Key, and 11 is the length of
        ' "InvoiceNbr=".
        If i >= 0 Then
            j = Key.IndexOf(";", i + 1)
            retval = Key.Substring(i + 11, j - (i + 11))
        End If
        Return retval
    End Function
End Class
