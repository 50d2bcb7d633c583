' Shared database-name strings that callers can pass as dbName.
Namespace zalvilix.web.package
Public Module DatabaseName
    Public eFAACT As String = "eFAACT"
    Public support As String = "support"
End Module
End Namespace
