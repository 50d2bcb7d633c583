Imports eFAACTQBD
Imports zalvilix.web.package
Imports Xunit

Public Class DataServiceFixture
    Inherits DataStandIn

    Public Sub New()
        MyBase.New(SampleData())
    End Sub

    Private Shared Function SampleData() As DataSet
        Dim data As New DataSet("zalvilixdata")
        ' Table takes name and type pairs. This gives four typed columns, so the reader can be
        ' checked with GetDecimal, GetDateTime and GetInt32 rather than with strings only.
        Dim hours As DataTable = Table(data, "ef_user_hours_get", "EmployeeListID", GetType(String), "WorkDate", GetType(Date), "EmployeeHours", GetType(Decimal), "CostCenterID", GetType(Integer))
        hours.Rows.Add("80000001-1", #1/5/2026#, 7.5D, 3)
        ' The NULL cost centre sits on a row that the employee filter keeps, so the test can read
        ' it back through IsDBNull.
        hours.Rows.Add("80000001-1", #1/6/2026#, 8D, DBNull.Value)
        hours.Rows.Add("80000002-1", #1/5/2026#, 4D, 3)
        Table(data, "ef_efaactdesktopversion_get", "ProductVersion", GetType(String)).Rows.Add("1.0.0.0")
        Return data
    End Function
End Class

Public Class DataServiceTests
    Implements IClassFixture(Of DataServiceFixture)

    Private ReadOnly _service As DataServiceFixture

    Public Sub New(service As DataServiceFixture)
        _service = service
    End Sub

    <Fact>
    Public Sub GetDataReturnsTypedRowsFilteredByParameters()
        Dim reader As IDataReader = New eFAACT().GetData("eFAACT", "ef_user_hours_get", New parms From {New parm("@EmployeeListID", SqlDbType.NVarChar, "80000001-1"), New parm("@UserListID", SqlDbType.NVarChar, Nothing)})
        Assert.True(reader.Read())
        Assert.Equal(7.5D, reader.GetDecimal(reader.GetOrdinal("EmployeeHours")))
        Assert.Equal(#1/5/2026#, reader.GetDateTime(reader.GetOrdinal("WorkDate")))
        Assert.Equal(3, reader.GetInt32(reader.GetOrdinal("CostCenterID")))
        ' The second row is the one whose CostCenterID was added as DBNull.
        Assert.True(reader.Read())
        Assert.True(reader.IsDBNull(reader.GetOrdinal("CostCenterID")))
        Assert.False(reader.Read())
        Dim calls As DataTable = _service.Calls()
        Assert.Contains(calls.Rows.Cast(Of DataRow), Function(r) r("procedure") = "ef_user_hours_get" AndAlso r("database") = "eFAACT" AndAlso CStr(r("parameters")).Contains("@EmployeeListID=80000001-1"))
    End Sub

    <Fact>
    Public Sub SupportDatabaseAndUnknownProceduresGetNoRows()
        Assert.False(New eFAACT().GetData("eFAACTSupport", "ef_efaactdesktopversion_get", New parm() {}).Read())
        ' No table is named after this procedure, so the response carries no data and the reader
        ' has nothing to read.
        Assert.False(New eFAACT().GetData("eFAACT", "ef_nosuchprocedure_get", New parms).Read())
    End Sub

    <Fact>
    Public Sub ParmsSurviveTheRequestText()
        Dim request As New requestpackage
        request.CommandName = "ef_time_upd"
        request.SQLInstanceType = requestpackage.SQLInstance.Support
        ' This test only serializes and deserializes and never calls the service. It checks that
        ' the instance type, the parameter count, the order, the declared SqlDbType and the date
        ' value all survive the text form.
        request.Parms.Add(New parm("@WorkDate", SqlDbType.DateTime, #1/31/2026#))
        request.Parms.Add(New parm("@Approved", SqlDbType.Bit, True))
        Dim back As requestpackage = requestpackage.Deserialize(request.Serialize())
        Assert.Equal(requestpackage.SQLInstance.Support, back.SQLInstanceType)
        Assert.Equal(2, back.Parms.Count)
        Assert.Equal(SqlDbType.Bit, back.Parms(1).DataType)
        Assert.Equal(#1/31/2026#, CDate(back.Parms(0).Value))
        ' A request with no parameters comes back with an empty Parms list.
        Assert.Empty(requestpackage.Deserialize(New requestpackage().Serialize()).Parms)
    End Sub

    <Fact>
    Public Sub LogExceptionReachesTheServiceThroughSend()
        zalvilix.web.log.log_exception("https://example/app", 332, "jsmith", "desktop", "browser", "1.0", "boom")
        Dim calls As DataTable = _service.Calls()
        Assert.Contains(calls.Rows.Cast(Of DataRow), Function(r) r("procedure") = "zalvilix_web_instblwebexceptionlog" AndAlso r("database") = "efaactsupport" AndAlso CStr(r("parameters")).Contains("exception=boom"))
    End Sub

    <Fact>
    Public Sub WebDataWithNoServerReturnsItsExceptionAndAnEmptyTable()
        Dim ex As Exception = Nothing
        ' The test expects the failure to come back through ex, tagged with the method name, with
        ' an empty table rather than a thrown exception.
        Dim table As DataTable = zalvilix.web.data.GetData("eFAACTSupport", "efs_GettblSystem", CommandType.StoredProcedure, ex)
        Assert.Contains("[zalvilix.web.GetData]", ex.Message)
        Assert.Equal(0, table.Rows.Count)
    End Sub
End Class
