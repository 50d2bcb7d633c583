' Connects to the open QuickBooks company file through QBFC, checks that the file's company
' matches the one this installation and its database are registered to, and records the file name
' and EIN in settings. SubQBConnect drives the work: it opens the session once, guarded by
' ProcessingOpenedQB, builds the shared requestMsgSet through SetUpRequest, sends a company and a
' host query, and hands the replies to InterpretCompanyResponse and InterpretHostResponse. The
' company path goes on to fnUpdateRegistry, SubUPDCompanyEINusingProductCode and
' MaintainCompanyInfo, which compare the QuickBooks EIN and name with the registry and the
' database. Errors travel back through the shared ListException field, with bCancel and the Status
' event telling the caller to stop. Option Compare Text makes every =, <>, > and Like string
' comparison here ignore case.
Option Compare Text
Imports QBFC15Lib
Imports zalvilix.web.package
Public Class QBInterfaceActivity

    ''' <summary>
    ''' Shared error channel: the Interpret and Maintain helpers set it to Nothing on entry and
    ''' store their exception on failure, so a caller must check it right after each call, before
    ''' the next helper resets it.
    ''' </summary>
    Public ListException As Exception
    Public ActionCancelled As String = Nothing
    ''' <summary>
    ''' Set to True on any connect or company-check failure and back to False only when a company
    ''' EIN is read; callers read it to stop processing.
    ''' </summary>
    Public bCancel As Boolean = False
    Public Event Status(ByVal Status As String)

    Public sessionManager As QBSessionManager
    ''' <summary>
    ''' Built by SetUpRequest and reused for later requests; SubQBConnect clears it after its own
    ''' company and host queries so they are not sent again.
    ''' </summary>
    Public requestMsgSet As IMsgSetRequest
    ''' <summary>
    ''' Filled in SubQBConnect from the session's supported qbXML versions and passed to
    ''' CreateMsgSetRequest as the major version.
    ''' </summary>
    Public Vers As Int32
    Private Const cAppID As String = "YOUR_QB_APP_ID"
    Private Const cAppName As String = "eFAACTQBI"

    'eF error recovery GUID (IDARS)
    Private Const ErrRecoveryID As String = "{3DBA0EFB-56C6-4B64-B13A-A0E0A58007B7}"
    Private response As IResponse
    Private FirstImport As Boolean
    Private CompanyEIN As String
    Private QBFileLocation As String = ""
    Private CustID As Integer
    ''' <summary>
    ''' Guards SubQBConnect so the session is opened only once; the catch block sets it back to
    ''' False so the next call reconnects from scratch.
    ''' </summary>
    Public ProcessingOpenedQB As Boolean = False
    Public QBConnectError As Boolean
    Public CurrentQBFileInfo As String

    ''' <summary>
    ''' Opens the QBFC connection and session, validates the company, and for some process ids turns
    ''' on error recovery; on failure it sets ListException, QBConnectError and bCancel and raises a
    ''' Status message matched to the error.
    ''' </summary>
    Public Sub SubQBConnect(ByVal processid As Integer)

        ListException = Nothing
        Try
            If ProcessingOpenedQB = False Then
                'QBConnect Setup - Requires the QBSession object
                SubErrHandler("Initial Connect in SubConnect", 0, "tracking", "", False, True)
                sessionManager = New QBFC15Lib.QBSessionManager
                Try
                    ' If the first open fails, the connection is closed and opened once more; a
                    ' second failure falls through to the outer catch.
                    sessionManager.OpenConnection2(cAppID, cAppName, QBFC15Lib.ENConnectionType.ctLocalQBD)
                Catch ex As Exception
                    sessionManager.CloseConnection()
                    sessionManager.OpenConnection2(cAppID, cAppName, QBFC15Lib.ENConnectionType.ctLocalQBD)
                End Try
                Dim AuthorizationObj As QBFC15Lib.IQBAuthPreferences
                AuthorizationObj = sessionManager.QBAuthPreferences
                ' Set after OpenConnection2 and before BeginSession, so the authorization
                ' preference applies when the session starts.
                AuthorizationObj.PutPersonalDataPref(QBFC15Lib.ENPersonalDataPrefType.pdptRequired)
                ' QBFileLocation is empty unless set elsewhere, and an empty path asks QuickBooks
                ' for whichever company file is already open; the catch block words its message on
                ' whether a path was set.
                sessionManager.BeginSession(QBFileLocation, ENOpenMode.omDontCare)
                CurrentQBFileInfo = sessionManager.GetCurrentCompanyFileName()
                'eFAACT does not support Enterprise Version Data Extension (MultiCurrency)
                Dim colParms As New zalvilix.web.package.parms
                colParms.Add(New zalvilix.web.package.parm("SettingType", SqlDbType.NVarChar, "QBFileName"))
                colParms.Add(New zalvilix.web.package.parm("SettingValue", SqlDbType.NVarChar, CurrentQBFileInfo))
                ' Stores the opened company file name in the database settings under the
                ' QBFileName setting type.
                Dim CompanySettingsUpdResult = eFAACT.GetData(DBName, "ef_companysettings_upd", colParms)

                Dim SupportedVers() As String = sessionManager.QBXMLVersionsForSession()
                Dim Index As Int64
                Dim MajorVers As Integer
                Dim MinorVers As Integer
                Dim ReleaseLevel As ENReleaseLevel
                Dim ReleaseNumber As Integer
                ' Each pass overwrites Vers, so it ends holding the last entry of the array, which
                ' the note below treats as the highest version.
                For Index = LBound(SupportedVers) To UBound(SupportedVers)
                    sessionManager.GetVersion(MajorVers, MinorVers, ReleaseLevel, ReleaseNumber)
                    ' The string is converted to Int32 on assignment; for example "13.0" becomes
                    ' 13.
                    Vers = SupportedVers(Index)  'maximum version supported by QB
                Next
                ProcessingOpenedQB = True
                'add SetupRequest to generate common requestMsgSet for all webmethods
                SetUpRequest()
                'QuickBooks setup complete.

                'Check if in Multi User Mode
                requestMsgSet.AppendCompanyQueryRq()
                ' The company query is appended first and the host query second, and the responses
                ' are read back in that same order by index 0 and 1.
                requestMsgSet.AppendHostQueryRq()
                Dim responseMsgSet As IMsgSetResponse
                responseMsgSet = sessionManager.DoRequests(requestMsgSet)
                Dim responseList As IResponseList
                responseList = responseMsgSet.ResponseList

                '1. Interpret Company Response
                response = responseList.GetAt(0)
                InterpretCompanyResponse(response)
                ' InterpretCompanyResponse catches its own errors and only records them here, so
                ' the check rethrows them into this method's catch.
                If ListException IsNot Nothing Then
                    Throw ListException
                End If

                '2. Interpret Host Response
                response = responseList.GetAt(1)
                InterpretHostResponse(response)
                If ListException IsNot Nothing Then
                    Throw ListException
                End If
                '3. clear current Requests object to empty response object from InterpretCompanyResponse function 
                requestMsgSet.ClearRequests()

                'setup the QBService (from QBCSDK)
                If processid = 7 Or processid = 128 Then
                    ' Error recovery is turned on only for process ids 7 and 128; any recovery
                    ' information left from an earlier session is cleared so it does not carry
                    ' over.
                    sessionManager.ErrorRecoveryID.SetValue(ErrRecoveryID)
                    sessionManager.EnableErrorRecovery = True
                    sessionManager.SaveAllMsgSetRequestInfo = True

                    If sessionManager.IsErrorRecoveryInfo Then
                        sessionManager.ClearErrorRecovery()
                    End If
                End If
            Else
                ' Session already open: only the error flag and file name are refreshed, and no
                ' new session or request set is created.
                QBConnectError = False
                CurrentQBFileInfo = sessionManager.GetCurrentCompanyFileName()
            End If


        Catch ex As Exception
            ListException = ex

            ' The not-open cases release the connection, then replace ListException with a message
            ' that depends on whether a file path was configured.
            If ex.Message Like "*Could not start QuickBooks*" _
                Or UCase(ex.Message).Contains("NOT OPEN") _
                Or Err.Number = -2147220458 _
                Or Err.Number = -2147220457 Then
                SubReleaseQBConnection()
                If QBFileLocation > "" Then
                    RaiseEvent Status("QuickBooks not available, verify user QB file location setting")
                    ListException = New System.Exception("QuickBooks not available, verify user QB file location setting")
                Else
                    RaiseEvent Status("QuickBooks connection not available, ensure  your QuickBooks company file is open")
                    ListException = New System.Exception("QuickBooks connection not available, ensure  your QuickBooks company file is open")
                End If

            ElseIf UCase(ex.Message).Contains("MODAL") Then
                'on QBOpen, manually clear modal popup message box
                RaiseEvent Status("Please close all QuickBooks notification forms, then restart process.")
                ' The modal, not-open and authentication branches replace ListException with a
                ' user-facing message; the three branches between them only raise Status, leaving
                ' the original exception in ListException and the session untouched.
                ListException = New System.Exception("Please close all QuickBooks notification forms, then restart process.")
                SubReleaseQBConnection()
            ElseIf Err.Number = -2147220454 Then
                'QBFC not enabled - only because of version mismatch
                RaiseEvent Status("eFAACT cannot access your QuickBooks company file, see eFAACT setup Checklist for details.")
            ElseIf Err.Number = -2147220451 Then
                'QBFC was set up with AutoLogin
                RaiseEvent Status("Authorize eFAACT for autologin, or open a QuickBooks company file.  See eF User Manual for Auto Login details.")
            ElseIf Err.Number = -2147220470 Then
                'QBFC was set up with AutoLogin
                RaiseEvent Status("Open QuickBooks company file does not match autologin setting.  Clear eF QuickBooks auto login setting or close QuickBooks file.")
            ElseIf Err.Number = -2147220456 Or UCase(ex.Message).Contains("AUTHENTICATION") Then
                RaiseEvent Status("Authorize the latest eFAACT QuickBooks security certificate (requires QB ADMIN login).")
                ListException = New System.Exception("Authorize the latest eFAACT QuickBooks security certificate (requires QB ADMIN login).")
                SubReleaseQBConnection()
            Else
                ' This catch-all branch ends the session and closes the connection, as do the
                ' not-open, modal and authentication branches.
                RaiseEvent Status("QuickBooks cancelled. " & ex.Message)
                ' sessionManager is Nothing if the failure happened before it was created, so
                ' ending the session is skipped then.
                If Not IsNothing(sessionManager) Then
                    sessionManager.EndSession()
                    sessionManager.CloseConnection()
                End If
            End If
            ' Every failure path marks the connection as failed and clears ProcessingOpenedQB so
            ' the next SubQBConnect call runs the full setup again.
            QBConnectError = True
            ProcessingOpenedQB = False
            bCancel = True
        End Try

    End Sub

    ''' <summary>
    ''' Each step has its own empty catch so CloseConnection still runs when EndSession fails, for
    ''' example when no session was begun.
    ''' </summary>
    Private Sub SubReleaseQBConnection()
        Try
            sessionManager.EndSession()
        Catch
        End Try
        Try
            sessionManager.CloseConnection()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Creates the shared request set for the US edition at version Vers with minor version 0;
    ''' roeContinue lets the remaining requests in a set run after one of them fails.
    ''' </summary>
    Public Sub SetUpRequest()

        Try
            QBConnectError = False
            'Create the message set request object to hold our request
            requestMsgSet = sessionManager.CreateMsgSetRequest("US", Vers, 0)
            requestMsgSet.ClearRequests()
            requestMsgSet.Attributes.OnError = ENRqOnError.roeContinue

        Catch ex As Exception
            ListException = ex
            SubErrHandler(ex.Message, 0, ex.Source, "", False, True)
            QBConnectError = True
        End Try

    End Sub

    ''' <summary>
    ''' Looks up the user's QuickBooks file path by the user id decrypted from registry value Key1
    ''' and returns the first row's value, or an empty string when there is no row or the lookup
    ''' fails.
    ''' </summary>
    Private Function GetUserQBFileLocation() As String
        GetUserQBFileLocation = ""
        Try
            Dim Network As New requestpackage
            Dim responsepackage As responsepackage = Nothing
            Dim strError As String = String.Empty
            Dim exception As Exception = Nothing
            Dim colParams As New zalvilix.web.package.parms
            colParams.Add(New zalvilix.web.package.parm("eUserID", SqlDbType.NVarChar, fnDecrypt(GetSetting("Zalvilix", "eFAACT", "Key1", ""))))
            Dim dr As IDataReader = eFAACT.GetData("eFAACTSystem", "efs_GetUserQBFileLocation", colParams)
            If dr.Read Then GetUserQBFileLocation = dr.GetString(dr.GetOrdinal("UserQBFileLocation"))

        Catch ex As Exception
            SubErrHandler(ex.Message, 0, ex.Source, "", False, True)
        End Try
    End Function
    ''' <summary>
    ''' Reads LastRestoreTime from a company activity reply only when the reply carries a detail
    ''' object; any failure is stored in ListException and sets bCancel.
    ''' </summary>
    Private Sub InterpretActivityResponse(ByRef response As IResponse)
        ListException = Nothing
        Try

            Dim responseStatusCode As String = response.StatusCode
            Dim responseStatusMessage As String = response.StatusMessage
            Dim responseStatusSeverity As String = response.StatusSeverity
            Dim responseDetailMessage As String = " Status = " & responseStatusCode & ", StatusMessage = " & responseStatusMessage & ", Status Severity = " & responseStatusSeverity

            Dim companyActivity As ICompanyActivityRet = Nothing
            Dim LastRestoreTime As Date
            companyActivity = response.Detail
            If companyActivity IsNot Nothing Then
                LastRestoreTime = companyActivity.LastRestoreTime.GetValue()
            End If
        Catch ex As Exception
            ListException = ex
            SubErrHandler(ListException.Message, 0, ex.Source, "", False, True)
            bCancel = True
        End Try
    End Sub

    ''' <summary>
    ''' Reads the QuickBooks major version from the host reply; a missing detail object raises an
    ''' exception here, which is stored in ListException and sets bCancel.
    ''' </summary>
    Private Sub InterpretHostResponse(ByRef response As IResponse)
        ListException = Nothing
        Try

            Dim responseStatusCode As String = response.StatusCode
            Dim responseStatusMessage As String = response.StatusMessage
            Dim responseStatusSeverity As String = response.StatusSeverity
            Dim responseDetailMessage As String = " Status = " & responseStatusCode & ", StatusMessage = " & responseStatusMessage & ", Status Severity = " & responseStatusSeverity

            Dim host As IHostRet = Nothing
            Dim versionMajor As String
            host = response.Detail
            versionMajor = host.MajorVersion.GetValue()
        Catch ex As Exception
            ListException = ex
            SubErrHandler(ListException.Message, 0, "", "", False, True)
            bCancel = True
        End Try
    End Sub

    ''' <summary>
    ''' Validates the company in the open file against the EIN stored in the registry, falling back
    ''' to the database TaxpayerID on a first connection, then checks name and EIN against the
    ''' database. If the reply has company data but no EIN, nothing is checked and no error is set.
    ''' </summary>
    Private Sub InterpretCompanyResponse(ByRef response As IResponse)
        ListException = Nothing
        Try
            'retrieve current custID from registry (if first customer - enTempCustomer record is removed in ClickOnce install
            gCustID = GetSetting("zalvilix", "efaact", "SwitchCustID", "")
            Dim responseStatusCode As String = response.StatusCode
            Dim responseStatusMessage As String = response.StatusMessage
            Dim responseStatusSeverity As String = response.StatusSeverity
            Dim responseDetailMessage As String = " Status = " & responseStatusCode & ", StatusMessage = " & responseStatusMessage & ", Status Severity = " & responseStatusSeverity

            Dim company As ICompanyRet = Nothing
            Dim QBCompanyName As String
            Dim RegCompanyEIN As String = Nothing

            company = response.Detail

            If company IsNot Nothing Then
                If company.EIN IsNot Nothing Then
                    CompanyEIN = company.EIN.GetValue
                    QBCompanyName = FnFixQuotes(company.CompanyName.GetValue)
                    bCancel = False

                    RegCompanyEIN = GetSetting("Zalvilix", "eFAACT", "QBCompanyEIN", "")
                    ' An empty registry value compares equal to "" and so is not greater; a stored
                    ' EIN means this PC has connected before.
                    If RegCompanyEIN > "" Then
                        If GetSetting("Zalvilix", "eFAACT", "SwitchCustID", "") = "" Then
                            SaveSetting("Zalvilix", "eFAACT", "SwitchCustID", gCustID)
                        End If
                    Else
                        'first time this customer connects - set SwitchCustID
                        'get custID from customer table, could be a returning customer doing a fresh reinstall
                        RegCompanyEIN = CompanySetting("TaxpayerID")
                    End If


                    'note: CustID switch would come here if eFD DB connection is changed

                    If CompanyEIN <> RegCompanyEIN Then
                        ' The switch is accepted either automatically on a first connection or by
                        ' the user's Yes; on a refusal the method throws.
                        If fnUpdateRegistry(CompanyEIN, RegCompanyEIN, QBCompanyName) Then
                            ' Key1 and Key2 are cleared only when switching away from a previously
                            ' stored EIN.
                            If RegCompanyEIN > "" Then
                                'Clear Key1-2 so that a new passphrase is gathered
                                SaveSetting("Zalvilix", "eFAACT", "Key1", "")
                                SaveSetting("Zalvilix", "eFAACT", "Key2", "")
                            End If
                            'local setting RegCompanyEIN was updated so that ActivateAERA would not display
                            RegCompanyEIN = GetSetting("Zalvilix", "eFAACT", "QBCompanyEIN", "")
                        Else
                            ListException = New Exception("Company file switch not validated for EIN " & CompanyEIN)
                            Throw ListException
                        End If
                    ElseIf CompanyEIN = "n/a" Then
                        'invalid EIN in QB record
                        bCancel = True
                        ListException = New Exception("Enter QuickBooks Company information before continuing.")
                        Throw ListException
                    End If

                    'compare database company name and CompanyEIN to QB company name and CompanyEIN
                    MaintainCompanyInfo(QBCompanyName, CompanyEIN, RegCompanyEIN, company)
                    ' MaintainCompanyInfo catches its own errors, so its result is checked here
                    ' and rethrown into this method's catch.
                    If ListException IsNot Nothing Then
                        Throw ListException
                    End If
                End If
            Else
                'no company info created in QB file, call Company Info form
                ListException = New Exception("QuickBooks file does not contain company information.  Setup QuickBooks company name before importing.")
                Throw ListException
            End If

        Catch ex As Exception
            ListException = ex
            bCancel = True
            SubErrHandler(ListException.Message, 0, "", "", False, True)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when the registry EIN may be replaced: automatically when no usable EIN is
    ''' stored, or after a Yes from the user. Returns False on No or when an exception is caught.
    ''' </summary>
    Private Function fnUpdateRegistry(ByVal QBCompanyEIN As String, ByVal RegCompanyEIN As String, ByVal QBCompanyName As String) As Boolean
        Dim ProductCode As String
        fnUpdateRegistry = False
        Try
            ' The first-time path is taken for an empty, Nothing or "NotAvail" value. Called from
            ' InterpretCompanyResponse, this means both the registry and the database TaxpayerID
            ' gave nothing usable.
            If IsDBNull(RegCompanyEIN) Or IsNothing(RegCompanyEIN) Or RegCompanyEIN = "" Or RegCompanyEIN = "NotAvail" Then
                'verify if first time local pc or first time company switch with this PC
                ProductCode = GetSetting("zalvilix", "efaact", "ProductCode", "")
                If ProductCode = "" Then
                    'get from CompanySetting and verify value is not ""
                    ProductCode = CompanySetting("ProductRegistrationCode")
                ElseIf ProductCode = "" Then
                    ListException = New Exception("eFAACT Product Code not available...")
                    Throw ListException
                End If

                SaveSetting("zalvilix", "efaact", "QBCompanyEIN", QBCompanyEIN)
                ' The update procedure keeps its own errors, so this method still returns True if
                ' the database write fails.
                SubUPDCompanyEINusingProductCode(ProductCode, QBCompanyEIN)
                fnUpdateRegistry = True
            Else
                'request approval to switch - defaults to Yes
                Dim response = MsgBox("Switch eFAACT connection to " & QBCompanyName & ": EIN " & QBCompanyEIN, MsgBoxStyle.YesNo, "eFAACT Connection")
                ' MsgBox blocks until the user answers, so this runs only in an interactive
                ' session.
                If response = MsgBoxResult.Yes Then
                    'User selected Yes, so continue processing code here.
                    SaveSetting("zalvilix", "efaact", "QBCompanyEIN", QBCompanyEIN)
                    SaveSetting("Zalvilix", "eFAACT", "SwitchCustID", gCustID)
                    fnUpdateRegistry = True
                Else
                    ' User selected No, so exit the Sub.
                    fnUpdateRegistry = False
                End If
            End If
        Catch ex As Exception
            ListException = ex
            SubLogEvent(ListException.Message, 0, "", "")
        End Try
    End Function

    ''' <summary>
    ''' Writes the EIN to the customer record identified by the product code and the SwitchCustID
    ''' registry value, defaulting to -1 when that value is absent. A stored empty value fails the
    ''' CInt conversion and is logged through the catch.
    ''' </summary>
    Private Sub SubUPDCompanyEINusingProductCode(ByVal ProductCode As String, ByVal QBCompanyEIN As String)
        Try
            Dim strError As String = String.Empty
            Dim exception As Exception = Nothing
            Dim colParams As New zalvilix.web.package.parms
            colParams.Add(New zalvilix.web.package.parm("ProductCode", SqlDbType.NVarChar, ProductCode))
            colParams.Add(New zalvilix.web.package.parm("CompanyEIN", SqlDbType.NVarChar, QBCompanyEIN))
            colParams.Add(New zalvilix.web.package.parm("customerid", SqlDbType.Int, CInt(GetSetting("zalvilix", "efaact", "SwitchCustID", "-1"))))
            Dim dr As IDataReader = eFAACT.GetData("eFAACTSupport", "efs_UPDtblCustomer_CompanyEIN_FirstTimeOnly", colParams)
        Catch ex As Exception
            ListException = ex
            SubLogEvent(ListException.Message, 0, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Loads the company name and TaxpayerID from the database and either records the QuickBooks
    ''' values or rejects the file when they differ. Mismatches clear Key1 and Key2 and leave the
    ''' error in ListException for the caller.
    ''' </summary>
    Public Sub MaintainCompanyInfo(ByVal QBCompanyName As String, ByVal QBCompanyEIN As String, ByVal RegCompanyEIN As String,
                              ByVal CompanyRet As ICompanyRet)
        ListException = Nothing

        Try
            Dim DBCustID As String = String.Empty
            Dim SyncDescription As String = "Sync Lists Message"
            Dim TbCompanyName As String = Nothing
            Dim TbCompanyEIN As String = Nothing
            Dim colParams As New zalvilix.web.package.parms
            Dim dr As IDataReader = eFAACT.GetData(DBName, "ef_company_Get", colParams)
            ' Rows are name/value pairs; only CompanyName and TaxpayerID are kept, and a later row
            ' of the same type overwrites an earlier one.
            While dr.Read
                If dr.GetString(dr.GetOrdinal("MyType")) = "CompanyName" Then
                    TbCompanyName = dr.GetString(dr.GetOrdinal("MyValue"))
                ElseIf dr.GetString(dr.GetOrdinal("MyType")) = "TaxpayerID" Then
                    TbCompanyEIN = dr.GetString(dr.GetOrdinal("MyValue"))
                End If
            End While

            ' Also true when no CompanyName row was read, since a Nothing string equals "" in this
            ' comparison, so an empty database takes the first-connection path.
            If TbCompanyName = "" Then
                'first connection to database for this eF customer
                'verify if this is Key1 Sync or a first time eF install
                MaintainCompanyDetail(QBCompanyName, QBCompanyEIN, CompanyRet)
            Else
                ' Both names go through FnFixQuotes before comparing, because QBCompanyName was
                ' already passed through it by InterpretCompanyResponse.
                If QBCompanyName <> FnFixQuotes(TbCompanyName) Or TbCompanyEIN <> QBCompanyEIN Then
                    RaiseEvent Status("Open QuickBooks file registered to: " & TbCompanyName.ToString & " (name is case sensitive)")
                    bCancel = True
                    SaveSetting("Zalvilix", "eFAACT", "Key1", "")
                    SaveSetting("Zalvilix", "eFAACT", "Key2", "")
                    Dim mycompany As String = TbCompanyName.ToString
                    ListException = New Exception("Open QuickBooks file registered to: " & mycompany & " OR update eF Company Preferences (name is case sensitive)")
                    ' Thrown into this method's own catch, which stores it in ListException;
                    ' InterpretCompanyResponse then rethrows it.
                    Throw ListException
                Else
                    MaintainCompanyDetail(QBCompanyName, QBCompanyEIN, CompanyRet)
                End If
            End If

        Catch ex As Exception
            ListException = ex
            SubLogEvent(ListException.Message, 0, "", "")
        End Try
    End Sub
    '===MAINTAIN COMPANY TABLE FUNCTIONS===
    Public Sub MaintainCompanyDetail(ByVal QBCompanyName As String, ByVal QBCompanyEIN As String, ByVal CompanyRet As ICompanyRet)
        ListException = Nothing
        Try
            Dim colParams As New zalvilix.web.package.parms
            colParams.Add(New zalvilix.web.package.parm("QBCompanyName", SqlDbType.NVarChar, QBCompanyName))
            colParams.Add(New zalvilix.web.package.parm("QBCompanyEIN", SqlDbType.NVarChar, QBCompanyEIN))
            Dim dr As IDataReader = eFAACT.GetData(DBName, "ef_company_update", colParams)
        Catch ex As Exception
            ListException = ex
            SubLogEvent(ListException.Message, 0, "", "")
        End Try
    End Sub

End Class
