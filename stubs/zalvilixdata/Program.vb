' Stand-in for the ZalvilixData web service, which can't be had here.
' Hosts the contract of 001's Reference.vb (method1, method2) over basicHttpBinding on 127.0.0.1 and
' answers request packages from one DataSet XML file named on the command line:
' - a request on the vendor's support database (eFAACTSupport, or SQLInstance Support) is the vendor's
'   account and licensing server, which is not rebuilt: it gets no rows, so the licence check refuses;
' - otherwise a table named after the procedure gives its rows whose columns equal each parameter
'   that has a column of the same name; an empty value filters like any other, and only "null" (which
'   006's data class sends as SQL NULL, the procedures' "any") filters nothing; no table, no rows;
' - every call is logged on the console and as a row of the file's `calls` table, saved at once.
' Usage: zalvilixdata.exe <data.xml> [port]   (port defaults to the config's appSettings "port")
Imports System.Configuration
Imports System.ServiceModel
Imports System.Threading
Imports eFAACTQBD.zalvilixdata
Imports zalvilix.web.package

Public Module Program

    Public Sub Main(args As String())
        Dim port As String = If(args.Length > 1, args(1), ConfigurationManager.AppSettings("port"))
        Dim service As New DataService(args(0))
        Dim host As New ServiceHost(service, New Uri("http://127.0.0.1:" & port & "/zalvilixdata"))
        host.AddServiceEndpoint(GetType(Izalvilixdata), New BasicHttpBinding(), "")
        host.Open()
        Console.WriteLine("zalvilixdata stand-in listening on http://127.0.0.1:" & port & "/zalvilixdata with " & args(0))
        Thread.Sleep(Timeout.Infinite)
    End Sub

End Module

<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single, ConcurrencyMode:=ConcurrencyMode.Single)>
Public Class DataService
    Implements Izalvilixdata

    Private ReadOnly _file As String
    Private ReadOnly _data As New DataSet("zalvilixdata")

    Public Sub New(file As String)
        _file = file
        If IO.File.Exists(file) Then _data.ReadXml(file, XmlReadMode.ReadSchema)
        If Not _data.Tables.Contains("calls") Then
            With _data.Tables.Add("calls").Columns
                .Add("procedure")
                .Add("database")
                .Add("parameters")
            End With
        End If
    End Sub

    Public Function method1(parmeter As String) As String Implements Izalvilixdata.method1
        Return method2(parmeter)
    End Function

    Public Function method2(parameter As String) As String Implements Izalvilixdata.method2
        Dim request As requestpackage = requestpackage.Deserialize(parameter)
        Dim response As New responsepackage
        Dim parameters As String = String.Join("; ", request.Parms.Select(Function(p) p.Name & "=" & p.Value))
        Console.WriteLine(request.DatabaseName & "." & request.CommandName & "(" & parameters & ")")
        _data.Tables("calls").Rows.Add(request.CommandName, request.DatabaseName, parameters)
        _data.WriteXml(_file, XmlWriteMode.WriteSchema)

        Dim support As Boolean = String.Equals(request.DatabaseName, "eFAACTSupport", StringComparison.OrdinalIgnoreCase) OrElse request.SQLInstanceType = requestpackage.SQLInstance.Support
        If Not support AndAlso _data.Tables.Contains(request.CommandName) Then
            Dim table As DataTable = _data.Tables(request.CommandName)
            Dim rows As DataTable = table.Clone()
            For Each row As DataRow In table.Rows
                If request.Parms.All(Function(p) Matches(row, p)) Then rows.ImportRow(row)
            Next
            Dim writer As New IO.StringWriter
            rows.WriteXml(writer, XmlWriteMode.WriteSchema)
            response.Data = writer.ToString()
        End If
        Return response.Serialize()
    End Function

    Private Shared Function Matches(row As DataRow, p As zalvilix.sql.Parm) As Boolean
        Dim name As String = p.Name.TrimStart("@"c)
        If Not row.Table.Columns.Contains(name) OrElse String.Equals(p.Value, "null", StringComparison.OrdinalIgnoreCase) Then Return True
        If row.IsNull(name) Then Return False
        Dim column As DataColumn = row.Table.Columns(name)
        Try
            If column.DataType Is GetType(String) Then Return String.Equals(CStr(row(name)), p.Value, StringComparison.OrdinalIgnoreCase)
            Return row(name).Equals(CTypeDynamic(p.Value, column.DataType))
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function method1Async(parmeter As String) As Task(Of String) Implements Izalvilixdata.method1Async
        Return Task.FromResult(method1(parmeter))
    End Function

    Public Function method2Async(parameter As String) As Task(Of String) Implements Izalvilixdata.method2Async
        Return Task.FromResult(method2(parameter))
    End Function

End Class
