' Pulls list data from a QuickBooks company file through the QBFC request set and hands most
' responses, as XML, to the eFAACT procedure ef_qbi_processqbresponse. QBRequests drives one pass:
' it connects, sends a company query first, then either a single customer or employee query or the
' full chain of account, item, class, vendor, price level, payroll, customer and employee queries,
' depending on requesttype. Each Build method only sets filters and returned fields on a request
' already appended to the shared requestMsgSet, and SendQBRequest then sends whatever is appended
' and clears the set, so append, build and send must stay paired for every query. Errors are
' parked in the public Exception field and the ActionCancelled text rather than always thrown, and
' progress goes out through the Status event. Option Compare Text makes string comparisons here
' case-insensitive, so a requesttype of "customerquery" still selects the customer branch.
Option Compare Text

Imports QBFC15Lib
Imports zalvilix.web.package


''' <summary>
''' Callers set the Rti properties and IncludeInactive, handle Status, then call QBRequests;
''' afterwards Exception, ActionCancelled and QBInterface.QBConnectError show whether the pass
''' failed.
''' </summary>
Public Class eFQBI_ProcessList
    ''' <summary>
    ''' Shared error slot: methods that catch a failure store it here, and SendQBRequest reads it
    ''' after the eFAACT hand-off to decide whether to stop. Several Build methods reset it to
    ''' Nothing first.
    ''' </summary>
    Public Exception As Exception
    ''' <summary>
    ''' Text for the caller describing why the pass stopped; it is filled from exception messages,
    ''' prefixed with the QB element name when the eFAACT hand-off failed.
    ''' </summary>
    Public ActionCancelled As String = Nothing
    Public IncludeInactive As Boolean = False 'always brings only active records
    ''' <summary>
    ''' Raised with progress text such as "Importing Vendors" then "Synchronizing Vendors"; handlers
    ''' run synchronously, so a slow handler slows the import.
    ''' </summary>
    Public Event Status(Status As String)
    ''' <summary>
    ''' Holds the QB session manager and the one request message set reused by every query in this
    ''' class.
    ''' </summary>
    Public QBInterface As New QBInterfaceActivity
    ''' <summary>
    ''' When set, the pass runs in single-record mode: a start marker is logged, the connecting
    ''' status and the accrual update are skipped, and customer or employee queries can be narrowed
    ''' to this ID.
    ''' </summary>
    Dim ListID As String = Nothing
    ''' <summary>
    ''' Read only by BuildCustomerQuery, which queries this ID whenever the single-ID customer case
    ''' does not apply.
    ''' </summary>
    Dim AfterMergeListID As String = Nothing
    ''' <summary>
    ''' CustomerQuery or EmployeeQuery runs just that query after the company query; any other
    ''' value, including Nothing, runs the full chain.
    ''' </summary>
    Dim requesttype As String = Nothing
    Dim EventOp As String = Nothing

    ''' <summary>
    ''' Each setter only stores into the private field above; with no getters, the values can be
    ''' read back only inside this class.
    ''' </summary>
    Public WriteOnly Property RtiListID As String
        Set(value As String)
            ListID = value
        End Set
    End Property
    Public WriteOnly Property RtiAfterMergeListID As String
        Set(value As String)
            AfterMergeListID = value
        End Set
    End Property
    Public WriteOnly Property Rtirequesttype As String
        Set(value As String)
            requesttype = value
        End Set
    End Property
    Public WriteOnly Property RtiEventOp As String
        Set(value As String)
            EventOp = value
        End Set
    End Property
    ''' <summary>
    ''' Opens the session, sends queries one at a time and closes the connection either after the
    ''' last query or in Catch. Connection set-up failures and a cancelled accrual update with an
    ''' error are thrown into Catch; failures inside SendQBRequest are logged there and the chain
    ''' carries on.
    ''' </summary>
    Sub QBRequests()
        If Not IsNothing(ListID) Then
            SubErrHandler("ProcessList", 0, "Start", "", False, True)
        End If
        Try

            If IsNothing(IncludeInactive) Then IncludeInactive = False
            Dim QBConnectMode As Integer = 1

            Dim QBCustomerQuery As QBFC15Lib.ICustomerQuery



            If IsNothing(ListID) Then
                RaiseEvent Status("Connecting with QuickBooks file...")
            End If

            ' SubQBConnect and SetUpRequest report failure through QBConnectError instead of
            ' throwing, so each is checked and turned into an exception; Catch then still calls
            ' CloseConnection.
            QBInterface.SubQBConnect(QBConnectMode)
            If QBInterface.QBConnectError Then
                Exception = New Exception(QBInterface.ListException.Message)
                Throw Exception
            End If
            QBInterface.SetUpRequest()
            If QBInterface.QBConnectError Then
                Exception = New Exception(QBInterface.ListException.Message)
                Throw Exception
            End If


            ' The company query goes out first on every path, before requesttype is examined.
            QBInterface.requestMsgSet.AppendCompanyQueryRq()
            SendQBRequest("CompanyQuery")


            ' Single-query mode: only the customer query follows, and BuildCustomerQuery decides
            ' whether it is narrowed to one ID.
            If requesttype = "CustomerQuery" Then
                QBCustomerQuery = QBInterface.requestMsgSet.AppendCustomerQueryRq
                BuildCustomerQuery(QBCustomerQuery)
                Call SendQBRequest("CustomerQuery")
            ElseIf requesttype = "EmployeeQuery" Then

                'check to see if this is just a refresh were external source is on.
                'if it is then need to send the update for those employees before an import.  
                Dim externalemployeersource As Boolean = False
                ' SendQBRequestforEmployeeMod clears and reuses requestMsgSet, so it has to finish
                ' before the employee query is appended below.
                externalemployeersource = CBool(modGlobal.CompanySetting("ExternalEmployeeSource"))
                If externalemployeersource = "1" Then
                    SendQBRequestforEmployeeMod()
                End If

                Dim QBEmployeeQuery As QBFC15Lib.IEmployeeQuery
                QBEmployeeQuery = QBInterface.requestMsgSet.AppendEmployeeQueryRq
                BuildEmployeeQuery(QBEmployeeQuery)
                Call SendQBRequest("EmployeeQuery")
                ' Accruals are updated only on full-list runs, when ListID is Nothing, and when
                ' the QBUpdateAccrual setting reads true.
                If IsNothing(ListID) And SyncAccruals() Then
                    Dim cEmployeeAccrual As New clsUpdateEmployeeAccrual
                    RaiseEvent Status("Employee Accruals...")
                    cEmployeeAccrual.subSendEmployeeAccrual()

                    ' The accrual object's Exception is rethrown only when bCancel is set after
                    ' the update; otherwise the pass goes on to close the connection normally.
                    If bCancel Then
                        ActionCancelled = "Updating Employee Accruals"
                        If Not IsNothing(cEmployeeAccrual.Exception) Then
                            Exception = cEmployeeAccrual.Exception
                            Throw Exception
                        End If
                    End If
                End If
            Else

                ' Full chain: each query is appended, built and sent on its own, so every
                ' DoRequests call carries one request and a failure in one query does not stop the
                ' next.
                QBInterface.requestMsgSet.AppendPreferencesQueryRq()
                SendQBRequest("PreferencesQuery")

                Dim QBAcountQuery As IAccountQuery
                QBAcountQuery = QBInterface.requestMsgSet.AppendAccountQueryRq
                BuildAccountQuery(QBAcountQuery)
                SendQBRequest("AccountQuery")

                Dim ItemOtherQuery As IItemOtherChargeQuery
                ItemOtherQuery = QBInterface.requestMsgSet.AppendItemOtherChargeQueryRq
                BuildItemOtherQuery(ItemOtherQuery)
                Call SendQBRequest("ItemOtherQuery")

                Dim QBClassQuery As IClassQuery
                QBClassQuery = QBInterface.requestMsgSet.AppendClassQueryRq
                BuildClassQuery(QBClassQuery)
                SendQBRequest("ClassQuery")

                Dim QBVendorQuery As IVendorQuery
                QBVendorQuery = QBInterface.requestMsgSet.AppendVendorQueryRq
                BuildVendorQuery(QBVendorQuery)
                Call SendQBRequest("VendorQuery")

                ' Query to validate there are eF Vendor Types in QB
                Dim QBVendorTypeQuery As IVendorTypeQuery
                ' Built inline: active vendor types whose name starts with "ef_". SendQBRequest
                ' treats this query specially and never forwards its result to eFAACT.
                QBVendorTypeQuery = QBInterface.requestMsgSet.AppendVendorTypeQueryRq
                QBVendorTypeQuery.ORListQuery.ListFilter.ORNameFilter.NameFilter.MatchCriterion.SetValue(ENMatchCriterion.mcStartsWith)
                QBVendorTypeQuery.ORListQuery.ListFilter.ORNameFilter.NameFilter.Name.SetValue("ef_")
                QBVendorTypeQuery.ORListQuery.ListFilter.ActiveStatus.SetValue(ENActiveStatus.asActiveOnly)
                Call SendQBRequest("VendorTypeQuery")

                Dim QBPriceLevelQuery As IPriceLevelQuery
                QBPriceLevelQuery = QBInterface.requestMsgSet.AppendPriceLevelQueryRq
                BuildPriceLevelQuery(QBPriceLevelQuery)
                Call SendQBRequest("PriceLevelQuery")

                Dim QBItemServiceQuery As IItemServiceQuery
                QBItemServiceQuery = QBInterface.requestMsgSet.AppendItemServiceQueryRq
                BuildItemServiceQuery(QBItemServiceQuery)
                SendQBRequest("ItemServiceQuery")

                Dim QBItemInventoryQuery As IItemInventoryQuery
                QBItemInventoryQuery = QBInterface.requestMsgSet.AppendItemInventoryQueryRq
                BuildItemInventoryQuery(QBItemInventoryQuery)
                Call SendQBRequest("ItemInventoryQuery")

                Dim QBItemInventoryAssemblyQuery As IItemInventoryAssemblyQuery
                QBItemInventoryAssemblyQuery = QBInterface.requestMsgSet.AppendItemInventoryAssemblyQueryRq
                BuildItemInventoryAssemblyQuery(QBItemInventoryAssemblyQuery)
                Call SendQBRequest("ItemInventoryAssemblyQuery")

                Dim QBItemNonInventoryQuery As IItemNonInventoryQuery
                QBItemNonInventoryQuery = QBInterface.requestMsgSet.AppendItemNonInventoryQueryRq
                BuildItemNONInventoryQuery(QBItemNonInventoryQuery)
                Call SendQBRequest("ItemNonInventoryQuery")

                Dim QBItemFixedAssetQuery As IItemFixedAssetQuery
                QBItemFixedAssetQuery = QBInterface.requestMsgSet.AppendItemFixedAssetQueryRq
                BuildItemFixedAssetQuery(QBItemFixedAssetQuery)
                Call SendQBRequest("ItemFixedAssetQuery")

                Dim QBPayrollItemWageQuery As IPayrollItemWageQuery
                QBPayrollItemWageQuery = QBInterface.requestMsgSet.AppendPayrollItemWageQueryRq
                BuildPayrollItemQuery(QBPayrollItemWageQuery)
                Call SendQBRequest("PayrollItemWageQuery")

                Dim QBPayrollItemQueryNonWage As IPayrollItemNonWageQuery
                QBPayrollItemQueryNonWage = QBInterface.requestMsgSet.AppendPayrollItemNonWageQueryRq
                ' Non-wage payroll items are fetched including inactive ones whatever
                ' IncludeInactive says, and with no element list restricting the returned fields.
                QBPayrollItemQueryNonWage.ORListQuery.ListFilter.ActiveStatus.SetValue(ENActiveStatus.asAll)
                Call SendQBRequest("PayrollItemNonWageQuery")

                ' The same ListID, AfterMergeListID and requesttype rules in BuildCustomerQuery
                ' apply here, so a set ListID with a requesttype outside the two single modes
                ' queries AfterMergeListID.
                QBCustomerQuery = QBInterface.requestMsgSet.AppendCustomerQueryRq
                BuildCustomerQuery(QBCustomerQuery)
                Call SendQBRequest("CustomerQuery")

                'check to see if this is just a refresh were external source is on.
                'if it is then need to send the update for those employees before an import.  
                Dim externalemployeersource As Boolean = False
                ' Same push of external employees as in the single employee branch, again done
                ' before the employee query is appended.
                externalemployeersource = CBool(modGlobal.CompanySetting("ExternalEmployeeSource"))
                If externalemployeersource = "1" Then
                    SendQBRequestforEmployeeMod()
                End If


                Dim QBEmployeeQuery As QBFC15Lib.IEmployeeQuery
                QBEmployeeQuery = QBInterface.requestMsgSet.AppendEmployeeQueryRq
                BuildEmployeeQuery(QBEmployeeQuery)
                Call SendQBRequest("EmployeeQuery")
                If IsNothing(ListID) And SyncAccruals() Then
                    Dim cEmployeeAccrual As New clsUpdateEmployeeAccrual
                    RaiseEvent Status("Employee Accruals...")
                    cEmployeeAccrual.subSendEmployeeAccrual()

                    If bCancel Then
                        ActionCancelled = "Updating Employee Accruals"
                        If Not IsNothing(cEmployeeAccrual.Exception) Then
                            Exception = cEmployeeAccrual.Exception
                            Throw Exception
                        End If
                    End If
                End If
            End If


            ' ProcessingOpenedQB is cleared together with closing the session, both here and in
            ' Catch.
            QBInterface.sessionManager.CloseConnection()
            QBInterface.ProcessingOpenedQB = False

        Catch ex As Exception
            ' A thrown failure is logged, flagged on QBConnectError and copied into
            ' ActionCancelled, so the caller learns of it without an exception leaving QBRequests.
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
            QBInterface.QBConnectError = True
            ActionCancelled = Exception.Message
            QBInterface.sessionManager.CloseConnection()
            QBInterface.ProcessingOpenedQB = False
        End Try
    End Sub
    ''' <summary>
    ''' Reads the QBUpdateAccrual company setting from eFAACT. When several rows come back the last
    ''' one wins, and no rows leave the False default. SettingValue is converted implicitly to
    ''' Boolean, so a value that cannot convert, like any database error, lands in Catch and returns
    ''' False.
    ''' </summary>
    Private Function SyncAccruals() As Boolean

        SyncAccruals = False
        Try
            Dim p As New parms
            Dim dr As IDataReader
            With p
                .Add(New parm("SettingType", SqlDbType.NVarChar, "QBUpdateAccrual"))
            End With
            dr = eFAACT.GetData(DBName, "ef_companysettings_get", p)
            While dr.Read
                SyncAccruals = dr.GetValue(dr.GetOrdinal("SettingValue"))
            End While
            p.Clear()
            dr.Close()
        Catch ex As Exception
            SyncAccruals = False
        End Try
    End Function
    ''' <summary>
    ''' Pushes employee records held in eFAACT to QB before an employee import. Rows without an
    ''' EmployeeListID become EmployeeAdd requests, rows with a ListID and an EditSequence become
    ''' EmployeeMod requests, and rows with a ListID but no EditSequence are skipped. All requests
    ''' go out in one DoRequests batch. Errors are logged and stored, not passed to the caller, so
    ''' the employee query after this still runs.
    ''' </summary>
    Private Sub SendQBRequestforEmployeeMod()

        Dim dr As IDataReader = Nothing
        Try
            ' Starts from an empty request set so only this batch is sent; roeContinue lets the
            ' remaining adds and mods proceed when one of them fails.
            QBInterface.requestMsgSet.ClearRequests()
            QBInterface.requestMsgSet.Attributes.OnError = ENRqOnError.roeContinue
            Dim QBEmployeeAdd As IEmployeeAdd
            Dim QBEmployeeMod As IEmployeeMod
            Dim arc As Integer = 0
            Dim brc As Integer = 0
            Dim strstatus As String = Nothing
            Dim p As New parms
            ' The procedure is called with an empty parameter list.
            dr = eFAACT.GetData(DBName, "ef_qbi_employee_get", p)


            While dr.Read()
                ' A null EmployeeListID marks an employee not yet in QB, so an add request is
                ' built for it.
                If dr.GetValue(dr.GetOrdinal("EmployeeListID")) Is DBNull.Value Then
                    QBEmployeeAdd = QBInterface.requestMsgSet.AppendEmployeeAddRq
                    arc = arc + 1
                    QBEmployeeAdd.Name.SetValue(dr.GetValue(dr.GetOrdinal("EmployeeName")))
                    QBEmployeeAdd.FirstName.SetValue(dr.GetValue(dr.GetOrdinal("FirstName")))
                    If Not dr.GetValue(dr.GetOrdinal("MiddleName")) Is Convert.DBNull Then
                        QBEmployeeAdd.MiddleName.SetValue(dr.GetValue(dr.GetOrdinal("MiddleName")))
                    End If
                    QBEmployeeAdd.LastName.SetValue(dr.GetValue(dr.GetOrdinal("LastName")))
                    ' HireDate has no null check: a null value makes CDate fail, which ends the
                    ' loop in Catch and sends none of the batch. The mod path below behaves the
                    ' same way.
                    QBEmployeeAdd.HiredDate.SetValue(CDate(dr.GetValue(dr.GetOrdinal("HireDate")).ToString()))
                    If Not dr.GetValue(dr.GetOrdinal("ReleaseDate")) Is Convert.DBNull Then
                        QBEmployeeAdd.ReleasedDate.SetValue(CDate(dr.GetValue(dr.GetOrdinal("ReleaseDate"))))
                    End If
                    If Not dr.GetValue(dr.GetOrdinal("SSN")) Is Convert.DBNull Then
                        QBEmployeeAdd.SSN.SetValue(dr.GetValue(dr.GetOrdinal("SSN")))
                    End If
                    If Not dr.GetValue(dr.GetOrdinal("MobileNumber")) Is Convert.DBNull Then
                        QBEmployeeAdd.Mobile.SetValue(dr.GetValue(dr.GetOrdinal("MobileNumber")))
                    End If
                    ' IsActive 1 maps to True and any other non-null value to False; a null leaves
                    ' IsActive off the request.
                    If Not dr.GetValue(dr.GetOrdinal("IsActive")) Is Convert.DBNull Then
                        If dr.GetValue(dr.GetOrdinal("IsActive")) = 1 Then
                            strstatus = "True"
                        Else
                            strstatus = "False"
                        End If
                        QBEmployeeAdd.IsActive.SetValue(CBool(strstatus))
                    End If
                Else
                    ' A mod request needs the EditSequence last seen from QB, so rows without one
                    ' produce no request at all.
                    If Not dr.GetValue(dr.GetOrdinal("EditSequence")) Is DBNull.Value Then
                        QBEmployeeMod = QBInterface.requestMsgSet.AppendEmployeeModRq
                        brc = brc + 1
                        QBEmployeeMod.ListID.SetValue(dr.GetValue(dr.GetOrdinal("EmployeeListID")))
                        If Not dr.GetValue(dr.GetOrdinal("EditSequence")) Is Convert.DBNull Then
                            QBEmployeeMod.EditSequence.SetValue(dr.GetValue(dr.GetOrdinal("EditSequence")))
                        End If
                        If Not dr.GetValue(dr.GetOrdinal("EmployeeName")) Is DBNull.Value Then
                            QBEmployeeMod.Name.SetValue(dr.GetValue(dr.GetOrdinal("EmployeeName")))
                        End If
                        QBEmployeeMod.FirstName.SetValue(dr.GetValue(dr.GetOrdinal("FirstName")))
                        If Not dr.GetValue(dr.GetOrdinal("MiddleName")) Is Convert.DBNull Then
                            QBEmployeeMod.MiddleName.SetValue(dr.GetValue(dr.GetOrdinal("MiddleName")))
                        End If
                        QBEmployeeMod.LastName.SetValue(dr.GetValue(dr.GetOrdinal("LastName")))
                        QBEmployeeMod.HiredDate.SetValue(CDate(dr.GetValue(dr.GetOrdinal("HireDate"))))
                        If Not dr.GetValue(dr.GetOrdinal("ReleaseDate")) Is Convert.DBNull Then
                            QBEmployeeMod.ReleasedDate.SetValue(CDate(dr.GetValue(dr.GetOrdinal("ReleaseDate"))))
                        End If
                        If Not dr.GetValue(dr.GetOrdinal("SSN")) Is Convert.DBNull Then
                            QBEmployeeMod.SSN.SetValue(dr.GetValue(dr.GetOrdinal("SSN")))
                        End If

                        If Not dr.GetValue(dr.GetOrdinal("MobileNumber")) Is Convert.DBNull Then
                            QBEmployeeMod.Mobile.SetValue(dr.GetValue(dr.GetOrdinal("MobileNumber")))
                        End If
                        If Not dr.GetValue(dr.GetOrdinal("IsActive")) Is Convert.DBNull Then
                            If dr.GetValue(dr.GetOrdinal("IsActive")) = "1" Then
                                strstatus = "True"
                            Else
                                strstatus = "False"
                            End If
                            QBEmployeeMod.IsActive.SetValue(CBool(strstatus))
                        End If
                    End If
                End If
            End While

            ' arc and brc count the appended adds and mods; with both at zero nothing is sent and
            ' no status is raised.
            If arc + brc > 0 Then
                If Not IsNothing(QBInterface.requestMsgSet) Then
                    Dim msgSetResponse As IMsgSetResponse
                    msgSetResponse = QBInterface.sessionManager.DoRequests(QBInterface.requestMsgSet)

                    Dim eQBElement As String
                    RaiseEvent Status("Synchronizing External Employees")
                    ' Adds and mods come back in one response, handed to eFAACT under the single
                    ' element name EmployeeMod.
                    eQBElement = "EmployeeMod"
                    If Not msgSetResponse Is Nothing Then
                        SendQBResponseToeFAACT(eQBElement, msgSetResponse.ToXMLString)
                        If Not Exception Is Nothing Then
                            ActionCancelled = eQBElement & vbCrLf & Exception.Message
                            Throw Exception
                        End If

                    End If
                End If
            End If


            QBInterface.requestMsgSet.ClearRequests()

        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
            ActionCancelled = Exception.Message
        Finally
            If Not IsNothing(dr) Then dr.Close()
            ' Clearing again in Finally keeps half-built adds or mods from a failed run from being
            ' sent with the next query.
            If Not IsNothing(QBInterface.requestMsgSet) Then QBInterface.requestMsgSet.ClearRequests()
        End Try


    End Sub

    ''' <summary>
    ''' Sends every request currently appended to requestMsgSet, reports progress under a readable
    ''' label and forwards the XML response to eFAACT. Failures are logged and kept in Exception but
    ''' not rethrown, so QBRequests moves on to its next query.
    ''' </summary>
    Sub SendQBRequest(QBElement As String)
        Try
            Dim sDisplayElement As String = Nothing
            ' An element name missing from this list leaves the label Nothing, so the status reads
            ' just "Importing ".
            Select Case QBElement
                Case "AccountQuery"
                    sDisplayElement = "Accounts"
                Case "ItemOtherQuery"
                    sDisplayElement = "Other Charge Items"
                Case "ClassQuery"
                    sDisplayElement = "Classes"
                Case "VendorQuery"
                    sDisplayElement = "Vendors"
                Case "VendorTypeQuery"
                    sDisplayElement = "Vendor Types"
                Case "PriceLevelQuery"
                    sDisplayElement = "Price Levels"
                Case "ItemServiceQuery"
                    sDisplayElement = "Service Items"
                Case "ItemInventoryQuery"
                    sDisplayElement = "Inventory Items"
                Case "ItemNonInventoryQuery"
                    sDisplayElement = "NonInventory Items"
                Case "ItemInventoryAssemblyQuery"
                    sDisplayElement = "InventoryAssembly Items"
                Case "ItemFixedAssetQuery"
                    sDisplayElement = "FixedAsset Items"
                Case "PayrollItemWageQuery"
                    sDisplayElement = "Payroll Items"
                Case "PayrollItemNonWageQuery"
                    sDisplayElement = "Payroll Items NonWage"
                Case "CustomerQuery"
                    sDisplayElement = "Customers and Jobs"
                Case "EmployeeQuery"
                    sDisplayElement = "Employees"
                Case "CompanyQuery"
                    sDisplayElement = "Company"
                Case "PreferencesQuery"
                    sDisplayElement = "QB Preferences"
            End Select
            RaiseEvent Status("Importing " & sDisplayElement)
            QBInterface.requestMsgSet.Attributes.OnError = ENRqOnError.roeContinue
            Dim msgSetResponse As IMsgSetResponse
            ' DoRequests runs the whole appended batch synchronously and returns one response per
            ' request.
            msgSetResponse = QBInterface.sessionManager.DoRequests(QBInterface.requestMsgSet)
            RaiseEvent Status("Synchronizing " & sDisplayElement)
            ' The vendor type result is never forwarded to eFAACT; it only decides whether the two
            ' eF vendor types must be created.
            If QBElement = "VendorTypeQuery" Then
                ' If the eF Vendor Types don't exist in QB then we will create them
                Dim responseList As IResponseList = msgSetResponse.ResponseList
                Dim response As IResponse = responseList.GetAt(0)
                ' Only the first response is read, since the call carried a single query.
                ' StatusCode 1 is taken as no match, so eF_Expense and eF_TimeCard are added in
                ' one further batch; any other code adds nothing, and the add response is not
                ' examined.
                If response.StatusCode = 1 Then 'Create the eF Vendor Types in QB
                    QBInterface.requestMsgSet.ClearRequests()
                    QBInterface.requestMsgSet.Attributes.OnError = ENRqOnError.roeContinue
                    Dim vendorTypeAdd As IVendorTypeAdd
                    vendorTypeAdd = QBInterface.requestMsgSet.AppendVendorTypeAddRq
                    vendorTypeAdd.Name.SetValue("eF_Expense")
                    vendorTypeAdd.IsActive.SetValue(True)
                    vendorTypeAdd = QBInterface.requestMsgSet.AppendVendorTypeAddRq
                    vendorTypeAdd.Name.SetValue("eF_TimeCard")
                    vendorTypeAdd.IsActive.SetValue(True)
                    msgSetResponse = QBInterface.sessionManager.DoRequests(QBInterface.requestMsgSet)
                    QBInterface.requestMsgSet.ClearRequests()
                End If
            Else 'QBElement <> "VendorTypeQuery"
                ' A Nothing response skips the hand-off. SendQBResponseToeFAACT reports failure
                ' only through Exception, which is checked here and thrown into this method's
                ' Catch with the element name in ActionCancelled.
                If Not msgSetResponse Is Nothing Then
                    SendQBResponseToeFAACT(QBElement, msgSetResponse.ToXMLString)
                    If Not Exception Is Nothing Then
                        ActionCancelled = QBElement & vbCrLf & Exception.Message
                        Throw Exception
                    End If
                End If
            End If 'QBElement = "VendorTypeQuery"
            QBInterface.requestMsgSet.ClearRequests()
        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
        Finally
            ' Clearing in Finally as well as after success keeps this call's requests from being
            ' resent with the next query appended to the shared set.
            If Not IsNothing(QBInterface.requestMsgSet) Then QBInterface.requestMsgSet.ClearRequests()
        End Try
    End Sub
    ''' <summary>
    ''' Passes the element name and the full response XML as NVarChar parameters to
    ''' ef_qbi_processqbresponse; the returned reader is closed unread. A failure sets Exception and
    ''' is logged without throwing.
    ''' </summary>
    Sub SendQBResponseToeFAACT(QBElement As String, QBXMLresponse As String)
        Try
            Dim p As New parms
            Dim dr As IDataReader
            With p
                .Add(New parm("QBElement", SqlDbType.NVarChar, QBElement))
                .Add(New parm("QBXMLResponse", SqlDbType.NVarChar, QBXMLresponse))
            End With
            dr = eFAACT.GetData(DBName, "ef_qbi_processqbresponse", p)
            dr.Close()
        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
        End Try

    End Sub
    ''' <summary>
    ''' Inventory, assembly and non-inventory items are limited to active records whatever
    ''' IncludeInactive says.
    ''' </summary>
    Sub BuildItemInventoryQuery(ItemInventoryQuery As IItemInventoryQuery)
        ItemInventoryQuery.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ActiveStatus.SetValue(ENActiveStatus.asActiveOnly)
    End Sub
    Sub BuildItemInventoryAssemblyQuery(ItemInventoryAssemblyQuery As IItemInventoryAssemblyQuery)
        ItemInventoryAssemblyQuery.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ActiveStatus.SetValue(ENActiveStatus.asActiveOnly)
    End Sub
    Sub BuildItemNONInventoryQuery(ItemNonInventoryQuery As IItemNonInventoryQuery)
        ItemNonInventoryQuery.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ActiveStatus.SetValue(ENActiveStatus.asActiveOnly)
    End Sub
    ''' <summary>
    ''' Fixed assets are fetched including inactive ones whatever IncludeInactive says.
    ''' </summary>
    Sub BuildItemFixedAssetQuery(ItemFixedAssetQuery As IItemFixedAssetQuery)
        ItemFixedAssetQuery.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ActiveStatus.SetValue(ENActiveStatus.asAll)
    End Sub


    ''' <summary>
    ''' Price levels are limited to active ones whatever IncludeInactive says.
    ''' </summary>
    Private Sub BuildPriceLevelQuery(PriceLevelQuery As IPriceLevelQuery)
        PriceLevelQuery.ORPriceLevelQuery.PriceLevelFilter.ActiveStatus.SetValue(ENActiveStatus.asActiveOnly)
    End Sub

    ''' <summary>
    ''' The account, other-charge, class, vendor, payroll-wage and service builders share this
    ''' pattern: IncludeInactive True asks for all records, False for active ones only.
    ''' </summary>
    Private Sub BuildAccountQuery(ByRef AccountQuery As IAccountQuery)
        If IncludeInactive Then
            AccountQuery.ORAccountListQuery.AccountListFilter.ActiveStatus.SetValue(ENActiveStatus.asAll)
        Else
            AccountQuery.ORAccountListQuery.AccountListFilter.ActiveStatus.SetValue(ENActiveStatus.asActiveOnly)
        End If

        ' The element list trims each account in the response to the ten fields named here, which
        ' keeps the XML handed to eFAACT smaller.
        AccountQuery.IncludeRetElementList.Add("ListID")
        AccountQuery.IncludeRetElementList.Add("TimeModified")
        AccountQuery.IncludeRetElementList.Add("Name")
        AccountQuery.IncludeRetElementList.Add("FullName")
        AccountQuery.IncludeRetElementList.Add("IsActive")
        AccountQuery.IncludeRetElementList.Add("ParentRef")
        AccountQuery.IncludeRetElementList.Add("SubLevel")
        AccountQuery.IncludeRetElementList.Add("AccountType")
        AccountQuery.IncludeRetElementList.Add("AccountNumber")
        AccountQuery.IncludeRetElementList.Add("BankNumber")

    End Sub
    Private Sub BuildItemOtherQuery(ByRef ItemOtherQuery As IItemOtherChargeQuery)
        If IncludeInactive Then
            ItemOtherQuery.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ActiveStatus.SetValue(ENActiveStatus.asAll)
        Else
            ItemOtherQuery.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ActiveStatus.SetValue(ENActiveStatus.asActiveOnly)
        End If

    End Sub
    Private Sub BuildClassQuery(ByRef ClassQuery As IClassQuery)
        If IncludeInactive Then
            ClassQuery.ORListQuery.ListFilter.ActiveStatus.SetValue(ENActiveStatus.asAll)
        Else
            ClassQuery.ORListQuery.ListFilter.ActiveStatus.SetValue(ENActiveStatus.asActiveOnly)
        End If
    End Sub
    Private Sub BuildVendorQuery(ByRef VendorQuery As IVendorQuery)
        ' Clears any Exception left by an earlier query, so the check after the vendor hand-off in
        ' SendQBRequest reacts only to failures from this step on.
        Exception = Nothing
        Try
            If IncludeInactive Then
                VendorQuery.ORVendorListQuery.VendorListFilter.ActiveStatus.SetValue(ENActiveStatus.asAll)
            Else
                VendorQuery.ORVendorListQuery.VendorListFilter.ActiveStatus.SetValue(ENActiveStatus.asActiveOnly)
            End If
        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
        End Try
    End Sub
    Private Sub BuildPayrollItemQuery(ByRef PayrollItemWageQuery As IPayrollItemWageQuery)
        Exception = Nothing
        Try
            If IncludeInactive Then
                PayrollItemWageQuery.ORListQuery.ListFilter.ActiveStatus.SetValue(ENActiveStatus.asAll)
            Else
                PayrollItemWageQuery.ORListQuery.ListFilter.ActiveStatus.SetValue(ENActiveStatus.asActiveOnly)
            End If
        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
        End Try

    End Sub
    Private Sub BuildItemServiceQuery(ByRef ItemServiceQuery As IItemServiceQuery)
        Try
            If IncludeInactive Then
                ItemServiceQuery.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ActiveStatus.SetValue(ENActiveStatus.asAll)
            Else
                ItemServiceQuery.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ActiveStatus.SetValue(ENActiveStatus.asActiveOnly)
            End If

            ' Only these eight elements come back for service items; both SalesOrPurchase and
            ' SalesAndPurchase are listed, so the element list keeps whichever one an item
            ' carries.
            ItemServiceQuery.IncludeRetElementList.Add("ListID")
            ItemServiceQuery.IncludeRetElementList.Add("TimeCreated")
            ItemServiceQuery.IncludeRetElementList.Add("TimeModified")
            ItemServiceQuery.IncludeRetElementList.Add("Name")
            ItemServiceQuery.IncludeRetElementList.Add("FullName")
            ItemServiceQuery.IncludeRetElementList.Add("IsActive")
            ItemServiceQuery.IncludeRetElementList.Add("SalesOrPurchase")
            ItemServiceQuery.IncludeRetElementList.Add("SalesAndPurchase")

        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
            ' A failure here, as in BuildCustomerQuery, also sets bCancel; in this file bCancel is
            ' read only after the accrual update.
            bCancel = True
        End Try
    End Sub

    ''' <summary>
    ''' Three cases: with no ListID, the whole list under the IncludeInactive filter; with ListID
    ''' set, no AfterMergeListID and requesttype CustomerQuery, that one record; otherwise the
    ''' AfterMergeListID record. For example, ListID and AfterMergeListID both set query
    ''' AfterMergeListID, and so does a set ListID during a full-chain run where requesttype is
    ''' Nothing.
    ''' </summary>
    Private Sub BuildCustomerQuery(ByRef CustomerQuery As ICustomerQuery)

        Exception = Nothing
        Try

            If IsNothing(ListID) Then
                If IncludeInactive Then
                    CustomerQuery.ORCustomerListQuery.CustomerListFilter.ActiveStatus.SetValue(ENActiveStatus.asAll)
                Else
                    CustomerQuery.ORCustomerListQuery.CustomerListFilter.ActiveStatus.SetValue(ENActiveStatus.asActiveOnly)
                End If
            ElseIf Not IsNothing(ListID) And IsNothing(AfterMergeListID) And requesttype = "CustomerQuery" Then
                CustomerQuery.ORCustomerListQuery.ListIDList.Add(ListID)
            Else
                CustomerQuery.ORCustomerListQuery.ListIDList.Add(AfterMergeListID)
            End If

            ' The element list keeps the response to names, hierarchy, address, contact, price
            ' level and job fields, plus EditSequence and timestamps.
            CustomerQuery.IncludeRetElementList.Add("ListID")
            CustomerQuery.IncludeRetElementList.Add("TimeCreated")
            CustomerQuery.IncludeRetElementList.Add("TimeModified")
            CustomerQuery.IncludeRetElementList.Add("EditSequence")
            CustomerQuery.IncludeRetElementList.Add("Name")
            CustomerQuery.IncludeRetElementList.Add("FullName")
            CustomerQuery.IncludeRetElementList.Add("IsActive")
            CustomerQuery.IncludeRetElementList.Add("ParentRef")
            CustomerQuery.IncludeRetElementList.Add("Sublevel")
            CustomerQuery.IncludeRetElementList.Add("CompanyName")
            CustomerQuery.IncludeRetElementList.Add("BillAddress")
            CustomerQuery.IncludeRetElementList.Add("Contact")
            CustomerQuery.IncludeRetElementList.Add("AltContact")
            CustomerQuery.IncludeRetElementList.Add("PriceLevelRef")
            CustomerQuery.IncludeRetElementList.Add("JobStartDate")
            CustomerQuery.IncludeRetElementList.Add("JobEndDate")
            CustomerQuery.IncludeRetElementList.Add("CustomerTypeRef")
            CustomerQuery.IncludeRetElementList.Add("JobDesc")
            CustomerQuery.IncludeRetElementList.Add("FirstName")
            CustomerQuery.IncludeRetElementList.Add("MiddleName")
            CustomerQuery.IncludeRetElementList.Add("LastName")
            CustomerQuery.IncludeRetElementList.Add("JobTitle")

        Catch ex As Exception
            bCancel = True
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
        End Try
    End Sub
    ''' <summary>
    ''' With no ListID the whole employee list is queried under the IncludeInactive filter; with
    ''' ListID set, only requesttype EmployeeQuery narrows it to that ID, and otherwise no filter is
    ''' set and only the element list applies.
    ''' </summary>
    Private Sub BuildEmployeeQuery(ByRef EmployeeQuery As IEmployeeQuery)

        Exception = Nothing
        Try

            If IsNothing(ListID) Then
                If IncludeInactive Then
                    EmployeeQuery.ORListQuery.ListFilter.ActiveStatus.SetValue(ENActiveStatus.asAll)
                Else
                    EmployeeQuery.ORListQuery.ListFilter.ActiveStatus.SetValue(ENActiveStatus.asActiveOnly)
                End If
            ElseIf requesttype = "EmployeeQuery" Then
                EmployeeQuery.ORListQuery.ListIDList.Add(ListID)
            End If

            EmployeeQuery.IncludeRetElementList.Add("ListID")
            EmployeeQuery.IncludeRetElementList.Add("SSN")
            EmployeeQuery.IncludeRetElementList.Add("Name")
            EmployeeQuery.IncludeRetElementList.Add("IsActive")
            EmployeeQuery.IncludeRetElementList.Add("HiredDate")
            EmployeeQuery.IncludeRetElementList.Add("ReleasedDate")
            EmployeeQuery.IncludeRetElementList.Add("SickHours")
            EmployeeQuery.IncludeRetElementList.Add("VacationHours")
            EmployeeQuery.IncludeRetElementList.Add("Email")
            EmployeeQuery.IncludeRetElementList.Add("AccountNumber")
            EmployeeQuery.IncludeRetElementList.Add("Mobile")
            EmployeeQuery.IncludeRetElementList.Add("FirstName")
            EmployeeQuery.IncludeRetElementList.Add("MiddleName")
            EmployeeQuery.IncludeRetElementList.Add("LastName")
            EmployeeQuery.IncludeRetElementList.Add("SupervisorRef")
            EmployeeQuery.IncludeRetElementList.Add("EmployeePayrollInfo")
            EmployeeQuery.IncludeRetElementList.Add("AdjustedServiceDate")
            EmployeeQuery.IncludeRetElementList.Add("TimeCreated")
            EmployeeQuery.IncludeRetElementList.Add("TimeModified")
            EmployeeQuery.IncludeRetElementList.Add("EditSequence")
        Catch ex As Exception
            ' Failures are logged and kept in Exception without setting bCancel, so the employee
            ' query is still sent with whatever was set before the failure.
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)

        End Try

    End Sub
End Class
