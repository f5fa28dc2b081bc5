' Sends a single email through SMTP using settings fixed when the object is constructed. The
' stored password may be either encrypted text or plain text. SendEmail first tries
' Encryption.Decrypt on it and falls back to the raw value when that fails.
Imports System.Net.Mail
Public Class EmailConnector
    Private _FromAddress As String
    Private _Username As String
    Private _Password As String
    Private _Port As Integer
    Private _EnableSsl As Boolean
    Private _Host As String
    Private _IsBodyHtml As Boolean
    Public Sub New(FromAddress As String, Username As String, Password As String, Port As Integer, Host As String, EnableSsl As Boolean, IsBodyHtml As Boolean)
        _FromAddress = FromAddress
        _Username = Username
        _Password = Password
        _Port = Port
        _EnableSsl = EnableSsl
        _Host = Host
        _IsBodyHtml = IsBodyHtml
    End Sub
    ''' <summary>
    ''' This shorter overload fixes SSL on and sends bodies as HTML.
    ''' </summary>
    Public Sub New(FromAddress As String, Username As String, Password As String, Port As Integer, Host As String)
        _FromAddress = FromAddress
        _Username = Username
        _Password = Password
        _Port = Port
        _EnableSsl = True
        _Host = Host
        _IsBodyHtml = True
    End Sub
    Public Function SendEmail(Recipient As String, Subject As String, TextBody As String) As String
        Dim decryptedPass As String = ""
        Try
            ' Decryption uses the same call that the one-argument Decrypt makes, so the password
            ' must have been encrypted without an alteration to be recognized.
            decryptedPass = Encryption.Decrypt(_Password, "")
        Catch ex As Exception
            ' Any decryption failure, such as text that is not Base64, is taken to mean the
            ' password was stored in plain text.
            decryptedPass = _Password
        End Try
        Dim msg As New MailMessage
        ' The explicit Credentials are used; Mono refuses UseDefaultCredentials = True.
        Dim SmtpClient1 As New SmtpClient With {
            .UseDefaultCredentials = False,
            .Credentials = New Net.NetworkCredential(_Username, decryptedPass),
            .Port = _Port,
            .EnableSsl = _EnableSsl,
            .Host = _Host
        }

        msg.From = New Net.Mail.MailAddress(_FromAddress)
        msg.To.Add(Recipient)
        msg.Subject = Subject
        msg.Body = TextBody
        msg.IsBodyHtml = _IsBodyHtml
        Try
            SmtpClient1.Send(msg)
        Catch ex As Exception
            ' Send failures still reach the caller, and the Finally disposes the message and
            ' client first.
            Throw ex
        Finally
            msg.Dispose()
            SmtpClient1.Dispose()
        End Try


        ' This point is reached only when Send returned without throwing, so "Sent" means the
        ' server accepted the message.
        Return "Sent"
    End Function


End Class
