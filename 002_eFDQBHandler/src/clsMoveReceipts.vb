Option Compare Text

Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports zalvilix.web.package

''' <summary>
''' Moves the receipts of the expense reports in a date range from where eFAACT keeps them into the
''' QuickBooks receipt folder, and zips them for the user. Failures are left in Exception, not thrown.
''' </summary>
Public Class clsMoveReceipts
    Public Exception As Exception
    Public ReceiptFolder As String = Nothing
    Public eFZipFolder As String = Nothing
    Public ReceiptCount As Integer

    ''' <summary>
    ''' Each receipt row names its file by address (Receipt); it is saved as eF[ExpenseGroupID]_[file
    ''' name] in ReceiptFolder and added to one zip per date range in eFZipFolder; ReceiptCount counts them.
    ''' </summary>
    Public Sub StartDownload(ByVal StartDate As Date, ByVal EndDate As Date)
        Exception = Nothing
        ReceiptCount = 0
        Try
            ReceiptFolder = GetReceiptFolder()
            eFZipFolder = FnBackslashAdd(ReceiptFolder) & "eFZip"
            Directory.CreateDirectory(eFZipFolder)

            Dim parms As New parms
            parms.Add(New parm("StartDate", SqlDbType.DateTime, StartDate))
            parms.Add(New parm("EndDate", SqlDbType.DateTime, EndDate))
            Dim dr As IDataReader = eFAACT.GetData(DBName, "ef_expensereceipt_get", parms)

            Dim ZipName As String = Path.Combine(eFZipFolder, "eFReceipts_" & Format(StartDate, "yyyyMMdd") & "_" & Format(EndDate, "yyyyMMdd") & ".zip")
            If File.Exists(ZipName) Then File.Delete(ZipName)
            Using Zip As ZipArchive = ZipFile.Open(ZipName, ZipArchiveMode.Create), Web As New WebClient
                While dr.Read
                    Dim Receipt As String = dr.GetString(dr.GetOrdinal("Receipt"))
                    Dim ReceiptName As String = "eF" & dr.GetValue(dr.GetOrdinal("ExpenseGroupID")) & "_" & Path.GetFileName(New Uri(Receipt).LocalPath)
                    Dim ReceiptFile As String = Path.Combine(ReceiptFolder, ReceiptName)
                    Web.DownloadFile(Receipt, ReceiptFile)
                    Zip.CreateEntryFromFile(ReceiptFile, ReceiptName)
                    ReceiptCount += 1
                End While
            End Using
            dr.Close()

        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
        End Try
    End Sub

    ''' <summary>
    ''' The ReceiptDownloadFolder system value, or else the Attach folder beside the QuickBooks company
    ''' file saved at the last connect, where QuickBooks looks for attached documents.
    ''' </summary>
    Private Function GetReceiptFolder() As String
        Dim Folder As String = ""
        Dim parms As New parms
        parms.Add(New parm("Type", SqlDbType.NVarChar, "ReceiptDownloadFolder"))
        Dim dr As IDataReader = eFAACT.GetData(DBName, "efsGettblSystem", parms)
        While dr.Read
            Folder = dr.GetString(dr.GetOrdinal("Value"))
        End While
        dr.Close()
        If Folder = "" Then
            Dim QBFileName As String = CompanySetting("QBFileName")
            If QBFileName = "" Then Throw New Exception("Set the receipt download folder, or connect to QuickBooks once, before downloading receipts.")
            Folder = Path.Combine(Path.GetDirectoryName(QBFileName), "Attach")
        End If
        Directory.CreateDirectory(Folder)
        Return Folder
    End Function
End Class
