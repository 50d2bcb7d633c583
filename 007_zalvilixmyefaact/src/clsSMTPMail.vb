Imports System.Collections.Specialized
Imports System.Net.Mail

''' <summary>
''' Sends one message through System.Net.Mail on the port given to New. Failures are not thrown;
''' they are stored in Exception, so check it after SendMail.
''' </summary>
Public Class clsSMTPMail
    Public Exception As Exception = Nothing
    Private proPort As Integer = 25

    Public Sub New(ByVal Port As Integer)
        proPort = Port
    End Sub

    ''' <summary>
    ''' An empty From or SMTPServer leaves the sender or host to the application's mail settings.
    ''' CC, BCC and Attachments (file paths) may be Nothing. ActionInitiatedBy is the contact the
    ''' mail is sent for.
    ''' </summary>
    Public Sub SendMail(ByVal Subject As String, ByVal Body As String, ByVal From As String,
                        ByVal ToList As StringCollection, ByVal CCList As StringCollection, ByVal BCCList As StringCollection,
                        ByVal Attachments As StringCollection, ByVal ReplyTo As String, ByVal SMTPServer As String,
                        ByVal ActionInitiatedBy As Integer, ByVal IsHTML As Boolean)
        Exception = Nothing
        Try
            Using Message As New MailMessage
                If From.Length > 0 Then Message.From = New MailAddress(From)
                If ReplyTo.Length > 0 Then Message.ReplyToList.Add(ReplyTo)
                For Each Address As String In ToList
                    Message.To.Add(Address)
                Next
                If CCList IsNot Nothing Then
                    For Each Address As String In CCList
                        Message.CC.Add(Address)
                    Next
                End If
                If BCCList IsNot Nothing Then
                    For Each Address As String In BCCList
                        Message.Bcc.Add(Address)
                    Next
                End If
                If Attachments IsNot Nothing Then
                    For Each FileName As String In Attachments
                        Message.Attachments.Add(New Attachment(FileName))
                    Next
                End If
                Message.Subject = Subject
                Message.Body = Body
                Message.IsBodyHtml = IsHTML

                Dim Client As New SmtpClient
                If SMTPServer.Length > 0 Then Client.Host = SMTPServer
                Client.Port = proPort
                Client.Send(Message)
            End Using
        Catch ex As Exception
            Exception = ex
        End Try
    End Sub
End Class
