Public Class frmMessage

    ' shows the result of a failed restart to the Administrator, with the
    ' title as the window caption and the message in the window
    Public Sub New(ByVal Title As String, ByVal Message As String)
        InitializeComponent()
        Me.Text = Title
        txtMessage.Text = Message
    End Sub

End Class
