Namespace zalvilix.web.package
''' <summary>
''' The ZalvilixData web service's answer: the rows as DataTable XML with its schema (see
''' zalvilix.web.convert.FromXML) and the exceptions the command raised.
''' </summary>
Public Class responsepackage

    Public Property Data As String = String.Empty
    Public Property Exceptions As New List(Of responseexception)

    ''' <summary>
    ''' The text method2 returns; the service side writes it.
    ''' </summary>
    Public Function Serialize() As String
        Return New XElement("responsepackage",
            New XElement("Data", Data),
            New XElement("Exceptions", Exceptions.Select(Function(e) New XElement("Exception", e.Exception.Message)))).ToString(SaveOptions.DisableFormatting)
    End Function

    Public Shared Function Deserialize(text As String) As responsepackage
        Dim x As XElement = XElement.Parse(text)
        Dim response As New responsepackage
        response.Data = x.Element("Data").Value
        For Each e As XElement In x.Element("Exceptions").Elements("Exception")
            response.Exceptions.Add(New responseexception With {.Exception = New Exception(e.Value)})
        Next
        Return response
    End Function

End Class

Public Class responseexception
    Public Property Exception As Exception
End Class
End Namespace
