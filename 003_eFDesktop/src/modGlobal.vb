' Shared state and helpers for a reporting desktop client: error display and logging, single-value
' lookups through eFAACT.GetData, OLE DB connections built from frmReports fields, and export of
' stored-procedure result sets to Excel. SubErrHandler can show a message box and pass the raw
' parts to SubLogEvent, whose own write failures go back to SubErrHandler with display only. Both
' export routines share the module-level Excel instance, open connections through
' CreateOleDbConnection and name sheets through DoesWSExist; SendRecordSetToExcelBASIC also reads
' per-report column counts from GetSSInfo. Option Compare Text makes string =, <, > and Like
' comparisons in this module case-insensitive.
Option Compare Text

Imports eFAACTQBD
Imports zalvilix.Web.Package
Imports zalvilix.Security

''' <summary>
''' Module members are shared and public, so any code in the project can use the fields below
''' without qualification, and they act as process-wide state.
''' </summary>
Module modGlobal
    Public HostProviderID As Integer = 0
    Public gCustID As String                    'QB Customer ID
    ''' <summary>
    ''' ProcessIsRunning sets this to True when its lookup throws.
    ''' </summary>
    Public bCancel As Boolean = False           'Toggle for Cancel button
    ''' <summary>
    ''' HelpLink passes this default database name to GetData. FnGettblSystemValue takes its own
    ''' DbName parameter, which hides this field inside that function because Visual Basic names are
    ''' case-insensitive.
    ''' </summary>
    Public DBName As String = "eFAACT"          'Database Name
    Public SelectedContract As String = Nothing 'SelectContract() function arg
    ''' <summary>
    ''' Stays Nothing until the first export creates an Excel instance; later exports reuse it and
    ''' add sheets to its active workbook.
    ''' </summary>
    Public Excel As Microsoft.Office.Interop.Excel.Application
    ''' <summary>
    ''' The day and month are both 1, so Date.Parse gives the same value whatever the culture's date
    ''' order.
    ''' </summary>
    Public DefaultDate As Date = Date.Parse("1/1/1900")
    ''' <summary>
    ''' Assigning Nothing to a Date gives Date.MinValue, not a null.
    ''' </summary>
    Public LastDateRun As Date = Nothing
    Public UpdateLink As String = Nothing   'Link used to update PAD
    ''' <summary>
    ''' Created when the module is first used. HelpLink, ProcessIsRunning and FnGettblSystemValue
    ''' run their stored procedures through its GetData.
    ''' </summary>
    Public eFAACT As New eFAACTQBD.eFAACT


    ''' <summary>
    ''' Builds a message from whichever parts are present. It shows the message only when Display is
    ''' True and logs only when Log is True, so a call with neither flag has no visible effect.
    ''' Parts are joined with no separator: Description "Timeout" with Number 5 gives "TimeoutError
    ''' Number: 5". The log gets the separate original parts, not this joined text.
    ''' </summary>
    Public Sub SubErrHandler(Optional ByVal Description As String = "", Optional ByVal Number As Integer = 0, Optional ByVal Source As String = "", Optional ByVal AdditionalInfo As String = "", Optional ByVal Icon As MessageBoxIcon = MessageBoxIcon.Error, Optional ByVal Display As Boolean = False, Optional ByVal Log As Boolean = False)
        Dim ErrorMessage As String = Description
        ' Any description containing this phrase, in any letter case, is dropped at once: the VB
        ' Err object is cleared and nothing is shown or logged.
        If Description Like "*no disk in drive*" Then
            Err.Clear()
            Exit Sub
        End If
        ' Zero and negative numbers are left out of the message.
        If Number > 0 Then ErrorMessage &= "Error Number: " & Number
        ' The Ifs are nested because VB's And evaluates both sides, so "Not Source Is Nothing And
        ' Source.Length > 0" would call Length on Nothing.
        If Not Source Is Nothing Then
            If Source.Length > 0 Then ErrorMessage &= "Error Source: " & Source
        End If
        If Not AdditionalInfo Is Nothing Then
            If AdditionalInfo.Length > 0 Then ErrorMessage &= "Additional Info: " & AdditionalInfo
        End If
        ' The icon defaults to Error; SubLogEvent's own failure path passes Exclamation.
        If Display Then MessageBox.Show(ErrorMessage, "eFAACT", MessageBoxButtons.OK, Icon)
        If Log Then SubLogEvent(Description, Number, Source, AdditionalInfo)
    End Sub

    ''' <summary>
    ''' Appends one line to eFQBI.log in the user's Documents folder. Fields are written as
    ''' name:value pairs, each ended by a semicolon, for example
    ''' "Date:&lt;now&gt;;Description:Timeout;ErrorNumber:5;". Date.Now is turned into text with the
    ''' current culture's format. An empty or Nothing Source or AdditionalInfo is left out, and so
    ''' is a Number of zero or less.
    ''' </summary>
    Public Sub SubLogEvent(Optional ByVal Description As String = "", Optional ByVal Number As Integer = 0, Optional ByVal Source As String = "", Optional ByVal AdditionalInfo As String = "")
        Dim LogText As String
        Dim strAppDataFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        ' FnBackslashAdd supplies the missing separator before the file name. The FileInfo is held
        ' As Object, so FullName below is resolved by late binding.
        Dim oLogFileInfo As Object = New IO.FileInfo(FnBackslashAdd(strAppDataFolder) & "eFQBI.log")
        LogText = "Date:" & Date.Now & ";Description:" & Description & ";"
        If Number > 0 Then LogText &= "ErrorNumber:" & Number & ";"
        If Not Source Is Nothing Then
            If Source.Length > 0 Then LogText &= "ErrorSource:" & Source & ";"
        End If
        If Not AdditionalInfo Is Nothing Then
            If AdditionalInfo.Length > 0 Then LogText &= "AdditionalInfo:" & AdditionalInfo & ";"
        End If

        ' The append flag True creates the file when it is missing and otherwise writes at its
        ' end.
        Try
            Dim oLogTextWriter As IO.StreamWriter = FileIO.FileSystem.OpenTextFileWriter(oLogFileInfo.FullName, True)
            oLogTextWriter.WriteLine(LogText)
            oLogTextWriter.Close()
        Catch ex As Exception
            ' A write failure is shown with the exclamation icon but not logged, because Log stays
            ' False, so this path cannot call back into SubLogEvent.
            SubErrHandler(ex.ToString, Icon:=MessageBoxIcon.Exclamation, Display:=True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs ef_process_get for the given process id and returns the URLDocumentation column.
    ''' Returns "" when no row comes back or the first read throws; errors are logged but not shown.
    ''' </summary>
    public Function HelpLink(processid As Integer) As String
        HelpLink = ""
        try
            dim parms As New zalvilix.Web.Package.parms
            parms.Add(New zalvilix.Web.Package.parm("processid", SqlDbType.Int, processid.ToString))
            dim result as System.Data.IDataReader = eFAACT.GetData( DBName, "ef_process_get", parms )
            ' Each row overwrites the result, so with several rows the last one wins. A DBNull in
            ' the column makes GetString throw, which lands in the Catch and keeps whatever
            ' earlier rows set.
            do while result.read
                HelpLink = result.GetString (result.GetOrdinal("URLDocumentation"))
            loop 

        catch ex as exception
            ' Positional arguments: Number 0, the stack trace as AdditionalInfo, the default icon,
            ' Display False and Log True.
            SubErrHandler(ex.message, 0, ex.source, ex.StackTrace, , , true)
        end try
    End Function

    ''' <summary>
    ''' Adds a trailing backslash unless the text is empty or already ends with one: "C:\Data"
    ''' becomes "C:\Data\", and "" stays "". Path must not be Nothing, because EndsWith is called on
    ''' it.
    ''' </summary>
    Public Function FnBackslashAdd( Path As String ) As String
        Dim lcText As String = Path
        If Not lcText.EndsWith("\" ) And lcText.Length > 0 Then
            lcText &= "\"
        End If
        FnBackslashAdd = lcText
    End Function

    ''' <summary>
    ''' Doubles every single quote and every double quote, so it's becomes it''s and "b" becomes
    ''' ""b"".
    ''' </summary>
    Public Function FnFixQuotes ( strOriginal As String ) As String
        Dim dbquote As String = "'"
        Dim quote As String = Chr(34)
        Dim strFixed As String = Replace(strOriginal, dbquote, dbquote & dbquote)
        strFixed = Replace(strFixed, quote, quote & quote)
        FnFixQuotes = strFixed
    End Function

    ''' <summary>
    ''' Adds 128 to each character's code through Asc and Chr. Both work in the system's ANSI code
    ''' page, so the result depends on that code page. Example: "A" has code 65 and becomes the
    ''' character for 193. Nothing or an empty string returns "".
    ''' </summary>
    Public Function fnEncrypt(Text As String) As String

        Dim i As Integer
        fnEncrypt = ""

        If Not Text Is Nothing Then
            If Text.Length > 0 Then
                For i = 0 To Text.Length - 1
                    fnEncrypt = fnEncrypt + Chr(Asc(Text.Substring(i, 1)) + 128)
                Next i
            End If
        End If

    End Function

    ''' <summary>
    ''' Subtracts 128 from each character's code, undoing the shift that fnEncrypt adds; the
    ''' character for 193 goes back to code 65, "A". Nothing or an empty string returns "".
    ''' </summary>
    Public Function fnDecrypt(Text As String) As String

        Dim i As Integer
        fnDecrypt = ""

        If Not Text Is Nothing Then
            If Text.Length > 0 Then
                For i = 0 To Text.Length - 1
                    fnDecrypt = fnDecrypt + Chr(Asc(Text.Substring(i, 1)) - 128)
                Next i
            End If
        End If

    End Function
    ''' <summary>
    ''' Returns True when efs_GettblUserLog_ByProcessName in the eFAACTSystem database yields at
    ''' least one row for the name, and False otherwise. With no As clause the function's type is
    ''' Object holding a Boolean. When the query throws, the error is shown, bCancel is set to True
    ''' and the result stays False.
    ''' </summary>
    Public Function ProcessIsRunning(ProcessName As String)

        ProcessIsRunning = False
        Try
            dim parms as zalvilix.web.package.parms = new zalvilix.web.package.parms
            parms.add(New zalvilix.Web.Package.parm("ProcessName", sqldbtype.nvarchar, ProcessName))
            dim result as System.data.IDataReader = eFAACT.GetData( "eFAACTSystem", "efs_GettblUserLog_ByProcessName", parms )

            Do While result.Read
                ProcessIsRunning = True
            Loop

        Catch ex As System.Exception
            SubErrHandler(ex.Message, Source:=ex.Source, Display:=True)
            bCancel = True
        End Try
    End Function

    ''' <summary>
    ''' Returns the folder holding the running assembly. If the path begins with "file:\", those 6
    ''' characters are cut, so "file:\C:\App" becomes "C:\App".
    ''' </summary>
    Public Function FnGetInstallFolder() As String
        Dim lcText As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)

        If lcText.StartsWith("file:\") Then
            lcText = lcText.Substring(6)
        End If

        FnGetInstallFolder = lcText
    End Function

    ''' <summary>
    ''' Runs efsGettblSystem in DbName with the given Type and returns the Value column from the
    ''' last row read. Returns "" when there is no row or the call throws; errors are logged, not
    ''' shown. SendRecordSetToExcel reads the FYEndDate entry through this function.
    ''' </summary>
    Public Function FnGettblSystemValue(Type As String, Optional CompanyID As String = "", Optional ByVal DbName As String = "eFAACT") As String
        Dim sqlReader As System.Data.OleDb.OleDbDataReader = Nothing
        FnGettblSystemValue = ""
        try
            dim parms as zalvilix.web.package.parms = new zalvilix.web.package.parms
            parms.add(New zalvilix.Web.Package.parm("Type", sqldbtype.nvarchar, Type))
            dim result as System.data.IDataReader = eFAACT.GetData( DbName, "efsGettblSystem", parms )

            Do While result.Read
                FnGettblSystemValue = result.GetString(result.GetOrdinal("Value"))
            Loop
        Catch ex As Exception
            SubErrHandler(ex.Message, 0, ex.Source, ex.StackTrace, , , True)
        End Try
    End Function
    ''' <summary>
    ''' Exports a command's result sets to one worksheet. The sheet belongs to a new workbook when
    ''' WSNumber is 1, which is forced when no Excel instance exists yet; otherwise a sheet is added
    ''' to the active workbook. Each result set is written below the previous one. Per-report rules
    ''' keyed on CommandText then add Excel subtotals or a bold SUM row. At most one Date parameter,
    ''' from CommandParm(0), is bound.
    ''' </summary>
    Public Sub SendRecordSetToExcel(CommandText As String, CommandType As Integer, CommandParm As String(), WSNumber As Integer, ExportName As String)
        'Takes recordset information and send it to cell on worksheet
        Dim sqlReader As System.Data.OleDb.OleDbDataReader = Nothing
        ' This local is also the Catch variable further down, so the Catch assigns to it instead
        ' of declaring a new one.
        Dim ex As System.Exception

        ' Without an instance there is no workbook to add a sheet to, so WSNumber is forced to 1.
        ' If Excel cannot be created, the user is told and nothing is exported.
        If Excel Is Nothing Then
            WSNumber = 1
            Try
                Excel = New Microsoft.Office.Interop.Excel.Application
            Catch e As Exception
                MsgBox("Microsoft Excel is not available, request has been cancelled.", MsgBoxStyle.Critical)
                Exit Sub
            End Try
        End If
        With Excel
            'Add a workbook if WSNum equals 1
            If WSNumber = 1 Then
                ' Workbooks.Add and Worksheets.Add both make the new sheet active, so ActiveSheet
                ' below is the sheet that gets filled.
                .Workbooks.Add()
            Else    'add a worksheet to workbook if WSNum > 1
                .Worksheets.Add()
            End If

            Dim Fwb As Microsoft.Office.Interop.Excel.Workbook = .ActiveWorkbook
            Dim Fws As Microsoft.Office.Interop.Excel.Worksheet = .ActiveSheet
            ' ValidateWSName returns ExportName, or ExportName plus "_" and a counter when that
            ' name is already taken.
            Fws.Name = ValidateWSName(Fwb, ExportName)
            ' frmReports must be loaded, because its status label is written here and again when
            ' the sheet is renamed.
            frmReports.lblStatus.Text = "Building " & Fws.Name & " worksheet, please wait..."

            Dim CellRow, CellCol, ReportSectionRow, BlankRowFlg, SectionEnd As Integer
            Dim TotalCol, GroupCount As Integer
            Dim GroupArray() As Integer
            Dim CellColArray() As Integer
            Dim eFRange As Microsoft.Office.Interop.Excel.Range

            With Fws.PageSetup
                .CenterHeader = ExportName
                .PrintHeadings = False
                .PrintGridlines = True
                ' InchesToPoints converts at 72 points per inch: 0.7 gives 50.4, 0.5 gives 36 and
                ' 0.05 gives 3.6.
                .TopMargin = Excel.InchesToPoints(0.7)
                .BottomMargin = Excel.InchesToPoints(0.5)
                .HeaderMargin = Excel.InchesToPoints(0.05)
                .FooterMargin = Excel.InchesToPoints(0.05)
            End With
            ' CellRow is the last row written, so the first row goes to row 1. ReportSectionRow is
            ' the row before the current result set. SectionEnd is the last row of the previous
            ' set, and 0 means there is none yet.
            ReportSectionRow = 0
            CellRow = 0
            CellCol = 1
            SectionEnd = 0
            ' CreateOleDbConnection logs open failures and returns the unopened connection, so the
            ' State check is what stops the export. The exception is thrown outside any Try and
            ' reaches the caller.
            Dim eFConnection As System.Data.OleDb.OleDbConnection = CreateOleDbConnection("eFAACT", Process:="sa")

            If Not eFConnection.State = ConnectionState.Open Then
                ex = New Exception("Could not connect to the eFAACT database...")
                Throw ex
            End If

            Dim eFCommand As System.Data.OleDb.OleDbCommand = eFConnection.CreateCommand

            Dim index As Integer = 0
            ' CommandParm must not be Nothing and must hold at least one element, because Count()
            ' and CommandParm(0) are used on it directly.
            Dim max As Integer = CommandParm.Count() - 1
            Dim objOleParam As System.Data.OleDb.OleDbParameter = Nothing
            If Not IsNothing(CommandParm(0)) Then

                ' Indexes 0 to max - 1 are visited, and only index 0 builds a parameter. One
                ' element therefore builds nothing, two or more build one parameter from the
                ' first, and later elements are ignored. Example: {d, x} gives max 1, one pass,
                ' and a parameter with value d.
                Do While index <> max
                    Select Case index
                        Case 0
                            ' For this report the first element is replaced by the FYEndDate
                            ' system value. FnGettblSystemValue returns "" on failure, and
                            ' Date.Parse("") throws, so the connection is closed and the exception
                            ' goes to the caller.
                            If CommandText = "efs_ProvisionalRate" Then
                                Try
                                    CommandParm(index) = Date.Parse(FnGettblSystemValue(Type:="FYEndDate", DbName:="eFAACT"))
                                Catch
                                    eFConnection.Close()
                                    Throw
                                End Try
                            End If
                            ' The parameter has no name; OLE DB binds parameters by position, so
                            ' it fills the procedure's first parameter.
                            objOleParam = New System.Data.OleDb.OleDbParameter
                            With objOleParam
                                .OleDbType = OleDb.OleDbType.Date
                                .Value = CommandParm(index)
                            End With
                    End Select
                    index += 1

                Loop
            End If

            With eFCommand
                .CommandText = CommandText
                ' The Integer is converted to CommandType implicitly: 1 is Text and 4 is
                ' StoredProcedure.
                .CommandType = CommandType
                ' For a stored procedure the parameter is attached only when CommandParm has
                ' at least two entries and the first is not Nothing.
                If CommandType = System.Data.CommandType.StoredProcedure And max > 0 And Not IsNothing(CommandParm(0)) Then .Parameters.Add(objOleParam)
            End With

            Try
                sqlReader = eFCommand.ExecuteReader()
                eFCommand = Nothing
                ' Each pass handles one result set. ReportSectionRow records where the set starts,
                ' so totals and subtotals cover only its rows.
                Do
                    ReportSectionRow = CellRow
                    While sqlReader.Read()
                        ' A later result set whose first column contains "SCHEDULE" starts a new
                        ' section: SectionEnd moves to the row before it and the sheet is renamed
                        ' with " (multi)". And evaluates both sides, so UCase runs on every row.
                        If SectionEnd > 0 And UCase(sqlReader(0)) Like "*SCHEDULE*" Then
                            SectionEnd = CellRow - 1
                            Fws.Name = ValidateWSName(Fwb, ExportName & " (multi)")
                            frmReports.lblStatus.Text = "Building " & Fws.Name & " worksheet, please wait..."
                        End If
                        CellRow += 1
                        ' When the first column has a name, the header goes in as the counter
                        ' reaches row 2, or row 3 except for efs_ScheduleA. With one result set,
                        ' the first record lands in row 1, the column names in row 2 and the
                        ' remaining records from row 3 on.
                        If (CellRow = 2 Or (CellRow = 3 And CommandText <> "efs_ScheduleA")) And sqlReader.GetName(0) > "" Then
                            CellCol = 0
                            While CellCol < sqlReader.FieldCount
                                .Cells(CellRow, CellCol + 1).value = sqlReader.GetName(CellCol)
                                .Cells(CellRow, CellCol + 1).font.bold = True
                                .Cells(CellRow, CellCol + 1).WrapText = True
                                CellCol += 1
                            End While
                            CellRow += 1
                        End If
                        CellCol = 0
                        Do While CellCol < sqlReader.FieldCount
                            .Cells(CellRow, CellCol + 1).value = sqlReader(CellCol)
                            ' Bold marks row 1 and the row two below the previous section's end,
                            ' except for efs_ProjectedRate. With SectionEnd 12, row 14 is bold.
                            If (CellRow = SectionEnd + 2 Or CellRow = 1) And CommandText <> "efs_ProjectedRate" Then
                                .Cells(CellRow, CellCol + 1).font.bold = True
                            End If
                            ' Numbers get thousands separators, with negatives in parentheses:
                            ' 1234567 shows as 1,234,567 and -500 as (500).
                            If IsNumeric(sqlReader(CellCol)) Then
                                .Cells(CellRow, CellCol + 1).NumberFormat = "###,##0;(###,##0)"
                            End If
                            ' And binds tighter than Or, so the second line reads (CellCol > 1 And
                            ' column 1 matches " RATE") Or (column 2 matches " RATE"). A match
                            ' formats columns CellCol and CellCol + 1 as percentages, so 0.1234
                            ' shows as 12.34%, and bolds column 1.
                            If (CommandText = "efs_IndirectRateVariance" And CellCol > 1 And .Cells(CellRow, 2).value Like "*Rate") Or _
                                (CellCol > 1 And Ucase(.Cells(CellRow, 1).value) like "* RATE*" or ucase(.Cells(CellRow, 2).value) like "* RATE*" )Then
                                eFRange = Fws.Range(.Cells(CellRow, CellCol), .Cells(CellRow, CellCol + 1))
                                eFRange.NumberFormat = "##0.00%"
                                .Cells(CellRow, 1).font.bold = True
                            ElseIf UCase(sqlReader.GetName(CellCol)) Like "*%*" Then
                                eFRange = Fws.Range(.Cells(CellRow, CellCol + 1), .Cells(CellRow, CellCol + 1))
                                eFRange.NumberFormat = "##0%"
                            End If
                            CellCol += 1
                        Loop
                    End While
                    'If Subtotal is required then add grand total row
                    If CellRow = 1 Then
                    Else
                        ' Reached only when more than row 1 has been written. TotalCol is the
                        ' first 1-based column to total, GroupArray holds the 1-based columns to
                        ' group by, and CellColArray holds every column from TotalCol to
                        ' FieldCount. ReDim x(n) creates n + 1 slots, so GroupArray ends in an
                        ' unused 0 that the subtotal loop stops before. Example: efs_ScheduleG
                        ' with 5 fields gives GroupArray {1, 0} and CellColArray {3, 4, 5}.
                        TotalCol = 0
                        GroupCount = 0
                        Select Case CommandText
                            Case "efs_ScheduleG"
                                TotalCol = 3
                                GroupCount = 1
                                ReDim GroupArray(GroupCount)
                                GroupArray(0) = 1
                                If Not sqlReader.FieldCount < TotalCol Then
                                    ReDim CellColArray(sqlReader.FieldCount - TotalCol)
                                    For iCol As Integer = 0 To sqlReader.FieldCount - TotalCol
                                        CellColArray(iCol) = iCol + TotalCol
                                    Next
                                End If
                            ' Groups by columns 1, 2 and 3 in nesting order and totals from column
                            ' 6.
                            Case "efs_ScheduleH"
                                TotalCol = 6
                                GroupCount = 3
                                ReDim GroupArray(GroupCount)
                                GroupArray(0) = 1
                                GroupArray(1) = 2
                                GroupArray(2) = 3
                                If Not sqlReader.FieldCount < TotalCol Then
                                    ReDim CellColArray(sqlReader.FieldCount - TotalCol)
                                    For iCol As Integer = 0 To sqlReader.FieldCount - TotalCol
                                        CellColArray(iCol) = iCol + TotalCol
                                    Next
                                End If
                            Case "efs_ScheduleH1"
                                TotalCol = 4
                                GroupCount = 2
                                ReDim GroupArray(GroupCount)
                                GroupArray(0) = 1
                                GroupArray(1) = 2
                                If Not sqlReader.FieldCount < TotalCol Then
                                    ReDim CellColArray(sqlReader.FieldCount - TotalCol)
                                    For iCol As Integer = 0 To sqlReader.FieldCount - TotalCol
                                        CellColArray(iCol) = iCol + TotalCol
                                    Next
                                End If
                            Case "efs_ScheduleI"
                                TotalCol = 3
                                GroupCount = 1
                                ReDim GroupArray(GroupCount)
                                GroupArray(0) = 1
                                If Not sqlReader.FieldCount < TotalCol Then
                                    ReDim CellColArray(sqlReader.FieldCount - TotalCol)
                                    For iCol As Integer = 0 To sqlReader.FieldCount - TotalCol
                                        CellColArray(iCol) = iCol + TotalCol
                                    Next
                                End If
                            ' Groups by columns 1 and 3, skipping column 2, and totals from column
                            ' 6.
                            Case "efs_ScheduleK"
                                TotalCol = 6
                                GroupCount = 2
                                ReDim GroupArray(GroupCount)
                                GroupArray(0) = 1
                                GroupArray(1) = 3
                                If Not sqlReader.FieldCount < TotalCol Then
                                    ReDim CellColArray(sqlReader.FieldCount - TotalCol)
                                    For iCol As Integer = 0 To sqlReader.FieldCount - TotalCol
                                        CellColArray(iCol) = iCol + TotalCol
                                    Next
                                End If
                            Case "efs_ScheduleL"
                                TotalCol = 3
                                GroupCount = 1
                                ReDim GroupArray(GroupCount)
                                GroupArray(0) = 1
                                If Not sqlReader.FieldCount < TotalCol Then
                                    ReDim CellColArray(sqlReader.FieldCount - TotalCol)
                                    For iCol As Integer = 0 To sqlReader.FieldCount - TotalCol
                                        CellColArray(iCol) = iCol + TotalCol
                                    Next
                                End If
                            ' No group columns are set. From the second result set on, column 1 is
                            ' hidden.
                            Case "efs_IndirectRateVariance"
                                TotalCol = 2
                                If ReportSectionRow > 0 Then
                                    .Columns(1).Hidden = True
                                End If
                            Case "efs_ExpAcctDistr"
                                TotalCol = 3
                                GroupCount = 1
                                ReDim GroupArray(GroupCount)
                                GroupArray(0) = 1
                                If Not sqlReader.FieldCount < TotalCol Then
                                    ReDim CellColArray(sqlReader.FieldCount - TotalCol)
                                    For iCol As Integer = 0 To sqlReader.FieldCount - TotalCol
                                        CellColArray(iCol) = iCol + TotalCol
                                    Next
                                End If
                            Case Else
                                ' All other reports total from column 2 with a SUM row rather than
                                ' with Subtotal.
                                TotalCol = 2
                        End Select

                        ' Totals are added only when the last written row holds a number in
                        ' TotalCol and more than 2 rows exist.
                        If IsNumeric(.Cells(CellRow, TotalCol).value) And CellRow > 2 Then
                            If CommandText = "efs_ScheduleH" Or CommandText = "efs_ScheduleH1" Or
                                CommandText = "efs_ScheduleI" Or CommandText = "efs_ScheduleK" Or
                                CommandText = "efs_ScheduleL" Or CommandText = "efs_ExpAcctDistr" Or CommandText = "efs_ScheduleG" Then

                                ' After the data loop CellCol equals FieldCount, which is the last
                                ' 1-based data column, so the range spans the whole section across
                                ' all columns.
                                eFRange = Fws.Range(.Cells(ReportSectionRow + 1, 1), .Cells(CellRow, CellCol))
                                index = 0
                                While index <> GroupArray.Count() - 1
                                    If index = 0 Then
                                        ' The arguments are Range.Subtotal(group column, xlSum,
                                        ' columns to sum, replace, page breaks). The first call
                                        ' replaces any existing subtotals, and later calls pass
                                        ' False so they nest inside it. efs_ScheduleH is thus
                                        ' grouped by column 1, then 2, then 3.
                                        eFRange.Subtotal(GroupArray(index), Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, CellColArray, True, False)
                                    Else
                                        eFRange.Subtotal(GroupArray(index), Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, CellColArray, False, False)
                                    End If
                                    index += 1
                                End While

                                ' Removes the "Grand Total" rows that Subtotal adds. The label is
                                ' looked for in column 2, or in column 3 when column 2 is numeric,
                                ' and the comparison ignores case under Option Compare Text.
                                For IRow As Integer = 1 To Fws.UsedRange.Rows.count - 1
                                    If Not IsNumeric(Fws.Cells(IRow, 2).value) Then
                                        If Fws.Cells(IRow, 2).value = "Grand Total" Then
                                            Fws.Rows(IRow).delete()
                                        End If
                                    ElseIf Not IsNumeric(Fws.Cells(IRow, 3).value) Then
                                        If Fws.Cells(IRow, 3).value = "Grand Total" Then
                                            Fws.Rows(IRow).delete()
                                        End If
                                    End If
                                Next
                                ' Subtotal inserts rows, so the last row is recomputed from
                                ' UsedRange: a used range starting at row 1 with 40 rows gives 40.
                                ' The next record then lands at row 42, leaving row 41 blank.
                                CellRow = Fws.UsedRange.Row + Fws.UsedRange.Rows.Count - 1
                                SectionEnd = CellRow
                                CellRow += 1
                            Else
                                ' Other reports get a bold SUM row under the section for each
                                ' column from TotalCol to FieldCount. When the last row's column 1
                                ' holds " RATE", that cell is only bolded.
                                CellCol = TotalCol
                                If Ucase(.Cells(CellRow, 1).value) Like "* RATE*" Then
                                    .Cells(CellRow, 1).font.bold = True
                                Else
                                    While CellCol <= sqlReader.FieldCount
                                        eFRange = Fws.Range(.Cells(ReportSectionRow + 1, CellCol), .Cells(CellRow, CellCol))
                                        ' The value is computed first and then replaced by a live
                                        ' formula. The absolute R1C1 address gives, for rows 3 to
                                        ' 10 of column 2, "=SUM(R3C2:R10C2)". SUM skips text cells
                                        ' such as the column names inside the range.
                                        .Cells(CellRow + 1, CellCol).value = .WorksheetFunction.sum(eFRange)
                                        .Cells(CellRow + 1, CellCol).FormulaR1C1 = "=SUM(" & eFRange.Address(ReferenceStyle:=Microsoft.Office.Interop.Excel.XlReferenceStyle.xlR1C1) & ")"
                                        .Cells(CellRow + 1, CellCol).font.bold = True
                                        ' For efs_ScheduleD and efs_ScheduleD1 column 3, the total
                                        ' gets the number format only when the last row's column 1
                                        ' is non-empty and does not end with "LABOR". Other
                                        ' columns also reformat the summed range.
                                        If (CommandText = "efs_ScheduleD" Or CommandText = "efs_ScheduleD1") And CellCol = 3 Then
                                            If Not Ucase(.Cells(CellRow, 1).value) Like "*LABOR" Then
                                                If Ucase(.Cells(CellRow, 1).value) > "" Then
                                                    .Cells(CellRow + 1, CellCol).NumberFormat = "###,##0;(###,##0)"
                                                End If
                                            End If
                                        Else
                                            .Cells(CellRow + 1, CellCol).NumberFormat = "###,##0;(###,##0)"
                                            eFRange.NumberFormat = "###,##0;(###,##0)"
                                        End If
                                        CellCol += 1
                                    End While
                                    ' SectionEnd becomes the last data row and CellRow the total
                                    ' row. The next result set therefore starts directly below the
                                    ' total, and its first row is bolded by the SectionEnd + 2
                                    ' rule.
                                    SectionEnd = CellRow
                                    CellRow += 1
                                End If
                            End If
                        End If
                    End If
                    ' Moves to the next result set; the loop ends when the reader reports no rows
                    ' after NextResult.
                    sqlReader.NextResult()
                    If Not sqlReader.HasRows Then Exit Do
                    BlankRowFlg += 1
                Loop

                ' These closes run again in Finally, and closing an already closed reader or
                ' connection does nothing.
                sqlReader.Close()
                eFConnection.Close()

            Catch ex
                ' Errors while reading or formatting are shown and logged. The font and column
                ' widths below are still applied to whatever was written.
                Call SubErrHandler(ex.Message, Display:=True, Log:=True)
            Finally
                If Not sqlReader Is Nothing Then sqlReader.Close()
                eFConnection.Close()
            End Try

            With Fws.UsedRange.Font
                .Size = 9
                .Name = "Calibri"
            End With
            ' AutoFit runs after all rows, totals and formats exist, so widths fit the final
            ' content.
            Fws.UsedRange.EntireColumn.AutoFit()
        End With

    End Sub

    ''' <summary>
    ''' Sends output from a Datareader to an Excel worksheet.
    ''' </summary>
    ''' <param name="CommandText">A string value containing the database SP name, ex: "EXEC usp_Test ?"</param>
    ''' <param name="CommandType">An integer value that identifies SP parameters.  Ex: 1 = SP without parameter(s), 4 = SP with parameter(s)</param>
    ''' <param name="CommandParm">A string array containing the value(s) of the SP parameter(s).</param>
    ''' <param name="WSNumber">An integer value to identify new or existing worksheet to send output to.  Ex: 1 = a new worksheet.</param>
    ''' <param name="RptNumber">An integer value to identify what Reports Module Report is being called.</param>
    Public Sub SendRecordSetToExcelBASIC(CommandText As String, CommandType As Integer, CommandParm As String(), WSNumber As Integer, ExportName As String, Optional ByVal RptNumber As Integer = 0)
        'Takes recordset information and send it to cell on worksheet
        Dim sqlReader As System.Data.OleDb.OleDbDataReader = Nothing
        ' As in SendRecordSetToExcel, this local is also the Catch variable below.
        Dim ex As System.Exception


        ' WSNumber is forced to 1 when no Excel instance exists yet. The shared instance is
        ' created here and reused by later exports.
        If Excel Is Nothing Then
            WSNumber = 1
            Try
                Excel = New Microsoft.Office.Interop.Excel.Application
            Catch e As Exception
                MsgBox("Microsoft Excel is not available, request has been cancelled.", MsgBoxStyle.Critical)
                Exit Sub
            End Try
        End If
        With Excel
            'Add a workbook if WSNum equals 1
            If WSNumber = 1 Or Excel.Workbooks.Count <= 0 Then
                ' A workbook is also added when the instance has none open, so Worksheets.Add
                ' never runs without an active workbook.
                .Workbooks.Add()
            Else    'add a worksheet to workbook if WSNum > 1
                .Worksheets.Add()
            End If

            Dim Fwb As Microsoft.Office.Interop.Excel.Workbook = .ActiveWorkbook
            Dim Fws As Microsoft.Office.Interop.Excel.Worksheet = .ActiveSheet
            Dim ExportCount As Integer
            ' This follows the same naming rule as ValidateWSName. Str puts a leading space before
            ' positive numbers, so a taken "Costs" becomes "Costs_ 1", then "Costs_ 2".
            If DoesWSExist(Fwb, ExportName) Then
                ExportCount = 1
                Do Until Not DoesWSExist(Fwb, ExportName & "_" & Str(ExportCount))
                    ExportCount += 1
                Loop
                Fws.Name = ExportName & "_" & Str(ExportCount)
            Else
                Fws.Name = ExportName
            End If

            frmReports.lblStatus.Text = "Building " & Fws.Name & " worksheet, please wait..."
            ' Reports 8300 to 8399 drop their parameters: the header shows only the export name,
            ' and the command runs with no parameters bound.
            If RptNumber >= 8300 And RptNumber <= 8399 Then CommandParm = Nothing
            With Fws.PageSetup
                If IsNothing(CommandParm) Then
                    .CenterHeader = ExportName
                Else
                    ' With parameters, the header gets a second line "first - second". So when the
                    ' first element is not Nothing, CommandParm must hold at least two elements.
                    If IsNothing(CommandParm(0)) Then .CenterHeader = ExportName Else .CenterHeader = ExportName & vbCr & CommandParm(0) & " - " & CommandParm(1)
                End If
                .PrintGridlines = True
                ' 0.9 inch is 64.8 points, taller than the 50.4-point top margin of
                ' SendRecordSetToExcel.
                .TopMargin = Excel.InchesToPoints(0.9)
                .BottomMargin = Excel.InchesToPoints(0.5)
                .HeaderMargin = Excel.InchesToPoints(0.05)
                .FooterMargin = Excel.InchesToPoints(0.05)
            End With
            Dim CellRow, CellCol, ReportSectionRow, BlankRowFlg, SectionEnd As Integer
            Dim eFRange, eFRange1 As Microsoft.Office.Interop.Excel.Range
            Dim SortRng As Microsoft.Office.Interop.Excel.Range
            ReportSectionRow = 0
            CellRow = 0
            CellCol = 0
            BlankRowFlg = 0
            SectionEnd = 0

            'Setup Connection w/Database
            Dim eFConnection As System.Data.OleDb.OleDbConnection = CreateOleDbConnection("eFAACT", Process:="sa")

            ' CreateOleDbConnection returns an unopened connection on failure, so this throw,
            ' outside any Try, reaches the caller.
            If Not eFConnection.State = ConnectionState.Open Then
                ex = New Exception("Could not connect to the eFAACT database...")
                Throw ex
            End If

            Dim ColTotalCnt As Integer
            Dim FirstTotalCol As Integer
            Dim NewStart As Integer
            Dim NewEnd As integer
            Dim TempVar As Integer
            Dim TempVar1 As Integer
            Dim ColType As Integer
            Dim BeginningRow As Integer

            ColTotalCnt = 0
            FirstTotalCol = 0
            ColType = 0
            NewStart = 0

            Dim eFCommand As System.Data.OleDb.OleDbCommand = eFConnection.CreateCommand
            'Format SQL Command String
            Dim Count As Integer
            Dim iMax As Integer
            Dim objOleParam As System.Data.OleDb.OleDbParameter = Nothing
            Dim objOleParam1 As System.Data.OleDb.OleDbParameter = Nothing
            Dim i As Integer
            Dim RowArray3() AS Integer
            Dim RowArray() AS Integer
            Dim LWSRow As Integer

            If Not IsNothing(CommandParm) Then
                ' iMax is the last index, and report 8005 forces it to 0 so that nothing is bound.
                ' Count starts at 0 and indexes 0 to iMax - 1 are visited. So {a, b} builds one
                ' parameter from a, and {a, b, c} builds two, from a and b.
                iMax = CommandParm.Count() - 1
                If RptNumber = 8005 Then iMax = 0
                If iMax > 0 Then

                    Do While Count <> iMax
                        Select Case Count
                            Case 0
                                ' Parameter
                                objOleParam = New System.Data.OleDb.OleDbParameter
                                With objOleParam
                                    .OleDbType = OleDb.OleDbType.Date
                                    .Value = CommandParm(Count)
                                End With
                            Case 1
                                ' Parameter
                                objOleParam1 = New System.Data.OleDb.OleDbParameter
                                With objOleParam1
                                    .OleDbType = OleDb.OleDbType.Date
                                    .Value = CommandParm(Count)
                                End With
                        End Select
                        Count += 1
                    Loop
                End If
            End If
            With eFCommand
                .CommandText = CommandText
                .CommandType = CommandType
                ' Parameters are added only for exactly two or three elements with the second not
                ' Nothing. iMax 1 adds one, iMax 2 adds two, and longer arrays add none. The
                ' nested If keeps CommandParm(1) from being read when the array is Nothing.
                If Not IsNothing(CommandParm) And iMax > 0 Then
                    If CommandType = System.Data.CommandType.StoredProcedure And iMax = 1 And Not IsNothing(CommandParm(1)) Then
                        .Parameters.Add(objOleParam)
                    ElseIf CommandType = System.Data.CommandType.StoredProcedure And iMax = 2 And Not IsNothing(CommandParm(1)) Then
                        .Parameters.Add(objOleParam)
                        .Parameters.Add(objOleParam1)
                    End If
                End If
            End With

            Try
                sqlReader = eFCommand.ExecuteReader()
                eFCommand = Nothing
                ' An empty first result set leaves only the note in A1; this routine reads only
                ' the first result set.
                If sqlReader.HasRows Then
                    If CellRow > 0 Then
                        CellRow += 1
                    End If
                    ' Wide results switch the page to landscape, which is value 2 in Excel's
                    ' orientation enumeration.
                    If sqlReader.FieldCount > 6 Then
                        Excel.ActiveSheet.PageSetup.Orientation = 2
                    End If
                    While sqlReader.Read()
                        CellCol = 0
                        CellRow += 1
                        'Determine Field Count.  If > 0 then get column names and bold data
                        If CellRow = 1 And sqlReader.GetName(0) > "" Then
                            ' Row 1 gets the column names in bold, wrapped and shaded with palette
                            ' colour 15, so data starts at row 2.
                            Do While CellCol < sqlReader.FieldCount
                                .Cells(CellRow, CellCol + 1).value = sqlReader.GetName(CellCol)
                                .Cells(CellRow, CellCol + 1).font.bold = True
                                .Cells(CellRow, CellCol + 1).WrapText = True
                                With .Cells(CellRow, CellCol + 1).Interior
                                    .ColorIndex = 15
                                End With
                                CellCol += 1
                            Loop
                            CellRow += 1
                        End If
                        'Get all data from recordset
                        CellCol = 0
                        ' The "%" name test wins over the numeric test, so a percent column shows
                        ' 0.25 as 25%. Other numbers get two decimals: 1234.5 shows as 1,234.50
                        ' and -3 as (3.00).
                        Do While CellCol < sqlReader.FieldCount
                            .Cells(CellRow, CellCol + 1).value = sqlReader(CellCol)

                            'Make sure all numbers are displayed as such
                            If UCase(sqlReader.GetName(CellCol)) Like "*%*" Then
                                .Cells(CellRow, CellCol + 1).NumberFormat = "##0%"
                            ElseIf IsNumeric(sqlReader(CellCol)) Then
                                .Cells(CellRow, CellCol + 1).NumberFormat = "###,##0.00;(###,##0.00)"
                            End If
                            CellCol += 1
                        Loop
                    End While

                    'Turn Autofilter on
                    SortRng = Fws.Range((.Cells(1, 1)), (.Cells(CellRow, CellCol)))
                    Dim ColCnt As Integer = 0
                    Dim ColInfo As String = Nothing
                    ' GetSSInfo returns text such as " 3| 2", because Str adds a leading space.
                    ' The part before "|" becomes ColTotalCnt, the first total column, and the
                    ' part after becomes ColCnt, the number of grouping columns; each is converted
                    ' to Integer implicitly. When the report has no row, both stay 0 and no totals
                    ' are added.
                    ColInfo = GetSSInfo(RptNumber)
                    If Not IsNothing(ColInfo) Then
                        ColTotalCnt = Mid(ColInfo, 1, InStr(ColInfo, "|") - 1)
                        ColCnt = Mid(ColInfo, InStr(ColInfo, "|") + 1)
                        ReDim RowArray(ColCnt)

                        With SortRng
                            ' The arguments are AutoFilter(field, , xlAnd, , visible drop-down).
                            ' Every column's arrow is first hidden, then shown again for columns
                            ' before ColTotalCnt. With ColTotalCnt 3, only columns 1 and 2 show
                            ' arrows.
                            For iCnt As Integer = 1 To .Columns.count
                                SortRng.AutoFilter(iCnt, , Microsoft.Office.Interop.Excel.XlAutoFilterOperator.xlAnd, , False)
                                If iCnt < ColTotalCnt Then
                                    SortRng.AutoFilter(iCnt, , Microsoft.Office.Interop.Excel.XlAutoFilterOperator.xlAnd, , True)
                                End If
                            Next

                            'Have to find out if the number of columns is > than the number
                            'of columns of Data.  As this would mean a Grand Total Column
                            'exists
                            i = 0
                            ' RowArray becomes {1, 2, ..., ColCnt} followed by one unused 0,
                            ' because ReDim sized it ColCnt + 1.
                            While i <> ColCnt
                                RowArray(i) = i + 1
                                i += 1
                            End While

                            Dim ColCntTotal As Integer = 0
                            i = 0
                            ' Row 2 holds the first record, so each numeric cell there from column
                            ' ColTotalCnt to FieldCount counts as a column to total. With
                            ' FieldCount 5, ColTotalCnt 3 and all cells numeric, RowArray3 becomes
                            ' {3, 4, 5}. With no numeric cells, ReDim(-1) gives an empty array.
                            If Not sqlReader.FieldCount < ColTotalCnt Then
                                For i = ColTotalCnt To sqlReader.FieldCount
                                    If IsNumeric(.Cells(2, i).value) Then ColCntTotal += 1
                                Next i

                                'Readjust array to account for number of columns send to datareader
                                i = 0
                                ReDim RowArray3(ColCntTotal - 1)
                                For i = 0 To ColCntTotal - 1
                                    RowArray3(i) = ColTotalCnt + i
                                Next i

                            Else
                                ' With fewer fields than ColTotalCnt, arrows stay only on columns
                                ' whose row-2 value is not numeric.
                                For iCnt As Integer = 1 To .Columns.count
                                    SortRng.AutoFilter(iCnt, , Microsoft.Office.Interop.Excel.XlAutoFilterOperator.xlAnd, , False)
                                    If Not IsNumeric(.Cells(2, iCnt).value) Then
                                        SortRng.AutoFilter(iCnt, , Microsoft.Office.Interop.Excel.XlAutoFilterOperator.xlAnd, , True)
                                    End If
                                Next
                            End If
                        End With
                    End If

                    If ColTotalCnt > 0 Then
                        'Add Total Columns
                        '*******************************************
                        Count = 0
                        ' Without grouping columns, a TOTAL row goes under the data with a SUM for
                        ' each column from ColTotalCnt to FieldCount. LWSRow is never assigned and
                        ' stays 0, so each sum starts at row 1 and skips the text header.
                        If ColCnt = 0 Then
                            .Cells(CellRow + 1, 1).value = "TOTAL"
                            .Cells(CellRow + 1, 1).font.bold = True
                            CellCol = ColTotalCnt
                            Do While CellCol <= sqlReader.FieldCount
                                eFRange = Fws.Range((.Cells(LWSRow + 1, CellCol)), (.Cells(CellRow, CellCol)))
                                .Cells(CellRow + 1, CellCol).value = .WorksheetFunction.sum(eFRange)
                                .Cells(CellRow + 1, CellCol).FormulaR1C1 = "=SUM(" + eFRange.Address(ReferenceStyle:=Microsoft.Office.Interop.Excel.XlReferenceStyle.xlR1C1) + ")"
                                .Cells(CellRow + 1, CellCol).font.bold = True
                                .Cells(CellRow + 1, CellCol).NumberFormat = "###,##0;(###,##0)"
                                eFRange.NumberFormat = "###,##0;(###,##0)"
                                CellCol += 1
                            Loop

                            'If more than 1 vehicle, do subtotal by to column
                            If ColTotalCnt > 1 Then
                                ' After the loop CellCol is FieldCount + 1, the first empty
                                ' column. With ColTotalCnt 3 and 5 fields, F1 reads TOTAL, and
                                ' each row i from 2 through the TOTAL row gets =SUM(RiC3:RiC5).
                                .Cells(1, CellCol).value = "TOTAL"
                                .Cells(1, CellCol).font.bold = True
                                For i = 2 To CellRow + 1
                                    eFRange = Fws.Range(.Cells(i, ColTotalCnt), .Cells(i, CellCol - 1))
                                    .Cells(i, CellCol).value = .WorksheetFunction.sum(eFRange)
                                    .Cells(i, CellCol).FormulaR1C1 = "=SUM(" + eFRange.Address(ReferenceStyle:=Microsoft.Office.Interop.Excel.XlReferenceStyle.xlR1C1) + ")"
                                    .Cells(i, CellCol).font.bold = True
                                    eFRange.NumberFormat = "###,##0;(###,##0)"
                                Next
                            End If
                        Else
                            ' With grouping columns, Subtotal runs once for each column in
                            ' RowArray, stopping before the trailing 0, and sums the RowArray3
                            ' columns. Replace is False on every call, so each level nests inside
                            ' the existing ones.
                            While Not Count = RowArray.Count() - 1
                                SortRng.Subtotal(RowArray(Count), Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, RowArray3, False, False)
                                Count += 1
                            End While
                        End If

                        BeginningRow = CellRow
                        CellRow += 1
                    End If
                        '******************************************
                Else
                    .Cells(1, 1).value = "No data available for this request."
                End If

                sqlReader.Close()
                eFConnection.Close()

                ' Reset ScreenUpdating just in case it was previously turned off
                Excel.ScreenUpdating = True
                ' Excel is shown only when the export finishes without an exception; an error
                ' skips these lines.
                Excel.Visible = True

            Catch ex
                ' Catches into the local ex declared above. The error is shown and logged, and the
                ' formatting below still runs.
                Call SubErrHandler(ex.Message, Display:=True, Log:=True)
            Finally
                If Not sqlReader Is Nothing Then sqlReader.Close()
                eFConnection.Close()
            End Try

            With Fws.UsedRange.Font
                .Size = 9
                .Name = "Calibri"
            End With
            'Add Borders
            SetBorders(Fws.UsedRange)
            ' iRowCnt is fixed before any insert, so rows pushed below that count are not visited.
            ' Each row whose column 1 contains "Total", in any case, gets a blank row inserted
            ' beneath it, and the loop then visits that blank row and moves on.
            Dim iRowCnt As Integer
            iRowCnt = Fws.UsedRange.Rows.count
            Count = 1
            While Count <= iRowCnt
                If Fws.Cells(Count, 1).value Like "*Total*" Then
                    Fws.Rows(Count + 1).Insert()
                End If
                Count += 1
            End While
            Fws.UsedRange.EntireColumn.AutoFit()
        End With

    End Sub
    ''' <summary>
    ''' Draws thin borders on all four outer edges and between every cell; only the left edge uses
    ''' the double line style.
    ''' </summary>
    Public Sub SetBorders(NamedRange As Microsoft.Office.Interop.Excel.Range)
        With NamedRange
            With .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft)
                .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlDouble
                .ColorIndex = 0
                .TintAndShade = 0
                .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            End With
            With .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop)
                .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                .ColorIndex = 0
                .TintAndShade = 0
                .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            End With
            With .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom)
                .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                .ColorIndex = 0
                .TintAndShade = 0
                .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            End With
            With .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight)
                .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                .ColorIndex = 0
                .TintAndShade = 0
                .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            End With
            With .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical)
                .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                .ColorIndex = 0
                .TintAndShade = 0
                .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            End With
            With .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal)
                .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                .ColorIndex = 0
                .TintAndShade = 0
                .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            End With
        End With
    End Sub

    ''' <summary>
    ''' Runs efs_GetExcelSSInfo for the report number and returns the first row's first two columns
    ''' as "a|b", each passed through Str, so 3 and 2 give " 3| 2". Returns Nothing when there is no
    ''' row or the call throws; errors are logged, not shown.
    ''' </summary>
    Public Function GetSSInfo(RptNumber As Integer) As String
        Dim sqlReader As System.Data.OleDb.OleDbDataReader = Nothing
        Dim ex As System.Exception
        GetSSInfo = Nothing
        Dim eFConnection As System.Data.OleDb.OleDbConnection = Nothing
        Try
            eFConnection = CreateOleDbConnection("eFAACT", Process:="sa")

            If Not eFConnection.State = ConnectionState.Open Then
                ex = New Exception("Could not connect to the eFAACT database...")
                Throw ex
            End If

            Dim eFCommand As System.Data.OleDb.OleDbCommand = eFConnection.CreateCommand
            Dim sqlParam As System.Data.OleDb.OleDbParameter = New OleDb.OleDbParameter
            With sqlParam
                .ParameterName = "@RptNumber"
                .OleDbType = OleDb.OleDbType.Integer
                .Value = RptNumber
            End With

            With eFCommand
                .Parameters.Add(sqlParam)
                .CommandType = CommandType.StoredProcedure
                .CommandText = "efs_GetExcelSSInfo"
            End With
            sqlReader = eFCommand.ExecuteReader()

            eFCommand = Nothing
            If sqlReader.HasRows Then
                sqlReader.Read()
                ' Only the first row is read, even if the procedure returns more.
                GetSSInfo = Str((sqlReader(0))) & "|" & Str((sqlReader(1)))
            Else
                GetSSInfo = Nothing
            End If

            sqlReader.Close()
            eFConnection.Close()
        Catch ex
            Call SubErrHandler(ex.Message, , ex.Source, ex.StackTrace, , , True)
        Finally
            If Not sqlReader Is Nothing Then sqlReader.Close()
            If Not eFConnection Is Nothing Then eFConnection.Close()
        End Try
    End Function

    ''' <summary>
    ''' Returns ExportName when no sheet has that name, otherwise the first free "ExportName_ n"
    ''' counting from 1. Str's leading space is part of the name, so a taken "Summary" gives
    ''' "Summary_ 1".
    ''' </summary>
    Public Function ValidateWSName(WB As Microsoft.Office.Interop.Excel.Workbook, ExportName As String) As String
        Dim ExportCount As Integer
        ValidateWSName = Nothing
        If DoesWSExist(WB, ExportName) Then
            ExportCount = 1
            Do Until Not DoesWSExist(WB, ExportName & "_" & Str(ExportCount))
                ExportCount += 1
            Loop
            ValidateWSName = ExportName & "_" & Str(ExportCount)
        Else
            ValidateWSName = ExportName
        End If
    End Function

    ''' <summary>
    ''' Returns True when any sheet in the workbook has the name. The comparison is case-insensitive
    ''' under Option Compare Text, as Excel itself treats sheet names. With no As clause the result
    ''' is an Object holding a Boolean. Every sheet is checked, even after a match.
    ''' </summary>
    Public Function DoesWSExist(ByVal eFWorkBooks As Microsoft.Office.Interop.Excel.Workbook, ByVal SheetNameToCheck As String)
        Dim sh As Microsoft.Office.Interop.Excel.Worksheet
        DoesWSExist = False
        For Each sh In eFWorkBooks.Sheets
            If sh.Name = SheetNameToCheck Then
                DoesWSExist = True
            End If
        Next
    End Function

    ''' <summary>
    ''' Builds an MSOLEDBSQL connection string from frmReports' server, database, user and password
    ''' fields and opens it. On failure the exception is logged and the unopened connection is
    ''' returned, so callers must check State before use.
    ''' </summary>
    Public Function CreateOleDbConnection(ByVal DbName As String, ByVal Process As String, Optional CheckForActivated As Boolean = False, Optional CompanyID As String = "") As System.Data.OleDb.OleDbConnection
        CreateOleDbConnection = New System.Data.OleDb.OleDbConnection()

        Try
            With CreateOleDbConnection
                .ConnectionString = "Provider=MSOLEDBSQL" & _
                ";Server=" & frmReports.cnstring & _
               ";Database=" & frmReports.CredsDB & _
               ";Persist Security Info=True" & _
               ";Extended Properties=" & _
               "UID=" & frmReports.credsu & ";" & _
               "PWD=" & frmReports.credsp & "" & _
               ";" & "Max Pool Size=500"
                .Open()
            End With
        Catch ex As Exception
            SubLogEvent("CreateOleDbConnection: " & ex.ToString)
        End Try

        Return CreateOleDbConnection

    End Function

End Module
