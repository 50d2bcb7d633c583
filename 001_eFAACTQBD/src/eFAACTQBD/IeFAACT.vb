' Contract for running a stored procedure and reading its rows back.
Imports zalvilix.web.package

Namespace eFAACTQBD
Public Interface IeFAACT
    Function GetData(ByVal dbName As String, ByVal spName As String, ByVal parms() As parm) As IDataReader
End Interface
End Namespace
