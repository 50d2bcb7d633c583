''' <summary>
''' Holds one shared string constant, SYS_LISTID, for project-wide use.
''' </summary>
Module modGlobal
    Public Const SYS_LISTID As String = "SYS000000000000000000000000000000000"
End Module
