' Holds module-wide state and helpers shared by the invoice sender. This state covers the database
' name, the shared data access object, the global cancel flag and a module-level Exception. The
' helpers handle error logging to a text file, path and quote fixing, a reversible character
' shift, and lookups of company settings and cost centers. SubErrHandler feeds SubLogEvent, which
' in turn calls SubErrHandler with logging off if the file write fails, so the two cannot recurse
' endlessly.
Option Compare Text

Imports eFAACTQBD
Imports zalvilix.web.package


Module modGlobal
    Public gCustID As String
    Public Exception As Exception
    Public eFAACT As New eFAACT
    ''' <summary>
    ''' Read by QBRequests after building the invoice request; when True the send is aborted.
    ''' </summary>
    Public bCancel As Boolean = False
    Public DBName As String = "eFAACT"

    ''' <summary>
    ''' Messages containing "no disk in drive" are ignored (matched without regard to case because
    ''' of Option Compare Text). Other errors reach the log file only when Log is True, and then
    ''' with the raw parts, not the combined strError text.
    ''' </summary>
    Public Sub SubErrHandler(Optional ByVal Description As String = "", Optional ByVal Number As Integer = 0, Optional ByVal Source As String = "", Optional ByVal AdditionalInfo As String = "", Optional ByVal Display As Boolean = False, Optional ByVal Log As Boolean = False)
        Dim strError As String = Description
        If strError Like "*no disk in drive*" Then
            'Ignore Error
            Err.Clear()
        Else
            If Number > 0 Then strError = strError & vbCrLf & "Error Number: " & Number
            If Not Source Is Nothing Then
                If Source.Length > 0 Then strError = strError & vbCrLf & "Error Source: " & Source
            End If
            If Not AdditionalInfo Is Nothing Then
                If AdditionalInfo.Length > 0 Then strError = strError & vbCrLf & "Additional Info: " & AdditionalInfo
            End If

            If Log Then SubLogEvent(Description, Number, Source, AdditionalInfo)
        End If
    End Sub

    Public Sub SubLogEvent(Optional ByVal Description As String = "", Optional ByVal Number As Integer = 0, Optional ByVal Source As String = "", Optional ByVal AdditionalInfo As String = "")
        ' The log is appended to eFQBI.log in the current user's Personal (Documents) folder.
        Dim LogPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Dim LogFile = New System.IO.FileInfo(FnBackslashAdd(LogPath) & "eFQBI.log")
        Dim LogWriter As System.IO.StreamWriter
        Dim strLog As String = "Date:" & Date.Now & ";" & "Description:" & Description & ";"
        If Number > 0 Then strLog = strLog & "ErrorNumber:" & Number & ";"
        If Not Source Is Nothing Then
            If Source.Length > 0 Then strLog = strLog & "ErrorSource:" & Source & ";"
        End If
        If Not AdditionalInfo Is Nothing Then
            If AdditionalInfo.Length > 0 Then strLog = strLog & "AdditionalInfo:" & AdditionalInfo & ";"
        End If
        Try
            LogWriter = FileIO.FileSystem.OpenTextFileWriter(LogFile.FullName, True)
            LogWriter.WriteLine(strLog)
            LogWriter.Close()
        Catch ex As Exception
            Exception = ex
            ' Log is False here so a failing log write does not call SubLogEvent again.
            SubErrHandler(Exception.Message, 0, Exception.Source, , , False)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one trailing backslash unless the path already ends with one; an empty string stays
    ''' empty. Example: "C:\Docs" gives "C:\Docs\".
    ''' </summary>
    Public Function FnBackslashAdd(ByVal Path As String) As String
        FnBackslashAdd = Path
        If Not Path.EndsWith("\") And Path.Length > 0 Then FnBackslashAdd = FnBackslashAdd & "\"
    End Function

    ''' <summary>
    ''' Doubles every single and double quote, for example O'Brien becomes O''Brien and "x" becomes
    ''' ""x"".
    ''' </summary>
    Public Function FnFixQuotes(strOriginal As String) As String
        Dim strSingleQuote As String = "'"
        Dim strDoubleQuote As String = Chr(34)
        Dim strDestination As String
        Dim strReplace As String
        strDestination = strOriginal

        'Allow double quotes when using name field.  2/20/03
        'single quotes
        strReplace = strSingleQuote
        strDestination = Replace(strDestination, strReplace, strSingleQuote & strSingleQuote, , , CompareMethod.Text)

        'double quotes
        'allows "..." in name
        strReplace = strDoubleQuote
        strDestination = Replace(strDestination, strReplace, strDoubleQuote & strDoubleQuote, , , vbTextCompare)

        FnFixQuotes = strDestination


    End Function

    ''' <summary>
    ''' Shifts each character code up by 128; fnDecrypt subtracts 128 to reverse it. Example: "A"
    ''' (65) becomes Chr(193). Nothing or an empty string returns an empty string.
    ''' </summary>
    Public Function fnEncrypt(ByVal Text As String) As String
        fnEncrypt = ""
        If Not Text Is Nothing Then
            If Text.Length > 0 Then
                For X As Integer = 0 To Text.Length - 1
                    fnEncrypt = fnEncrypt & Chr(Asc(Text.Substring(X, 1)) + 128)
                Next
            End If
        End If
    End Function

    Public Function fnDecrypt(ByVal Text As String) As String
        fnDecrypt = ""
        If Not Text Is Nothing Then
            If Text.Length > 0 Then
                For X As Integer = 0 To Text.Length - 1
                    fnDecrypt = fnDecrypt & Chr(Asc(Text.Substring(X, 1)) - 128)
                Next
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns the SettingValue of the last row read, or Nothing if the setting has no row; the
    ''' return type is untyped, so callers convert it.
    ''' </summary>
    Public Function CompanySetting(ByVal SettingType As String)
        Dim SettingValue As String = Nothing
        Dim paramsCompSettingGet As New Parms
        With paramsCompSettingGet
            .Add(New Parm("SettingType", SqlDbType.NVarChar, SettingType))
        End With
        Dim idr As IDataReader
        idr = eFAACT.GetData(DBName, "ef_companysettings_get", paramsCompSettingGet)
        While idr.Read
            SettingValue = idr.GetValue(idr.GetOrdinal("SettingValue"))
        End While
        paramsCompSettingGet.Clear()
        idr.Close()
        Return SettingValue
    End Function
    ''' <summary>
    ''' Counts rows by reading the whole cost center result set, so the cost equals the number of
    ''' cost centers.
    ''' </summary>
    Public Function CostCenterCount() As Integer
        Dim Cnt As Integer = 0
        Dim oParms0 As New Parms
        Dim idr0 As IDataReader = eFAACT.GetData(DBName, "ef_costcenter_get", oParms0)
        While idr0.Read
            Cnt = Cnt + 1
        End While
        oParms0.Clear()
        idr0.Close()
        Return Cnt
    End Function
End Module
