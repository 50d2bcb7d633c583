Imports System.IO
Imports System.Xml

Namespace zalvilix.web.convert
''' <summary>
''' Turns a response package's Data, a DataTable written with its schema, back into a typed table.
''' Empty data gives an empty table; a failure comes back through Exception.
''' </summary>
Public Class FromXML

    Public Shared Function ToDataTable(data As String, ByRef Exception As Exception) As DataTable
        Dim table As New DataTable
        Exception = Nothing
        Try
            If Not String.IsNullOrEmpty(data) Then
                table.ReadXml(XmlReader.Create(New StringReader(data)))
            End If
        Catch ex As Exception
            Exception = ex
        End Try
        Return table
    End Function

End Class
End Namespace
