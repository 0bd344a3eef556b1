Imports System.IO
Imports System.Security.Principal

''' <summary>
''' The program's globals and what Form_Main calls beside its own code: settings, log, messages,
''' autostart, and the update server (update check, stats, program-file check, registration check).
''' </summary>
Module Module_PRG

    Public PRG_Loading As Boolean = False
    Public PRG_Loaded As Boolean = False
    Public PRG_Exit As Boolean = False
    Public PRG_AdminRights As Boolean = False
    Public PRG_Name As String = "My Flash Drive LED"
    Public PRG_Title As String = PRG_Name
    Public PRG_Version As String = ""
    Public PRG_Exe As String = ""
    Public PRG_Path As String = ""
    Public PRG_Log As String = ""
    Public PRG_Server As String = ""
    Public DEBUG_DEV As Boolean = False

    Public GLB_Timer_CK_count As Integer = 0
    Public GLB_Timer_CK_onlyStats As Boolean = False

    Public PRG_Donate As Boolean = False
    Public PRG_Donate_Days As Integer = 0
    ''' <summary>
    ''' "" not checked yet, "E" the check failed, "R" registered, "N" not registered.
    ''' </summary>
    Public PRG_Donate_Last_State As String = ""

    Const AUTOSTART_KEY As String = "Software\Microsoft\Windows\CurrentVersion\Run"

    Sub Init_PRG_Data(ByVal my_ExePath As String)
        PRG_Name = "My Flash Drive LED"
        PRG_Version = New ApplicationServices.AssemblyInfo(GetType(Module_PRG).Assembly).Version.ToString
        PRG_Title = PRG_Name & " " & PRG_Version
        PRG_Exe = my_ExePath
        PRG_Path = Path.GetDirectoryName(my_ExePath)
        PRG_Log = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), PRG_Name, PRG_Name & ".log")
        Directory.CreateDirectory(Path.GetDirectoryName(PRG_Log))
        PRG_Server = Configuration.ConfigurationManager.AppSettings("UpdateServer")
    End Sub

    Sub Admin_Rights_Check()
        PRG_AdminRights = New WindowsPrincipal(WindowsIdentity.GetCurrent()).IsInRole(WindowsBuiltInRole.Administrator)

        If PRG_AdminRights = False Then
            my_MsgBox(PRG_Name & " reads the disk performance counters, which needs administrator rights." & vbNewLine & vbNewLine & _
                      "Please start it as administrator. The program will close.", MessageBoxIcon.Error, False)
        End If
    End Sub

    ''' <summary>
    ''' One store for all settings, kept for the user. The section and flags of the callers' form
    ''' choose nothing.
    ''' </summary>
    Function Config_Read(ByVal my_Name As String, ByVal my_Default As String, ByVal my_Flag As Boolean) As String
        Return GetSetting(PRG_Name, "Settings", my_Name, my_Default)
    End Function

    Sub Config_Save(ByVal my_Name As String, ByVal my_Value As String, ByVal my_Section As String, ByVal my_Flag1 As Boolean, ByVal my_Flag2 As Boolean)
        SaveSetting(PRG_Name, "Settings", my_Name, my_Value)
    End Sub

    Sub Update_LOG(ByVal my_Text As String, ByVal my_Flag1 As Boolean, ByVal my_Title As String, ByVal my_Flag2 As Boolean)
        File.AppendAllText(PRG_Log, Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & my_Text & vbNewLine)
    End Sub

    Sub my_MsgBox(ByVal my_Text As String, ByVal my_Icon As MessageBoxIcon, ByVal my_Flag As Boolean)
        MessageBox.Show(my_Text, PRG_Name, MessageBoxButtons.OK, my_Icon)
    End Sub

    Sub Hide_Form(ByVal my_Form As Form)
        my_Form.ShowInTaskbar = False
        my_Form.StartPosition = FormStartPosition.Manual
        my_Form.Location = New Point(-32000, -32000)
        ' Runs when the message loop takes it up: after DoEvents, or after the framework shows the
        ' form when Load ends.
        my_Form.BeginInvoke(New MethodInvoker(AddressOf my_Form.Hide))
    End Sub

    Sub AutoStartup_Verify(ByVal my_MenuItem As ToolStripMenuItem)
        Using my_Key = My.Computer.Registry.CurrentUser.CreateSubKey(AUTOSTART_KEY)
            my_MenuItem.Checked = my_Key.GetValue(PRG_Name) IsNot Nothing
        End Using
    End Sub

    Sub AutoStartup_AddRemove(ByVal my_MenuItem As ToolStripMenuItem)
        Using my_Key = My.Computer.Registry.CurrentUser.CreateSubKey(AUTOSTART_KEY)
            If my_Key.GetValue(PRG_Name) Is Nothing Then
                my_Key.SetValue(PRG_Name, """" & PRG_Exe & """")
            Else
                my_Key.DeleteValue(PRG_Name)
            End If
        End Using
        AutoStartup_Verify(my_MenuItem)
    End Sub

    ''' <summary>
    ''' Asks the update server for the text at an address under it.
    ''' </summary>
    Private Function WEB_Get(ByVal my_Address As String) As String
        Using my_Client As New Net.WebClient
            Return my_Client.DownloadString(PRG_Server & my_Address).Trim
        End Using
    End Function

    ''' <summary>
    ''' Timer_Update's ticks check for an update, then send the stats.
    ''' </summary>
    Sub PRG_CheckUpdates(ByVal my_OnlyStats As Boolean)
        GLB_Timer_CK_count = 0
        GLB_Timer_CK_onlyStats = my_OnlyStats
        Form_Main.Timer_Update.Enabled = True
    End Sub

    ''' <summary>
    ''' True when the server answered. A newer version is always told; when not silent, so are no
    ''' newer version and an unreachable server.
    ''' </summary>
    Function WEB_CheckUpdate(ByVal my_Silent As Boolean, ByVal my_NotifyIcon As NotifyIcon) As Boolean
        Dim my_Latest As Version

        Try
            my_Latest = New Version(WEB_Get("version"))
        Catch ex As Exception
            Update_LOG("ERROR [WEB_CheckUpdate] [" & ex.Message & "]", False, "", False)
            If my_Silent = False Then
                WEB_Tell("The update server can't be reached. Please try again later.", True, my_NotifyIcon)
            End If
            Return False
        End Try

        If my_Latest > New Version(PRG_Version) Then
            WEB_Tell("Version " & my_Latest.ToString & " is available." & vbNewLine & _
                     "Download it from " & PRG_Server & "download", False, my_NotifyIcon)
        ElseIf my_Silent = False Then
            WEB_Tell("There is no newer version: " & PRG_Version & " is the latest.", False, my_NotifyIcon)
        End If
        Return True
    End Function

    ''' <summary>
    ''' A balloon on the NotifyIcon given, else a message box.
    ''' </summary>
    Private Sub WEB_Tell(ByVal my_Text As String, ByVal my_Warning As Boolean, ByVal my_NotifyIcon As NotifyIcon)
        If my_NotifyIcon Is Nothing Then
            my_MsgBox(my_Text, If(my_Warning, MessageBoxIcon.Warning, MessageBoxIcon.Information), False)
        Else
            my_NotifyIcon.BalloonTipTitle = PRG_Name
            my_NotifyIcon.BalloonTipIcon = If(my_Warning, ToolTipIcon.Warning, ToolTipIcon.Info)
            my_NotifyIcon.BalloonTipText = my_Text
            my_NotifyIcon.ShowBalloonTip(5000)
        End If
    End Sub

    Function WEB_Generate_Stats_URL() As String
        Return PRG_Server & "stats?name=" & Uri.EscapeDataString(PRG_Name) & _
               "&version=" & Uri.EscapeDataString(PRG_Version) & _
               "&registered=" & Uri.EscapeDataString(PRG_Donate.ToString)
    End Function

    ''' <summary>
    ''' The running exe's MD5 against the one the server publishes; a mismatch warns and ends the
    ''' program through Timer_Close.
    ''' </summary>
    Sub WEB_Verify_MD5_EXE()
        Dim my_Published As String
        Dim my_Local As String

        Try
            my_Published = WEB_Get("md5")
        Catch ex As Exception
            Update_LOG("ERROR [WEB_Verify_MD5_EXE] [" & ex.Message & "]", False, "", False)
            Exit Sub
        End Try

        Using my_MD5 = Security.Cryptography.MD5.Create(), my_File = File.OpenRead(PRG_Exe)
            my_Local = BitConverter.ToString(my_MD5.ComputeHash(my_File)).Replace("-", "")
        End Using

        If String.Compare(my_Local, my_Published, True) <> 0 Then
            Form_Main.Timer_Close.Enabled = True
            my_MsgBox("The program file is damaged or has been altered: it differs from the published release." & vbNewLine & vbNewLine & _
                      "Please download it again from " & PRG_Server & "download" & vbNewLine & vbNewLine & _
                      "The program will close in 10 seconds.", MessageBoxIcon.Error, False)
        End If
    End Sub

    ''' <summary>
    ''' Asks the update server whether the saved registration code is registered, sending the days
    ''' given with it.
    ''' </summary>
    Sub Donate_Check(ByVal my_Days As Integer)
        Try
            Select Case WEB_Get("register?code=" & Uri.EscapeDataString(Config_Read("Donate_Code", "", True)) & "&days=" & my_Days)
                Case "registered"
                    PRG_Donate_Last_State = "R"
                Case "not registered"
                    PRG_Donate_Last_State = "N"
                Case Else
                    PRG_Donate_Last_State = "E"
            End Select
        Catch ex As Exception
            Update_LOG("ERROR [Donate_Check] [" & ex.Message & "]", False, "", False)
            PRG_Donate_Last_State = "E"
        End Try

        PRG_Donate = (PRG_Donate_Last_State = "R")
        PRG_Title = PRG_Name & " " & PRG_Version & If(PRG_Donate, " (registered)", "")
    End Sub

End Module
