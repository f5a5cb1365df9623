Imports System.Text
Imports System.Xml

Public Class Form1

    ''' <summary>
    ''' CantGetWindowOrProcess means nothing was closed. FailedToRestart means the terminal exited
    ''' but the new one did not start. StillOpen means the terminal had not exited within 120
    ''' seconds.
    ''' </summary>
    Private Enum RestartResults
        Done
        CantGetWindowOrProcess
        FailedToRestart
        StillOpen
    End Enum

    Private Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    Private Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hwnd As Integer, ByRef lpdwProcessId As Integer) As Integer

    Private Declare Function OpenProcess Lib "kernel32" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal dwProcessId As Integer) As Integer

    Private Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer

    Private Declare Function WaitForSingleObject Lib "kernel32" (ByVal hProcess As Integer, ByVal Timeout As Integer) As Integer

    Private Const SYNCHRONIZE As Integer = &H100000
    Private Const WM_CLOSE As Integer = &H10

    ''' <summary>
    ''' Holds the message of the most recent failed send, so btnTest can show why it failed.
    ''' </summary>
    Private glbLastEmailFailure As String

    ' The main form load event handles two cases:
    ' 1. program was started with arguments, in which case MT4 needs to be restarted
    ' 2. program was started without arguments, in which case the main form is displayed as options
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim aArgs() As String = System.Environment.GetCommandLineArgs()

        If aArgs.Length <> 6 Then

            ' the restart needs five arguments after the executable name, so if the
            ' length is not 6 then load the settings and show the main form
            PopulateUIFromSettings(LoadEmailSettings)

        Else

            ' go through the process of restoring MT4

            Dim iWindowHandle As Integer = Val(aArgs(1)) ' window handle of MT4 terminal
            Dim iMT4Account As Integer = Val(aArgs(2)) ' mt4 account (for logging only)
            Dim vPreRestartDelay As Integer = Val(aArgs(3)) ' seconds to wait before restart
            Dim sMT4Path As String = aArgs(4)  ' path to terminal.exe
            Dim sMT4Options As String = aArgs(5) ' command line options to pass to MT4

            ' Val gives 0 for non-numeric text, so a bad delay argument skips the wait. The delay
            ' is given in seconds: 30 becomes 30000 ms.
            If vPreRestartDelay > 0 Then
                System.Threading.Thread.Sleep(vPreRestartDelay * 1000)
            End If

            ' Restart the specified MT4 instance
            Dim vResult As RestartResults = RestartMT4(iWindowHandle, sMT4Path, sMT4Options)

            ' These defaults survive only if vResult matches no case below, since all four results
            ' are handled.
            Dim sMessageTitle As String = "(Undefined result)"
            Dim sMessageText As String = "(Undefined result)"
            Dim bAttemptEmail As Boolean = True

            Select Case vResult
                Case RestartResults.Done
                    sMessageTitle = "MT4 instance restarted: a/c " & iMT4Account
                    sMessageText = "The MT4 instance for account " & iMT4Account & " was restarted at " & Now() & " local computer time."
                    bAttemptEmail = False ' why tell the admin about a successful reboot?
                Case RestartResults.CantGetWindowOrProcess
                    sMessageTitle = "Unable to restart MT4 instance: a/c " & iMT4Account
                    sMessageText = "Unable to restart the MT4 instance for account " & iMT4Account & " at " & Now & " local computer time. A window handle could not be converted into a process id/handle."
                    sMessageText &= vbCrLf & vbCrLf & "The MT4 instance has not been terminated and should STILL BE RUNNING."
                    bAttemptEmail = True
                Case RestartResults.FailedToRestart
                    sMessageTitle = "CRITICAL: MT4 instance a/c " & iMT4Account & " CLOSED BUT NOT RESTARTED"
                    sMessageText = "THE MT4 INSTANCE FOR A/C " & iMT4Account & " IS NOT RUNNING."
                    sMessageText &= vbCrLf & vbCrLf & "The instance was terminated at " & Now() & " but the subsequent restart failed."
                    bAttemptEmail = True
                Case RestartResults.StillOpen
                    sMessageTitle = "CRITICAL: MT4 instance a/c " & iMT4Account & " MAY NOT BE RUNNING"
                    sMessageText = "THE MT4 INSTANCE FOR A/C " & iMT4Account & " MAY NOT BE RUNNING."
                    sMessageText &= vbCrLf & vbCrLf & "The instance was asked to close but had not exited at " & Now() & ", so no restart was attempted."
                    bAttemptEmail = True
            End Select

            ' try to send an email with the result. if this is success then just 
            ' close the form; otherwise, for a failure, show the InfoForm with the 
            ' failure message; this window will stay open so the 
            ' Administrator can read it.

            If SendMessage(LoadEmailSettings, sMessageTitle, sMessageText) = False Then
                ' bAttemptEmail does not stop the send, even on success. It only decides whether a
                ' failed send falls back to the message window.
                If bAttemptEmail = True Then
                    ShowMessage(sMessageTitle, sMessageText)
                Else
                    ' shutdown the application
                    End
                End If
            Else
                ' shutdown the application
                End
            End If

        End If

    End Sub

    ' after a failed but needing-to-be-recorded restart attempt, need to
    ' inform the administrator (if we can't send an email).
    Private Sub ShowMessage(ByVal Title As String, ByVal Message As String)
        ' Show returns at once, so the message window stays open until the user closes it.
        Dim F As frmMessage = New frmMessage(Title, Message)
        F.Show()
    End Sub

    ' attempt to gracefully close the specified MT4 instance and restart it
    Private Function RestartMT4(ByVal hWnd As Integer, ByVal Path As String, ByVal Options As String) As RestartResults
        ' http://stackoverflow.com/questions/868/killing-a-process-using-c
        ' close mt4 nicely and restart it
        ' http://www.amibroker.com/guide/h_autorestart.html

        ' get the process id of the active MT4 instance
        Dim vPid As Integer = 0
        ' vPid starts at 0, so a handle that names no window leaves it 0 and stops the attempt
        ' before anything is closed.
        GetWindowThreadProcessId(hWnd, vPid)
        If vPid = 0 Then
            Return RestartResults.CantGetWindowOrProcess
        End If

        ' get the process handle (needed for waiting)
        Dim vProcessHandle As Integer
        ' The handle is opened before WM_CLOSE is posted, so the wait below can still watch this
        ' exact process after it exits. SYNCHRONIZE is the only right WaitForSingleObject needs.
        vProcessHandle = OpenProcess(SYNCHRONIZE, 0, vPid)
        If vProcessHandle = 0 Then
            Return RestartResults.CantGetWindowOrProcess
        End If

        ' ask MT4 to shut down
        PostMessage(hWnd, WM_CLOSE, 0, 0)

        ' wait for a maximum of 120 seconds for the shut-down to complete
        Dim vResult As Integer
        ' 120 * 1000 = 120000 ms. Only 0 means the process exited. A timeout or a failed wait both
        ' end as StillOpen and nothing is started.
        vResult = WaitForSingleObject(vProcessHandle, 120 * 1000)
        CloseHandle(vProcessHandle)

        If vResult = 0 Then

            ' success (shut down occurred before timeout)

            Try
                ' A missing terminal.exe throws, and Start can return Nothing. Both are reported
                ' as FailedToRestart.
                If Process.Start(Path & "\terminal.exe", Options) IsNot Nothing Then
                    Return RestartResults.Done
                Else
                    Return RestartResults.FailedToRestart
                End If
            Catch ex As Exception
                Return RestartResults.FailedToRestart
            End Try

        Else

            ' the process did not terminate

            Return RestartResults.StillOpen

        End If

    End Function

    Private Sub btnYahoo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYahoo.Click
        txtSMTPServer.Text = "smtp.mail.yahoo.com"
        txtSMTPUsername.Text = "<youraddress>@yahoo.com"
        txtEmailFromAddress.Text = "<youraddress>@yahoo.com"
        vSMTPPort.Value = 587
        chkSMTPSSL.Checked = False
        MsgBox("Filled in default details for Yahoo mail. You need to fill in your Yahoo email address as the username, and enter your password. The from address for messages must either be your Yahoo address, or an external address which you have confirmed within Yahoo mail.", MsgBoxStyle.Information, "Filled in Yahoo defaults")
    End Sub

    Private Sub btnGMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGMail.Click
        txtSMTPServer.Text = "smtp.gmail.com"
        vSMTPPort.Value = 587
        chkSMTPSSL.Checked = True
        txtSMTPUsername.Text = "<youraddress>@gmail.com"
        txtEmailFromAddress.Text = "<youraddress>@gmail.com"
        MsgBox("Filled in default details for GMail. You need to fill in your GMail email address as the username, and enter your password. The from address for messages must either be your GMail address, or an external address which you have confirmed within GMail.", MsgBoxStyle.Information, "Filled in GMail defaults")
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Username and password are optional, because SendMessage sends without credentials when the
    ''' username is blank. Text is not trimmed here, so spaces pass this check but become blank in
    ''' GetSettingsFromUI.
    ''' </summary>
    Private Function ValidateEmailDetails() As Boolean
        ' check all the mandatory fields
        If txtSMTPServer.Text = "" Then Return False
        If txtEmailFromAddress.Text = "" Then Return False
        If txtEmailToAddress.Text = "" Then Return False
        Return True
    End Function

    ' send a test message
    Private Sub btnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTest.Click
        ' just send a basic message to test detail entry
        If Not ValidateEmailDetails() Then
            MsgBox("Please fill in all the email server details before trying to send a test message.", MsgBoxStyle.Exclamation, "Invalid email details")
        Else
            Dim settings As clsEmailSettings = GetSettingsFromUI()
            ' SendMessage catches every exception, so the cursor is always reset below.
            Cursor.Current = Cursors.WaitCursor
            If SendMessage(settings, "Test message from RestartMT4 at " & Now, "This message is testing the mail-sending settings for RestartMT4") = True Then
                MsgBox("The test message was sent successfully.", MsgBoxStyle.Information, "Message sent")
            Else
                MsgBox("Unable to send the test email: " & glbLastEmailFailure, MsgBoxStyle.Exclamation, "Email failed")
            End If
            Cursor.Current = Cursors.Default
        End If
    End Sub

    ' Create or overwrite the settings file.
    ' This version does not do any merging, so any settings
    ' that are not shown in the UI are not retained.
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        If Not ValidateEmailDetails() Then
            ' A blank server may be saved with partial details, and that disables email. Any other
            ' incomplete form blocks the save.
            If txtSMTPServer.Text <> "" Then
                MsgBox("Please either enter full email details, or leave the server, from-address, and to-address blank to indicate that emails should not be sent.", MsgBoxStyle.Exclamation, "Invalid email details")
                Exit Sub
            End If
        End If

        Try

            Dim oSettings As clsEmailSettings = GetSettingsFromUI()

            ' The file is overwritten each time, and GetStorageDirectory creates the folder first
            ' if needed.
            Using sw As IO.StreamWriter = New IO.StreamWriter(SettingsFileLocation())
                sw.WriteLine("<preferences>") ' we are currently only saving e-mail settings. <preferences> should be common to everything XML stored in the file
                ' Values are passed through XMLify so that LoadEmailSettings can parse the file
                ' again.
                sw.WriteLine(GetEmailSettingsXml(oSettings))
                sw.WriteLine("</preferences>")
            End Using

            MsgBox("Your email settings have been saved.", MsgBoxStyle.Information, "Saved settings")

            Me.Close()

        Catch ex As Exception
            MsgBox("An error occurred while trying to save your email settings:" & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Error")
            Me.Close()
        End Try

    End Sub

    Function GetSettingsFromUI() As clsEmailSettings
        Dim R As New clsEmailSettings
        R.SMTPServer = Trim(txtSMTPServer.Text)
        R.SMTPPort = vSMTPPort.Value
        R.Username = Trim(txtSMTPUsername.Text)
        ' Trimming drops leading and trailing spaces from the password too.
        R.Password = Trim(txtSMTPPassword.Text)
        R.UseSSL = chkSMTPSSL.Checked
        R.FromAddress = Trim(txtEmailFromAddress.Text)
        R.ToAddresses = Trim(txtEmailToAddress.Text)
        Return R
    End Function

    Private Sub PopulateUIFromSettings(ByVal E As clsEmailSettings)
        txtSMTPServer.Text = E.SMTPServer
        Try
            ' A stored port outside the control's range of 1 to 65535 throws here. The control
            ' then keeps its current value, which is 25 from the designer.
            vSMTPPort.Value = E.SMTPPort
        Catch ex As Exception
            ' ignore
        End Try
        txtSMTPUsername.Text = E.Username
        txtSMTPPassword.Text = E.Password
        chkSMTPSSL.Checked = E.UseSSL
        txtEmailFromAddress.Text = E.FromAddress
        txtEmailToAddress.Text = E.ToAddresses
    End Sub

    Private Function LoadEmailSettings() As clsEmailSettings
        ' see if there's a preferences file...
        Dim settings As New clsEmailSettings()
        Try
            Dim xmlDoc As XmlDocument = New XmlDocument()
            ' With no resolver, the document loads no external DTDs or entities.
            xmlDoc.XmlResolver = Nothing
            ' A missing or malformed file throws, and the defaults are returned.
            xmlDoc.Load(SettingsFileLocation())
            ' Fields are read in order. If one conversion throws, the fields read before it are
            ' kept and the later ones stay at their defaults.
            If Not xmlDoc.SelectSingleNode("/preferences/email/smtpserver") Is Nothing Then settings.SMTPServer = xmlDoc.SelectSingleNode("/preferences/email/smtpserver").InnerText
            If Not xmlDoc.SelectSingleNode("/preferences/email/smtpport") Is Nothing Then settings.SMTPPort = xmlDoc.SelectSingleNode("/preferences/email/smtpport").InnerText
            If Not xmlDoc.SelectSingleNode("/preferences/email/username") Is Nothing Then settings.Username = xmlDoc.SelectSingleNode("/preferences/email/username").InnerText
            ' This key must match the one used by Encrypt in GetEmailSettingsXml, the application
            ' title, or saved passwords cannot be read back.
            If Not xmlDoc.SelectSingleNode("/preferences/email/password") Is Nothing Then settings.Password = clsMisc.Decrypt(xmlDoc.SelectSingleNode("/preferences/email/password").InnerText, My.Application.Info.Title)
            ' Val turns the stored 1 into True. Any nonzero number also reads as True, and text
            ' that is not numeric reads as False.
            If Not xmlDoc.SelectSingleNode("/preferences/email/usessl") Is Nothing Then settings.UseSSL = Val(xmlDoc.SelectSingleNode("/preferences/email/usessl").InnerText)
            If Not xmlDoc.SelectSingleNode("/preferences/email/fromaddress") Is Nothing Then settings.FromAddress = xmlDoc.SelectSingleNode("/preferences/email/fromaddress").InnerText
            If Not xmlDoc.SelectSingleNode("/preferences/email/toaddresses") Is Nothing Then settings.ToAddresses = xmlDoc.SelectSingleNode("/preferences/email/toaddresses").InnerText
        Catch ex As Exception
            ' ignore -- use default settings
        End Try
        Return settings
    End Function

    ''' <summary>
    ''' Element names must match the XPaths in LoadEmailSettings.
    ''' </summary>
    Function GetEmailSettingsXml(ByVal E As clsEmailSettings) As String
        Dim sb As StringBuilder = New StringBuilder
        sb.Append("<email>")
        sb.Append("<smtpserver>" & clsMisc.XMLify(E.SMTPServer) & "</smtpserver>")
        ' The port is numeric, so it is written without escaping.
        sb.Append("<smtpport>" & E.SMTPPort & "</smtpport>")
        sb.Append("<username>" & clsMisc.XMLify(E.Username) & "</username>")
        sb.Append("<password>" & clsMisc.XMLify(clsMisc.Encrypt(E.Password, My.Application.Info.Title)) & "</password>")
        ' usessl is written as 1 or 0 to match the Val read in LoadEmailSettings.
        sb.Append("<usessl>" & IIf(E.UseSSL = True, 1, 0) & "</usessl>")
        sb.Append("<fromaddress>" & clsMisc.XMLify(E.FromAddress) & "</fromaddress>")
        sb.Append("<toaddresses>" & clsMisc.XMLify(E.ToAddresses) & "</toaddresses>")
        sb.Append("</email>")
        Return sb.ToString
    End Function

    ' Get the data storage directory. Create it if it does not exist
    Private Function GetStorageDirectory() As String
        ' CommonApplicationData is shared by all users, so every account reads the same settings
        ' file.
        Dim sDir As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\MT4Restart"
        If IO.Directory.Exists(sDir) = False Then
            System.IO.Directory.CreateDirectory(sDir)
        End If
        Return sDir
    End Function

    ' path of the preferences file
    Private Function SettingsFileLocation() As String
        Return GetStorageDirectory() & "\settings.xml"
    End Function

    ''' <summary>
    ''' This never throws. Any failure returns False and leaves its message in glbLastEmailFailure.
    ''' </summary>
    Private Function SendMessage(ByVal Settings As clsEmailSettings, ByVal Title As String, ByVal Message As String) As Boolean
        ' returns true if sent, false otherwise. detail of failure is in glbLastEmailFailure
        Dim bSuccess As Boolean = False

        ' try to send an email
        Try

            Dim m As Net.Mail.MailMessage = New Net.Mail.MailMessage
            With m
                ' replace any semicolons with commas and split the list by commas
                Dim aTo() As String = Split(Replace(Settings.ToAddresses, ";", ","), ",")
                .From = New Net.Mail.MailAddress(Settings.FromAddress)
                For Each sAddress As String In aTo
                    If Trim(sAddress) <> "" Then .To.Add(New Net.Mail.MailAddress(Trim(sAddress)))
                Next
                .Subject = Title
                .Body = Message
                .Priority = Net.Mail.MailPriority.High
            End With

            Dim c As System.Net.Mail.SmtpClient

            c = New Net.Mail.SmtpClient(Settings.SMTPServer, Settings.SMTPPort)
            ' With a blank username the message is sent without authentication.
            If Settings.Username <> "" Then
                ' username/password
                c.Credentials = New System.Net.NetworkCredential(Settings.Username, Settings.Password, "")
            End If

            ' SmtpClient uses STARTTLS on the given port when EnableSsl is set.
            c.EnableSsl = Settings.UseSSL

            c.Send(m)
            c.Dispose()
            m.Dispose()
            c = Nothing

            bSuccess = True

        Catch ex As Exception
            glbLastEmailFailure = ex.Message
        End Try

        Return bSuccess

    End Function

End Class
