' Stand-in for the vendor's sign-in service, which sends a login's two-factor code to the
' employee by text message or email and is not rebuilt here. It sends nothing: it writes the
' message to the program's log (eFQBI.log in My Documents) so that the two-factor step can run.
Module SignInService

    Public Sub SendTwoFactorCode(CustID As String, EmployeeListID As String, MobileNumber As String, MobileProvider As String, Email As String, Code As String)
        SubLogEvent("eFAACT sign-in code " & Code, 0, "SignInService", "Customer " & CustID & ", employee " & EmployeeListID & ", to " & Email & " / " & MobileNumber & " " & MobileProvider)
    End Sub

End Module
