' Builds the request packages that eFAACT.GetData sends to the data web service, and holds the one
' shared service client used for each call. Both builders fill the same stored-procedure, XML and
' synchronous fields, and differ only in customer id and SQL instance type. The ParamArray
' overload copies its arguments into a parms list and hands off to the list overload.
Imports eFAACTQBD
Imports zalvilix.web.package

Namespace eFAACTQBD
Friend Module Helpers

    Public Function CreateRequestPackage(dbName As String, spName As String, returnsData As Boolean, ParamArray parms() As parm) As requestpackage
        Dim parameters As New parms

        parameters.AddRange(parms)

        Return CreateRequestPackage(dbName, spName, returnsData, parameters)

    End Function

    Public Function CreateRequestPackage(dbName As String, spName As String, returnsData As Boolean, parms As parms) As requestpackage


        Dim request As New requestpackage

        request.Action = requestpackage.PackageAction.DBExec
        request.CommandName = spName
        request.CommandType = requestpackage.PackageCommandType.StoredProcedure
        ' The customer id is read from the per-user VB settings store. When the key is absent the
        ' default "-1" is used, and CInt throws if the stored text isn't numeric.
        request.CustomerId = CInt(GetSetting("zalvilix", "efaact", "SwitchCustID", "-1"))
        request.DatabaseName = dbName
        request.DataType = requestpackage.PackageDataType.XML
        request.ExecuteAsync = False
        request.ExpectingData = returnsData
        request.Parms = parms
        request.SQLInstanceType = requestpackage.SQLInstance.Application
        request.Token = New Guid("00000000-0000-0000-0000-000000000000")
        request.UTCDateTimeStamp = DateTime.UtcNow

        Return request

    End Function

    Public Function CreateSupportRequestPackage(dbName As String, spName As String, returnsData As Boolean, parms As parms) As requestpackage

        Dim request As New requestpackage

        request.Action = requestpackage.PackageAction.DBExec
        request.CommandName = spName
        request.CommandType = requestpackage.PackageCommandType.StoredProcedure
        ' Support requests carry customer id 0 instead of the configured one.
        request.CustomerId = 0
        request.DatabaseName = dbName
        request.DataType = requestpackage.PackageDataType.XML
        request.ExecuteAsync = False
        request.ExpectingData = returnsData
        request.Parms = parms
        request.SQLInstanceType = requestpackage.SQLInstance.Support
        request.Token = New Guid("00000000-0000-0000-0000-000000000000")
        request.UTCDateTimeStamp = DateTime.UtcNow

        Return request

    End Function

    Public ExportFormat As String = "FULL ACTIVE"

    ''' <summary>
    ''' This client is created once for the module and shared by every request. The endpoint name
    ''' must match an endpoint entry in the application's configuration, or construction fails.
    ''' </summary>
    Public zalvilixdata_client As New zalvilixdata.IzalvilixdataClient("BasicHttpsBinding_Izalvilixdata")

End Module
End Namespace
