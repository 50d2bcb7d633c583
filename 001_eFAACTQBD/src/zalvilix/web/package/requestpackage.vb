Imports System.Globalization

Namespace zalvilix.web.package
''' <summary>
''' A request to the ZalvilixData web service: the command to run, on which customer's database and
''' SQL instance, with its parameters. Serialize gives the text that method2 carries.
''' </summary>
Public Class requestpackage

    Public Enum PackageAction
        DBExec
        execute_command
    End Enum

    Public Enum PackageCommandType
        StoredProcedure
        script
    End Enum

    Public Enum PackageDataType
        XML
    End Enum

    Public Enum SQLInstance
        Application
        Support
    End Enum

    Public Property Action As PackageAction
    Public Property CommandName As String = String.Empty
    Public Property CommandType As PackageCommandType
    Public Property CustomerId As Integer
    Public Property DatabaseName As String = String.Empty
    Public Property DataType As PackageDataType
    Public Property ExecuteAsync As Boolean
    Public Property ExpectingData As Boolean
    Public Property Parms As parms = New parms
    Public Property SQLInstanceType As SQLInstance
    Public Property Token As Guid
    Public Property UTCDateTimeStamp As Date

    Public Function Serialize() As String
        Return New XElement("requestpackage",
            New XElement("Action", Action),
            New XElement("CommandName", CommandName),
            New XElement("CommandType", CommandType),
            New XElement("CustomerId", CustomerId),
            New XElement("DatabaseName", DatabaseName),
            New XElement("DataType", DataType),
            New XElement("ExecuteAsync", ExecuteAsync),
            New XElement("ExpectingData", ExpectingData),
            New XElement("Parms", Parms.ToString),
            New XElement("SQLInstanceType", SQLInstanceType),
            New XElement("Token", Token),
            New XElement("UTCDateTimeStamp", UTCDateTimeStamp.ToString("o", CultureInfo.InvariantCulture))).ToString(SaveOptions.DisableFormatting)
    End Function

    ''' <summary>
    ''' Reads the text Serialize wrote; the service side of method2 starts here.
    ''' </summary>
    Public Shared Function Deserialize(text As String) As requestpackage
        Dim x As XElement = XElement.Parse(text)
        Dim request As New requestpackage
        request.Action = [Enum].Parse(GetType(PackageAction), x.Element("Action").Value)
        request.CommandName = x.Element("CommandName").Value
        request.CommandType = [Enum].Parse(GetType(PackageCommandType), x.Element("CommandType").Value)
        request.CustomerId = CInt(x.Element("CustomerId").Value)
        request.DatabaseName = x.Element("DatabaseName").Value
        request.DataType = [Enum].Parse(GetType(PackageDataType), x.Element("DataType").Value)
        request.ExecuteAsync = CBool(x.Element("ExecuteAsync").Value)
        request.ExpectingData = CBool(x.Element("ExpectingData").Value)
        ' FromString adds one empty parm for empty text, so an empty list stays empty.
        If x.Element("Parms").Value.Length > 0 Then request.Parms.FromString(x.Element("Parms").Value)
        request.SQLInstanceType = [Enum].Parse(GetType(SQLInstance), x.Element("SQLInstanceType").Value)
        request.Token = New Guid(x.Element("Token").Value)
        request.UTCDateTimeStamp = Date.Parse(x.Element("UTCDateTimeStamp").Value, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind)
        Return request
    End Function

    ''' <summary>
    ''' Sends the request through the same service client as eFAACT.GetData.
    ''' </summary>
    Public Function Send() As responsepackage
        Return responsepackage.Deserialize(Global.eFAACTQBD.Helpers.zalvilixdata_client.method2(Serialize()))
    End Function

End Class
End Namespace
