Option Compare Text
Imports System.Security.Cryptography

''' <summary>
''' The two-factor step of login (frmLogin.loginauthenticated). It makes a code for this login, has
''' the sign-in service deliver it to the employee (SignInService, a stand-in here) and hides itself
''' when the code is entered or the step is cancelled; passed is True only when the typed code
''' matches the code made for this login.
''' </summary>
Public Class frm2fa

    Public twofaEmployeeListID As String = Nothing
    Public twofaEmployeeMobileNumber As String = String.Empty
    Public twofaEmployeeMobileProvider As String = String.Empty
    Public twofaEmployeeemail As String = String.Empty
    Public twofaCustID As String = String.Empty
    Public passed As Boolean = False
    Private twofa_code As String = Nothing

    Private Sub frm2fa_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim bytes(3) As Byte
        Using rng As New RNGCryptoServiceProvider
            rng.GetBytes(bytes)
        End Using
        twofa_code = (BitConverter.ToUInt32(bytes, 0) Mod 1000000UI).ToString("000000")
        passed = False
        SendTwoFactorCode(twofaCustID, twofaEmployeeListID, twofaEmployeeMobileNumber, twofaEmployeeMobileProvider, twofaEmployeeemail, twofa_code)
        Me.ActiveControl = Me.txtcode
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        passed = twofa_code IsNot Nothing AndAlso String.Equals(txtcode.Text.Trim, twofa_code, StringComparison.Ordinal)
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        passed = False
        Me.Hide()
    End Sub
End Class
