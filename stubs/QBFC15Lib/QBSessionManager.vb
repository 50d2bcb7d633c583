' QuickBooks stand-in: the session manager 002 creates with New. It opens the one company file (path
' from the QBFC_COMPANY_FILE environment variable, else QBCompany.xml beside the program), hands out
' qbXML message sets and answers them through QBCompany. Error-recovery members keep what they are
' given: with recovery and SaveAllMsgSetRequestInfo on, each sent message set is kept until cleared.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Global.QBFC15Lib

Public Class QBSessionManager
    Implements IQBAuthPreferences

    Public Property EnableErrorRecovery As Boolean
    Public Property SaveAllMsgSetRequestInfo As Boolean
    Private ReadOnly RecoveryID As New QBNode(New XElement("ErrorRecoveryID"), True)
    Private SavedRequest As QBNode
    Private PersonalDataPref As ENPersonalDataPrefType
    Private Connected As Boolean
    Private CompanyFile As String

    Private Shared ReadOnly Property DefaultCompanyFile As String
        Get
            Dim configured = Environment.GetEnvironmentVariable("QBFC_COMPANY_FILE")
            Return If(String.IsNullOrEmpty(configured), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "QBCompany.xml"), configured)
        End Get
    End Property

    Public ReadOnly Property ErrorRecoveryID As IQBGUIDType
        Get
            Return RecoveryID
        End Get
    End Property

    Public ReadOnly Property QBAuthPreferences As IQBAuthPreferences
        Get
            Return Me
        End Get
    End Property

    Private Sub PutPersonalDataPref(val As ENPersonalDataPrefType) Implements IQBAuthPreferences.PutPersonalDataPref
        PersonalDataPref = val
    End Sub

    ''' <summary>
    ''' QBFC's OpenConnection2 connects to a running QuickBooks under the given application name;
    ''' this stub ignores all three arguments and only sets the flag that BeginSession checks.
    ''' </summary>
    Public Sub OpenConnection2(appID As String, appName As String, connType As ENConnectionType)
        Connected = True
    End Sub

    ''' <summary>An empty path opens the configured company file; QuickBooks cannot start without it.</summary>
    Public Sub BeginSession(qbFile As String, openMode As ENOpenMode)
        If Not Connected Then Throw New COMException("OpenConnection must be called before BeginSession.", -2147220472)
        ' openMode is ignored here, while QBFC uses it to choose single-user or multi-user access.
        ' An empty path opens the configured file instead of the file open in QuickBooks.
        Dim file = If(String.IsNullOrEmpty(qbFile), DefaultCompanyFile, qbFile)
        If Not IO.File.Exists(file) Then Throw New COMException("Could not start QuickBooks: the company file " & file & " is not open.", -2147220458)
        CompanyFile = Path.GetFullPath(file)
    End Sub

    Public Function GetCurrentCompanyFileName() As String
        Return If(CompanyFile, "")
    End Function

    Public Sub EndSession()
        CompanyFile = Nothing
    End Sub

    Public Sub CloseConnection()
        CompanyFile = Nothing
        Connected = False
    End Sub

    Public Function QBXMLVersionsForSession() As String()
        Return Open().Ret("Host").Elements("SupportedQBXMLVersion").Select(Function(e) e.Value).ToArray()
    End Function

    ''' <summary>The version of this library.</summary>
    Public Sub GetVersion(ByRef majorVersion As Short, ByRef minorVersion As Short, ByRef releaseLevel As ENReleaseLevel, ByRef releaseNumber As Short)
        majorVersion = 15
        minorVersion = 0
        releaseLevel = ENReleaseLevel.rlRelease
        releaseNumber = 0
    End Sub

    Public Function CreateMsgSetRequest(country As String, qbXMLMajorVersion As Short, qbXMLMinorVersion As Short) As IMsgSetRequest
        Return NewMsgSet("QBXMLMsgsRq", "version=""" & qbXMLMajorVersion & "." & qbXMLMinorVersion & """", True)
    End Function

    ''' <summary>Answers each request in order; with stopOnError the first refusal ends the set.</summary>
    Public Function DoRequests(request As IMsgSetRequest) As IMsgSetResponse
        Dim company = Open()
        Dim rq = DirectCast(request, QBNode).El
        Dim version = rq.Document.Nodes().OfType(Of XProcessingInstruction)().First().Data
        If EnableErrorRecovery AndAlso SaveAllMsgSetRequestInfo Then
            SavedRequest = New QBNode(New XDocument(rq.Document).Root.Element("QBXMLMsgsRq"), False)
        End If
        Dim response = NewMsgSet("QBXMLMsgsRs", version, False)
        For Each one In rq.Elements()
            Dim rs = company.Process(one)
            response.El.Add(rs)
            If CInt(rs.@statusCode) > 1 AndAlso rq.@onError <> "continueOnError" Then Exit For
        Next
        company.Save()
        Return response
    End Function

    Public Function GetSavedMsgSetRequest() As IMsgSetRequest
        Return If(SavedRequest, NewMsgSet("QBXMLMsgsRq", "version=""13.0""", False))
    End Function

    Public Function IsErrorRecoveryInfo() As Boolean
        Return SavedRequest IsNot Nothing
    End Function

    Public Sub ClearErrorRecovery()
        SavedRequest = Nothing
    End Sub

    Private Function Open() As QBCompany
        If CompanyFile Is Nothing Then Throw New COMException("QuickBooks company data file is not open: call BeginSession first.", -2147220457)
        Return New QBCompany(CompanyFile)
    End Function

    Private Shared Function NewMsgSet(name As String, version As String, build As Boolean) As QBNode
        Dim doc As New XDocument(New XProcessingInstruction("qbxml", version), New XElement("QBXML", New XElement(name)))
        If build Then doc.Root.Element(name).@onError = "stopOnError"
        Return New QBNode(doc.Root.Element(name), build)
    End Function

End Class

End Namespace
