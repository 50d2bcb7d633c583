''' <summary>
''' Process ids whose help page HelpLink looks up (ef_process_get), as 002 numbers the processes.
''' </summary>
Public Enum HelpURLEnum
    frmSendExpenses = 128
End Enum
