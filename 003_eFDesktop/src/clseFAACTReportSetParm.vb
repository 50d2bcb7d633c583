' Represents one report parameter within a saved report set and writes its value and format back
' through a stored procedure. The full constructor copies the caller's values without marking them
' as changed. The Value and FormatID setters set their dirty flags, and Update sends SetID, RptID,
' ParmID, Value and FormatID to efs_UPDtblReportSetRptParmValues, then clears both flags. Errors
' are caught into the public Exception field rather than thrown.
Imports System.Data.OleDb
Imports System.Data
Public Class clseFAACTReportSetParm

    Public Exception As Exception = Nothing
    Dim Cn As OleDbConnection
    Dim proCompanyID As String = ""
    Dim proRptID As Integer = -1
    Dim proSetID As Integer = -1
    Dim proParmID As Integer = -1
    Dim proUserSetValue As Boolean = False
    Dim proName As String = ""
    Dim proLabel As String = ""
    Dim proDataType As Integer = -1
    Dim proValue As Object = Nothing
    Dim proFormatID As Integer = -1
    ''' <summary>
    ''' Set by the Value and FormatID setters and cleared by Update, so they show whether each value
    ''' changed since the last write.
    ''' </summary>
    Dim proValueisdirty As Boolean = False
    Dim proFormatIDisdirty As Boolean = False

    Public ReadOnly Property ParmID() As Integer
        Get
            Return proParmID
        End Get
    End Property

    Public ReadOnly Property RptID() As Integer
        Get
            Return proRptID
        End Get
    End Property

    Public ReadOnly Property SetID() As Integer
        Get
            Return proSetID
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return proName
        End Get
    End Property

    Public ReadOnly Property Label() As String
        Get
            Return proLabel
        End Get
    End Property
    Public ReadOnly Property DataType() As Integer
        Get
            Return proDataType
        End Get
    End Property

    Public Property Value() As Object
        Get
            Return proValue
        End Get
        Set(ByVal value As Object)
            proValue = value
            proValueisdirty = True
        End Set
    End Property

    Public Property FormatID() As Integer
        Get
            Return proFormatID
        End Get
        Set(ByVal value As Integer)
            proFormatID = value
            proFormatIDisdirty = True
        End Set
    End Property
    Public ReadOnly Property UserSetValue() As Object
        Get
            Return proUserSetValue
        End Get
    End Property

    Public Sub Update()
        Try
            Dim ps As New zalvilix.web.package.parms
            With ps
                ' SetID, RptID and ParmID identify the stored row. Value is sent as text whatever
                ' DataType says, and FormatID is sent as a variant.
                .Add(New zalvilix.web.package.parm("SetID", SqlDbType.Int, proSetID))
                .Add(New zalvilix.web.package.parm("RptID", SqlDbType.Int, proRptID))
                .Add(New zalvilix.web.package.parm("ParmID", SqlDbType.Int, proParmID))
                .Add(New zalvilix.web.package.parm("Value", SqlDbType.NVarChar, proValue))
                .Add(New zalvilix.web.package.parm("FormatID", SqlDbType.Variant, proFormatID))
            End With
            ' Only the side effect of the call matters, so the reader, if one is returned, is
            ' disposed without reading.
            Dim dr As IDataReader = eFAACT.GetData(DBName, "efs_UPDtblReportSetRptParmValues", ps)
            If dr IsNot Nothing Then dr.Dispose()
            ' The flags are cleared only after the call returns; a failing call jumps to the Catch
            ' and leaves them set.
            proValueisdirty = False
            proFormatIDisdirty = False
        Catch ex As Exception
            Exception = ex
        End Try
    End Sub
    Public Sub New(ByRef Cnn As OleDbConnection)
    End Sub
    Public Sub New(ByRef Cnn As OleDbConnection, ByVal RptID As Integer, ByVal SetID As Integer, ByVal ParmID As Integer, ByVal Name As String, ByVal DataType As Integer, ByVal Label As String, ByVal Value As Object, ByVal FormatID As Integer, ByVal UserSetValue As Boolean, Optional ByVal CompanyID As String = "")
        ' Cleared first so that it reports only errors raised during this construction.
        Exception = Nothing
        Try
            proCompanyID = CompanyID
            proRptID = RptID
            proSetID = SetID
            proParmID = ParmID
            proName = Name
            proLabel = Label
            proDataType = DataType
            proValue = Value
            proFormatID = FormatID
            proUserSetValue = UserSetValue
            ' -1 marks a parameter with no format. The value GetDefaultFormat returns is stored
            ' and written back at once through Update, which leaves both dirty flags False.
            If proFormatID = -1 Then
                proFormatID = GetDefaultFormat()
                Call Update()
            End If
        Catch ex As Exception
            Exception = ex
        End Try
    End Sub
    Public Function ConvertFormat(ByVal FormatID As Integer) As String
        Dim retval As String = ""
        Return retval
    End Function
    Public Function ConvertFormat(ByVal FormatDesc As String) As Integer
        Dim retval As Integer = Nothing
        Exception = Nothing
        Dim dr As OleDbDataReader = Nothing
        Try

        Catch ex As Exception
            Exception = ex
        End Try
        Return retval
    End Function
    Private Function GetDefaultFormat() As Integer
        Dim retval As Integer = -1
        Exception = Nothing
        Try

        Catch ex As Exception
            Exception = ex
        End Try
        Return retval
    End Function
End Class
