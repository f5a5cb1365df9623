Imports netDumbster.smtp

' Form1 as the options window: shown, filled and clicked as a user would. Each message box that
' it opens is closed by a timer, which records the box's caption.
Public Class OptionsWindowTests
    Implements IDisposable

    Private ReadOnly Captions As New List(Of String)
    ''' <summary>
    ''' A Windows Forms timer raises Tick through the message loop, and a modal message box runs its
    ''' own loop, so a tick can close the box while PerformClick is still waiting on it.
    ''' </summary>
    Private WithEvents Closer As New Timer With {.Interval = 100}

    Public Sub New()
        ' Without the file, the options window shows its blank defaults, as the first assertion of
        ' the Open test expects. The Save and Cancel tests also check whether the file exists, so
        ' every test starts without it.
        If IO.File.Exists(SettingsFile) Then IO.File.Delete(SettingsFile)
        ' xUnit builds a new instance for each test, so each test gets its own timer and its own
        ' list of captions.
        Closer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stopping the timer first keeps the forms closed here out of Captions.
        Closer.Stop()
        ' ToList takes a copy because closing a form removes it from OpenForms, which would change
        ' the collection while it is being enumerated.
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToList()
            F.Close()
        Next
    End Sub

    Private Sub Closer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Closer.Tick
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToList()
            ' Form1 windows stay open, so a test can still read their fields after a click.
            If Not TypeOf F Is Form1 Then
                Captions.Add(F.Text)
                F.Close()
            End If
        Next
    End Sub

    Private Function ShowOptions() As Form1
        Dim F As New Form1
        ' Fields are read only after Show, which raises the form's Load event on first display.
        F.Show()
        Return F
    End Function

    Private Sub Fill(ByVal F As Form1, ByVal Server As String, ByVal Port As Integer, ByVal ToAddress As String)
        F.txtSMTPServer.Text = Server
        F.vSMTPPort.Value = Port
        F.txtEmailFromAddress.Text = "mt4@example.com"
        F.txtEmailToAddress.Text = ToAddress
    End Sub

    Private Function Fields(ByVal F As Form1) As String()
        ' Implicit conversion turns the port and the checkbox into strings, so 2525 becomes "2525"
        ' and True becomes "True". Every assertion therefore compares seven strings in this order.
        Return {F.txtSMTPServer.Text, F.vSMTPPort.Value, F.txtSMTPUsername.Text, F.txtSMTPPassword.Text, F.chkSMTPSSL.Checked, F.txtEmailFromAddress.Text, F.txtEmailToAddress.Text}
    End Function

    <Fact>
    Public Sub Open_FillsTheFieldsFromTheSavedSettings()
        ' With no file, the fields are blank, the port is 25 and SSL is off. A second window
        ' opened after WriteSettings shows the saved values.
        Assert.Equal({"", "25", "", "", "False", "", ""}, Fields(ShowOptions()))
        WriteSettings(New clsEmailSettings With {.SMTPServer = "mail.example.com", .SMTPPort = 2525, .Username = "user", .Password = "secret", .UseSSL = True, .FromAddress = "mt4@example.com", .ToAddresses = "admin@example.com"})
        Assert.Equal({"mail.example.com", "2525", "user", "secret", "True", "mt4@example.com", "admin@example.com"}, Fields(ShowOptions()))
    End Sub

    <Fact>
    Public Sub GMail_FillsItsDefaults()
        Dim F As Form1 = ShowOptions()
        ' The click handler runs synchronously, and the message box blocks it until the timer
        ' closes the box, so the caption is recorded before the next assertion runs.
        F.btnGMail.PerformClick()
        Assert.Equal({"smtp.gmail.com", "587", "<youraddress>@gmail.com", "", "True", "<youraddress>@gmail.com", ""}, Fields(F))
        Assert.Equal({"Filled in GMail defaults"}, Captions)
    End Sub

    <Fact>
    Public Sub Yahoo_FillsItsDefaults()
        Dim F As Form1 = ShowOptions()
        ' Checking SSL first shows that the Yahoo defaults switch SSL off rather than leave it as
        ' it was.
        F.chkSMTPSSL.Checked = True
        F.btnYahoo.PerformClick()
        Assert.Equal({"smtp.mail.yahoo.com", "587", "<youraddress>@yahoo.com", "", "False", "<youraddress>@yahoo.com", ""}, Fields(F))
        Assert.Equal({"Filled in Yahoo defaults"}, Captions)
    End Sub

    <Fact>
    Public Sub Test_SendsAMessageWithTheSettingsOnScreen()
        Using Smtp As SimpleSmtpServer = SimpleSmtpServer.Start()
            Dim F As Form1 = ShowOptions()
            Fill(F, "127.0.0.1", Smtp.Configuration.Port, "admin@example.com")
            F.btnTest.PerformClick()
            Assert.Equal({"Message sent"}, Captions)
            ' Single throws unless exactly one message arrived, so it also checks the count.
            Dim M As SmtpMessage = Smtp.ReceivedEmail.Single()
            Assert.Equal("admin@example.com", M.ToAddresses.Single().Address)
            Assert.StartsWith("Test message from RestartMT4", M.Subject)
        End Using
    End Sub

    <Fact>
    Public Sub Test_ReportsBlankDetailsAndAServerThatFails()
        Dim F As Form1 = ShowOptions()
        Using Smtp As SimpleSmtpServer = SimpleSmtpServer.Start()
            Fill(F, "127.0.0.1", Smtp.Configuration.Port, "")
            F.btnTest.PerformClick()
            Assert.Equal(0, Smtp.ReceivedEmailCount)
        End Using
        ' Port 1 is not the test server's port, so this send fails and gives the second caption.
        Fill(F, "127.0.0.1", 1, "admin@example.com")
        F.btnTest.PerformClick()
        Assert.Equal({"Invalid email details", "Email failed"}, Captions)
    End Sub

    <Fact>
    Public Sub Save_WritesWhatTheNextStartShows()
        Dim F As Form1 = ShowOptions()
        Fill(F, "mail.example.com", 2525, "admin@example.com")
        ' The ampersand and angle brackets are special in XML, so reading this name back checks
        ' that saving escapes them.
        F.txtSMTPUsername.Text = "me&<you>"
        F.txtSMTPPassword.Text = "secret"
        F.btnSave.PerformClick()
        Assert.Equal({"Saved settings"}, Captions)
        Assert.True(F.IsDisposed)
        ' The password must be readable back from the file, but not as plain text.
        Assert.DoesNotContain("secret", IO.File.ReadAllText(SettingsFile))
        Assert.Equal({"mail.example.com", "2525", "me&<you>", "secret", "False", "mt4@example.com", "admin@example.com"}, Fields(ShowOptions()))
    End Sub

    <Fact>
    Public Sub Save_TakesABlankServerButNotAServerWithABlankToAddress()
        Dim F As Form1 = ShowOptions()
        Fill(F, "mail.example.com", 2525, "")
        ' A server with a blank To address is refused, and nothing is written.
        F.btnSave.PerformClick()
        Assert.False(IO.File.Exists(SettingsFile))
        ' A blank server is accepted even when the To address is blank.
        Fill(F, "", 2525, "")
        F.btnSave.PerformClick()
        Assert.True(IO.File.Exists(SettingsFile))
        Assert.Equal({"Invalid email details", "Saved settings"}, Captions)
    End Sub

    <Fact>
    Public Sub Cancel_ClosesAndSavesNothing()
        Dim F As Form1 = ShowOptions()
        Fill(F, "mail.example.com", 2525, "admin@example.com")
        ' Cancel disposes the form and writes no file.
        F.btnCancel.PerformClick()
        Assert.True(F.IsDisposed)
        Assert.False(IO.File.Exists(SettingsFile))
    End Sub

End Class
