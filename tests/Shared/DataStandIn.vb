Imports System.Configuration
Imports System.IO
Imports System.Net.Sockets
Imports System.ServiceModel.Configuration

''' <summary>
''' Runs the data-service stand-in (stubs/zalvilixdata) for a test, on the port of this test
''' project's BasicHttpsBinding_Izalvilixdata endpoint, with the data it is given; Calls reads back
''' what it was asked.
''' </summary>
Public Class DataStandIn
    Implements IDisposable

    Public ReadOnly DataFile As String = Path.GetTempFileName()
    Private ReadOnly _process As Process

    Public Sub New(data As DataSet)
        data.WriteXml(DataFile, XmlWriteMode.WriteSchema)
        Dim client As ClientSection = ConfigurationManager.GetSection("system.serviceModel/client")
        Dim port As Integer = client.Endpoints(0).Address.Port
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "zalvilixdata.exe")
        _process = Process.Start(New ProcessStartInfo("mono", """" & exe & """ """ & DataFile & """ " & port) With {.UseShellExecute = False})
        For attempt As Integer = 1 To 100
            Try
                Using New TcpClient("127.0.0.1", port)
                End Using
                Exit Sub
            Catch ex As SocketException
                Threading.Thread.Sleep(200)
            End Try
        Next
        Throw New TimeoutException("The data-service stand-in did not start.")
    End Sub

    ''' <summary>One row a call: procedure, database, parameters.</summary>
    Public Function Calls() As DataTable
        Dim ds As New DataSet
        ds.ReadXml(DataFile, XmlReadMode.ReadSchema)
        Return ds.Tables("calls")
    End Function

    ''' <summary>A table named after a procedure, with typed columns, ready for New DataStandIn.</summary>
    Public Shared Function Table(data As DataSet, procedure As String, ParamArray columns() As Object) As DataTable
        Dim t As DataTable = data.Tables.Add(procedure)
        For i As Integer = 0 To columns.Length - 1 Step 2
            t.Columns.Add(CStr(columns(i)), CType(columns(i + 1), Type))
        Next
        Return t
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            _process.Kill()
            _process.WaitForExit()
        Catch ex As Exception
        End Try
        File.Delete(DataFile)
    End Sub

End Class
