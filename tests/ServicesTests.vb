Imports Microsoft.Win32

''' <summary>
''' Autostart, the update server's checks, donate and register, about.
''' </summary>
Public Class ServicesTests

    ''' <summary>
    ''' The assembly holding Form_Main; the tests expect its version to equal PRG_Version and its
    ''' MD5 to differ from the running executable's.
    ''' </summary>
    ReadOnly Program As String = GetType(Form_Main).Assembly.Location

    <Fact>
    Public Sub Autostart_AddsAndRemovesTheRunValueAndShowsItAtStart()
        Const RUN As String = "HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Run"
        Drives()
        ' Starts from no Run value; the False argument avoids an exception when the value is
        ' already missing.
        Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Run").DeleteValue(PRG_Name, False)
        WithMain(Sub(f)
                     Assert.False(f.ToolStripMenuItem_Autostart.Checked)
                     f.ToolStripMenuItem_Autostart.PerformClick()
                     Assert.True(f.ToolStripMenuItem_Autostart.Checked)
                     ' The value written is the executable path in double quotes.
                     Assert.Equal("""" & PRG_Exe & """", Registry.GetValue(RUN, PRG_Name, Nothing))
                 End Sub)
        ' A new form must read the Run value back as checked; the second click removes it.
        WithMain(Sub(f)
                     Assert.True(f.ToolStripMenuItem_Autostart.Checked)
                     f.ToolStripMenuItem_Autostart.PerformClick()
                     Assert.False(f.ToolStripMenuItem_Autostart.Checked)
                     Assert.Null(Registry.GetValue(RUN, PRG_Name, Nothing))
                 End Sub)
    End Sub

    <Fact>
    Public Sub CheckForUpdates_TellsOfNoNewerVersionANewerOneOrAnUnreachableServer()
        Drives()
        WithMain(Sub(f)
                     ' No server is running yet, so the manual check must report it unreachable,
                     ' as a balloon because the tray icon is passed.
                     f.ToolStripMenuItem_CKUPD.PerformClick()
                     Assert.Contains("can't be reached", f.Systray_FDLED.BalloonTipText)
                     ' An empty version makes the server publish Program's own version, equal to
                     ' PRG_Version, so nothing is newer.
                     WithServer(Program, "", Sub() f.ToolStripMenuItem_CKUPD.PerformClick())
                     Assert.Contains("no newer version", f.Systray_FDLED.BalloonTipText)
                     ' 99.0 is compared as a Version and is greater than the running version.
                     WithServer(Program, "99.0", Sub() f.ToolStripMenuItem_CKUPD.PerformClick())
                     Assert.Contains("Version 99.0 is available", f.Systray_FDLED.BalloonTipText)
                     ' Every result went to the balloon, so no message box was answered.
                     Assert.Empty(Dialogs)
                 End Sub)
    End Sub

    <Fact>
    Public Sub BackgroundCheck_RetriesSilentlyThenSendsStatsRechecksRegistrationAndStops()
        Drives()
        WithMain(Sub(f)
                     ' The registration check at load had no server to ask, which left state E.
                     Assert.Equal("E", PRG_Donate_Last_State)
                     ' Without a server the update check fails; the stats-only flag stays off and
                     ' the timer stays on to retry.
                     Tick(f.Timer_Update)
                     Assert.False(GLB_Timer_CK_onlyStats)
                     Assert.True(f.Timer_Update.Enabled)
                     WithServer(Program, "", Sub()
                                                 ' With the server up, ticks until the timer stops
                                                 ' itself, at most ten times.
                                                 For i = 1 To 10
                                                     If f.Timer_Update.Enabled Then Tick(f.Timer_Update)
                                                 Next
                                             End Sub)
                     ' The flag and the stopped timer show that the update check passed, the stats
                     ' step ran and the loop ended; the registration recheck got "not registered".
                     Assert.True(GLB_Timer_CK_onlyStats)
                     Assert.False(f.Timer_Update.Enabled)
                     Assert.Equal("N", PRG_Donate_Last_State)
                     ' Spaces in the name are escaped as %20, and registered is False because the
                     ' last check gave N.
                     Assert.Equal("http://127.0.0.1:18765/stats?name=My%20Flash%20Drive%20LED&version=" & PRG_Version & "&registered=False", WEB_Generate_Stats_URL())
                     Assert.Empty(Dialogs)
                 End Sub)
    End Sub

    <Fact>
    Public Sub ProgramFileCheck_WarnsAndArmsTimerCloseOnlyWhenTheMD5Differs()
        Drives()
        ' Form_Main loads while the server publishes Program, whose MD5 differs from PRG_Exe's, so
        ' exactly one warning and a 10-second Timer_Close are expected.
        WithServer(Program, "", Sub() WithMain(Sub(f)
                                                   Assert.Contains("damaged or has been altered", Dialogs.Single)
                                                   Assert.True(f.Timer_Close.Enabled)
                                                   Assert.Equal(10000, f.Timer_Close.Interval)
                                               End Sub))
        ' Publishing the running executable itself makes the hashes equal, so there is no dialog
        ' and no close.
        WithServer(Application.ExecutablePath, "", Sub() WithMain(Sub(f)
                                                                      Assert.Empty(Dialogs)
                                                                      Assert.False(f.Timer_Close.Enabled)
                                                                  End Sub))
    End Sub

    <Fact>
    Public Sub Donate_OpensTheFormAndNoCodePassesTheCheck()
        Drives()
        WithMain(Sub(f)
                     f.ToolStripMenuItem_Donate.PerformClick()
                     Dim my_Donate = My.MyProject.Forms.Form_Donate
                     Assert.True(my_Donate.Visible)

                     ' Cleared so the test can tell that a blank code skips the server check.
                     PRG_Donate_Last_State = ""
                     my_Donate.Button_Register.PerformClick()
                     Assert.Contains("enter your registration code", Dialogs.Last)
                     Assert.Equal("", PRG_Donate_Last_State)

                     ' A code but no server: the check fails, and the form reports the server as
                     ' unreachable.
                     my_Donate.TextBox_Code.Text = "ABC-123"
                     my_Donate.Button_Register.PerformClick()
                     Assert.Contains("can't be reached", Dialogs.Last)
                     Assert.Equal("E", PRG_Donate_Last_State)

                     ' The server answers "not registered" for every code; the code stays saved
                     ' and the tray title gets no registered suffix.
                     WithServer(Program, "", Sub() my_Donate.Button_Register.PerformClick())
                     Assert.Contains("not registered", Dialogs.Last)
                     Assert.Equal("N", PRG_Donate_Last_State)
                     Assert.False(PRG_Donate)
                     Assert.Equal("ABC-123", GetSetting(PRG_Name, "Settings", "Donate_Code"))
                     Assert.Equal(PRG_Name & " " & PRG_Version, f.Systray_FDLED.Text)
                     my_Donate.Close()
                 End Sub)
    End Sub

    <Fact>
    Public Sub About_ShowsTitleVersionAndCopyrightAndOKClosesIt()
        Drives()
        WithMain(Sub(f)
                     f.ToolStripMenuItem_About.PerformClick()
                     Dim my_About = My.MyProject.Forms.Form_About
                     Assert.Equal(PRG_Title, my_About.Label_Title.Text)
                     Assert.Equal("Version " & GetType(Form_Main).Assembly.GetName.Version.ToString, my_About.Label_Version.Text)
                     Assert.StartsWith("Copyright ©", my_About.Label_Copyright.Text)
                     my_About.Button_OK.PerformClick()
                     Assert.True(my_About.IsDisposed)
                 End Sub)
    End Sub

End Class
