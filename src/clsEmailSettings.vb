''' <summary>
''' Plain holder for SMTP connection, credential and sender/recipient values for outgoing mail.
''' </summary>
Public Class clsEmailSettings
    Public SMTPServer As String
    Public SMTPPort As Integer
    Public Username As String
    Public Password As String
    Public UseSSL As Boolean
    Public FromAddress As String
    Public ToAddresses As String
End Class
