' Runs a stored procedure through the data web service and returns its result set as an in-memory
' reader. The array overload wraps its parameters in a parms list. The list overload builds a
' packet, serializes it, sends it with method2, deserializes the reply and turns its XML data into
' a DataTable.
Imports zalvilix.web.package
Imports zalvilix.web.convert
Imports System.Data
Imports eFAACTQBD.zalvilixdata

Namespace eFAACTQBD
Public Class eFAACT
    Implements IeFAACT

    Public Function GetData(dbName As String, spName As String, parms As parms) As System.Data.IDataReader

        Dim _packet As requestpackage = Helpers.CreateRequestPackage(dbName, spName, True, parms)

        ' Only the exact, case-sensitive name "eFAACTSupport" switches to the support instance.
        ' Every other name keeps the application packet.
        If dbName = "eFAACTSupport" Then

            _packet = Helpers.CreateSupportRequestPackage(dbName, spName, True, parms)

        End If

        ' Mono's WCF client, called on a thread that holds the forms' synchronization context, at
        ' times waits out its whole timeout for a reply that is already in: the call runs without it.
        Dim context As Threading.SynchronizationContext = Threading.SynchronizationContext.Current
        Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
        Dim polledResponse As String
        Try
            polledResponse = eFAACTQBD.Helpers.zalvilixdata_client.method2(_packet.Serialize)
        Finally
            Threading.SynchronizationContext.SetSynchronizationContext(context)
        End Try

        If polledResponse.Length = 0 Then
            Throw New Exception("ZalvilixData web service did not accept the request...")
        End If

        Dim _resp As responsepackage = responsepackage.Deserialize(polledResponse)

        ' Only the first reported exception is rethrown, and any others are dropped.
        If _resp.Exceptions.Count > 0 Then
            Throw _resp.Exceptions(0).Exception
        End If

        Dim pex As Exception = Nothing
        Dim dt As DataTable = FromXML.ToDataTable(_resp.Data, pex)

        If Not pex Is Nothing Then
            Throw pex
        End If

        ' The reader reads from the in-memory table, so no service call is still pending while it
        ' is consumed.
        Dim dr As IDataReader = dt.CreateDataReader

        Return dr

    End Function

    Public Function GetData(dbName As String, spName As String, parms() As parm) As System.Data.IDataReader Implements IeFAACT.GetData
        Dim _parms As New parms
        _parms.AddRange(parms)
        Return Me.GetData(dbName, spName, _parms)
    End Function
End Class
End Namespace
