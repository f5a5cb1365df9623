' settings.xml as Form1 saves it, for the tests of both modes
Module Settings

    Public ReadOnly SettingsFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\MT4Restart"
    Public ReadOnly SettingsFile As String = SettingsFolder & "\settings.xml"

    Public Sub WriteSettings(ByVal E As clsEmailSettings)
        IO.Directory.CreateDirectory(SettingsFolder)
        Using F As New Form1
            IO.File.WriteAllText(SettingsFile, "<preferences>" & F.GetEmailSettingsXml(E) & "</preferences>")
        End Using
    End Sub

End Module
