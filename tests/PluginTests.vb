Imports System.Globalization
Imports System.IO
Imports System.Threading

''' <summary>What the plug-in does in the host: its buttons, logon, and the INI file and key file it reads there.</summary>
Public Class PluginTests

    ''' <summary>
    ''' The PlugIns folder beside the running executable, where the plug-in reads its INI and key
    ''' files at logon.
    ''' </summary>
    Private Shared ReadOnly PlugIns As String = Path.Combine(Application.StartupPath, "PlugIns")

    Private Shared Function Captions(ByVal H As TestHost) As String()
        ' Leaves out the first item of each bar and collects the captions of the rest. The six
        ' captions below come in pairs, one pair per record kind.
        Return H.App.ToolBars.Values.SelectMany(Function(Bar) Bar.Items.Cast(Of ToolStripItem).Skip(1).Select(Function(B) B.Text)).ToArray
    End Function

    <Fact>
    Public Sub Buttons_ShowAfterLogonAndViewChange_AndGoAtLogoff()
        Using H As New TestHost
            Assert.Equal({"Accessormanager group", "Accessormanager group", "Accessormanager company", "Accessormanager company",
                          "Accessormanager contact", "Accessormanager contact"}, Captions(H))
            ' A further view change adds no duplicate buttons.
            H.App.ChangeView()
            Assert.Equal(6, Captions(H).Length)
            ' Logoff removes every button the plug-in added.
            H.App.Logoff()
            Assert.Empty(Captions(H))
        End Using
    End Sub

    <Fact>
    Public Sub Buttons_AreGermanUnderGermanUI_AndBefore9ForContactsOnly()
        Dim Culture As CultureInfo = Thread.CurrentThread.CurrentUICulture
        ' The culture is set before the host is built, because the buttons are created at logon.
        Thread.CurrentThread.CurrentUICulture = New CultureInfo("de-DE")
        Try
            ' Host version 8 gets only the contact buttons.
            Using H As New TestHost(Version:=8)
                Assert.Equal({"Zugangsverwalter Kontakt", "Zugangsverwalter Kontakt"}, Captions(H))
            End Using
        Finally
            Thread.CurrentThread.CurrentUICulture = Culture
        End Try
    End Sub

    <Fact>
    Public Sub Logon_LeavesAnUnlicensedKeyValid_AndAClickWithAnInvalidKeyWarnsFirst()
        Directory.CreateDirectory(PlugIns)
        ' The key is written before the host is built, so that logon reads it. It differs from the
        ' LicenserTests key only in its last group.
        File.WriteAllText(Path.Combine(PlugIns, ActManager.KeyFileName), LicenserTests.KeyFile("", "ABCD-0C02-625A-1388"))
        Try
            Using H As New TestHost(Version:=20)
                ' The host is version 20 while the key's major version is 5, yet logon still
                ' leaves KeyNotValid false.
                Assert.Equal(5, H.Plugin.AM.gLicenser.KeyData.VersionMajor)
                Assert.False(H.Plugin.AM.gLicenser.KeyNotValid)

                ' The flag is forced so that the click path can be checked: one box captioned
                ' "AccessorManager" is shown and closed, and the dialog still opens afterwards.
                H.Plugin.AM.gLicenser.KeyNotValid = True
                H.Click("ContactListToolBar", "AccessorManager_ContactList")
                Assert.Equal({"AccessorManager"}, H.Messages)
                Assert.NotNull(H.Dialog)
            End Using
        Finally
            File.Delete(Path.Combine(PlugIns, ActManager.KeyFileName))
        End Try
    End Sub

    <Fact>
    Public Sub Logon_ReadsTheIniFile()
        Directory.CreateDirectory(PlugIns)
        ' ScanInterval holds a value that is not a number.
        File.WriteAllText(Path.Combine(PlugIns, "ActeMailConnect.ini"),
            "[General]" & vbLf & "ActMailFieldName=TBL_CONTACT.EMAIL" & vbLf & "AttachedMailsFolder=Mails" & vbLf & "TempMailsFolder=D:\Temp" & vbLf & "ScanInterval=abc" & vbLf)
        Try
            Using H As New TestHost
                Dim C As Config = H.Plugin.AM.Config
                Assert.Equal("TBL_CONTACT.EMAIL", C.ActMailFieldName)
                ' A relative folder goes under the Plugins folder with a trailing backslash. An
                ' absolute folder only gains the backslash.
                Assert.Equal(Application.StartupPath & "\Plugins\Mails\", C.AttachedMailsFolder)
                Assert.Equal("D:\Temp\", C.TempMailsFolder)
                ' An unreadable interval gives 1, unlike the default of 2 when the file is
                ' missing.
                Assert.Equal(1, C.ScanInterval)

                C.ActMailFieldName = "TBL_CONTACT.HOME_EMAIL"
                C.AttachedMailsFolder = "C:\Attached\"
                C.ScanInterval = 7
                ' Writing and then reading back gives the new values, and the interval reads back
                ' as "7".
                C.WriteConfig()
                C.ReadConfig()
                Assert.Equal({"TBL_CONTACT.HOME_EMAIL", "C:\Attached\", "D:\Temp\", "7"}, {C.ActMailFieldName, C.AttachedMailsFolder, C.TempMailsFolder, CStr(C.ScanInterval)})
            End Using
        Finally
            File.Delete(Path.Combine(PlugIns, "ActeMailConnect.ini"))
        End Try
    End Sub

    <Fact>
    Public Sub Logon_WithoutIniFile_TakesTheDefaults()
        Using H As New TestHost
            Dim C As Config = H.Plugin.AM.Config
            Assert.Equal("TBL_CONTACT.BUSINESS_EMAIL", C.ActMailFieldName)
            Assert.Equal(Application.StartupPath & "\Plugins\TempMails\", C.TempMailsFolder)
            Assert.Equal(2, C.ScanInterval)
        End Using
    End Sub

    <Fact>
    Public Sub IniWriteString_ThenIniReadString_OnANamedFile()
        Dim Ini As String = Path.GetTempFileName
        Try
            Using H As New TestHost
                Dim C As Config = H.Plugin.AM.Config
                ' A non-zero result means the write succeeded.
                Assert.NotEqual(0, C.IniWriteString("Mail", "Server", "mail.example.org", Ini))
                Assert.Equal("mail.example.org", C.IniReadString("Mail", "Server", "none", 255, Ini))
                ' A buffer size of 5 returns only four characters.
                Assert.Equal("mail", C.IniReadString("Mail", "Server", "none", 5, Ini))
                ' A key that is not there returns the given default.
                Assert.Equal("none", C.IniReadString("Mail", "Port", "none", 255, Ini))
            End Using
        Finally
            File.Delete(Ini)
        End Try
    End Sub

End Class
