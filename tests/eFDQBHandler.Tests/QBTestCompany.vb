Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

' The tests share the registry, the company-file variable and the data service's port.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A copy of the QuickBooks stand-in's sample company for one test, opened through QBFC_COMPANY_FILE,
''' with the registry values an earlier connect to it left (its EIN unless told otherwise).
''' </summary>
Public Class QBTestCompany
    Implements IDisposable

    Public Const EIN As String = "36-1234567"
    Public ReadOnly File As String = Path.GetTempFileName()

    Public Sub New(Optional registeredEIN As String = EIN)
        IO.File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "QBCompany.xml"), File, True)
        Environment.SetEnvironmentVariable("QBFC_COMPANY_FILE", File)
        SaveSetting("zalvilix", "efaact", "QBCompanyEIN", registeredEIN)
        SaveSetting("zalvilix", "efaact", "SwitchCustID", "41")
        SaveSetting("zalvilix", "efaact", "ProductCode", "")
        SaveSetting("zalvilix", "efaact", "Key1", "k1")
        SaveSetting("zalvilix", "efaact", "Key2", "k2")
    End Sub

    ''' <summary>The sample company's list ids: 8000nnnn-1767600000 (see stubs/QBFC15Lib/QBCompany.xml).</summary>
    Public Shared Function Lid(n As Integer) As String
        Return String.Format("8000{0:X4}-1767600000", n)
    End Function

    Public Shared Function Tid(n As Integer) As String
        Return String.Format("{0:X}-1767600000", n)
    End Function

    Public Function Entries(kind As String) As List(Of XElement)
        Return XDocument.Load(File).Root.Elements(kind & "Ret").ToList()
    End Function

    Public Function Entry(kind As String, id As String) As XElement
        Return Entries(kind).Single(Function(e) If(e.Element("ListID"), e.Element("TxnID")).Value = id)
    End Function

    ''' <summary>The parameters of each call the data stand-in got for a procedure, in order.</summary>
    Public Shared Function CallsTo(data As DataStandIn, procedure As String) As List(Of Dictionary(Of String, String))
        Dim found As New List(Of Dictionary(Of String, String))
        For Each row As DataRow In data.Calls().Rows
            If CStr(row("procedure")) <> procedure Then Continue For
            Dim parameters As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each part In Regex.Split(If(row("parameters").ToString(), ""), "; (?=\w+=)")
                If part.Contains("=") Then parameters(part.Substring(0, part.IndexOf("="c))) = part.Substring(part.IndexOf("="c) + 1)
            Next
            found.Add(parameters)
        Next
        Return found
    End Function

    ''' <summary>ef_companysettings_get rows: SettingType, SettingValue pairs.</summary>
    Public Shared Sub Settings(data As DataSet, ParamArray pairs() As String)
        Dim t = DataStandIn.Table(data, "ef_companysettings_get", "SettingType", GetType(String), "SettingValue", GetType(String))
        For i = 0 To pairs.Length - 1 Step 2
            t.Rows.Add(pairs(i), pairs(i + 1))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("QBFC_COMPANY_FILE", Nothing)
        IO.File.Delete(File)
        ' The program reads Key1 through fnDecrypt at login: the plain test value does not stay.
        SaveSetting("zalvilix", "efaact", "Key1", "")
        SaveSetting("zalvilix", "efaact", "Key2", "")
    End Sub

End Class
