' Runs a hidden form whose notification-area icon works as an activity LED for removable drives.
' initDrives lists the drives, rebuilds the flash-drive submenu, and fills PRV_PCounter with one
' read and one write "LogicalDisk" performance counter for each ready removable drive.
' Timer_LED_Tick samples those counters and shows one of four icons held in FD_Icons.
' Timer_Rescan_Tick calls initDrives again and again; the HDD_ fields carry state between calls,
' so a full rebuild happens only when the drive count, readiness or probe results change.
' Form_Main_Load must complete the first initDrives(True) before it enables the LED and rescan
' timers, and HDD_Rescan pauses the LED while a rebuild runs.
Imports System.IO

Public Class Form_Main

    ''' <summary>
    ''' Indexed by 1 + read flag (2) + write flag (4): slot 1 is idle, 3 is read only, 5 is write
    ''' only and 7 is read and write; the other slots are never assigned.
    ''' </summary>
    Dim FD_Icons(8) As Icon
    Dim HDD_Rescan As Boolean = False
    ''' <summary>
    ''' Drive count at the last rebuild. No drive list has a count of -1, so the first call to
    ''' initDrives always rebuilds.
    ''' </summary>
    Dim HDD_RescanLength As Integer = -1
    ''' <summary>
    ''' Counts failed rebuilds while PRG_Loading is True; initDrives gives up after the seventh.
    ''' </summary>
    Dim HDD_RescanErrors As Integer = 0
    ''' <summary>
    ''' Set after a failed rebuild, so the next initDrives call runs as forced; that call clears it.
    ''' </summary>
    Dim HDD_RescanForce As Boolean = False
    ''' <summary>
    ''' Number of initDrives calls since the last rebuild: 0 right after one, capped at 2. While it
    ''' is 0 or 1, initDrives also probes the drive names.
    ''' </summary>
    Dim HDD_LastRescan As Integer
    ''' <summary>
    ''' Concatenated names of removable drives whose counter probe succeeded, for example "E:\F:\";
    ''' any change forces a rebuild.
    ''' </summary>
    Dim HDD_LastNames As String = ""
    ''' <summary>
    ''' Name plus IsReady for each removable drive except A:, for example "E:\True|F:\False|"; any
    ''' change forces a rebuild.
    ''' </summary>
    Dim HDD_LastReadyStatus As String = ""
    Dim HDD_ToolTip As New ToolTip
    Dim HDD_ToolTip_Show As Boolean = False
    Dim HDD_ToolTip_Object

    Dim PRV_Timer_CKUPD As Integer = 0
    ''' <summary>
    ''' One entry per monitored drive, rebuilt by initDrives and read by Timer_LED_Tick. After a
    ''' rebuild that found no usable drive, it holds a single entry whose counters are Nothing.
    ''' </summary>
    Dim PRV_PCounter() As str_Counter

    Private Sub Form_Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim my_FD_LED_Color_Read As String
        Dim my_FD_LED_Color_Write As String

        Dim i As Integer
        Dim flagReadFound As Boolean
        Dim flagWriteFound As Boolean

        Try
            ' PRG_Loading stays True until the end of loading, so initDrives retries instead of
            ' closing on ordinary counter errors during startup.
            PRG_Loading = True
            Init_PRG_Data(Application.ExecutablePath)
            Admin_Rights_Check()

            ' Without admin rights nothing else is set up; PRG_Exit makes the method end with
            ' Application.Exit.
            If PRG_AdminRights = False Then
                PRG_Exit = True
            Else

                ' Colour names are ImageList_FDLED keys. An empty or unknown saved value falls
                ' back to Green for read and Red for write.
                my_FD_LED_Color_Read = Config_Read("LED_Color_Read", "", True)
                my_FD_LED_Color_Write = Config_Read("LED_Color_Write", "", True)

                'SET DEFAULT COLOR FOR LED
                If my_FD_LED_Color_Read = "" Then
                    my_FD_LED_Color_Read = "Green"
                End If
                If my_FD_LED_Color_Write = "" Then
                    my_FD_LED_Color_Write = "Red"
                End If

                'CHECK IF COLOR EXIST
                flagReadFound = False
                flagWriteFound = False
                ' The comparison ignores case through ToUpper, so a saved "green" matches a key
                ' "Green".
                For i = 0 To ImageList_FDLED.Images.Count - 1
                    If ImageList_FDLED.Images.Keys(i).ToUpper = my_FD_LED_Color_Read.ToUpper Then
                        flagReadFound = True
                    End If
                    If ImageList_FDLED.Images.Keys(i).ToUpper = my_FD_LED_Color_Write.ToUpper Then
                        flagWriteFound = True
                    End If
                Next i

                If flagReadFound = False Then
                    my_FD_LED_Color_Read = "Green"
                End If
                If flagWriteFound = False Then
                    my_FD_LED_Color_Write = "Red"
                End If

                'SHOW SUBMENU FOR DEVICE-LEDS (READ)
                Dim flagRead As Boolean
                Dim LEDbmp As Bitmap
                Dim M_DevLED As ToolStripMenuItem
                ' Adds one menu item per LED image and checks the item whose key matches the read
                ' colour. That match also stores the idle icon in slot 1 and the read icon in slot
                ' 3. Each item's Tag holds the key that the click handler looks up.
                For i = 0 To ImageList_FDLED.Images.Count - 1

                    flagRead = False
                    M_DevLED = New ToolStripMenuItem

                    If ImageList_FDLED.Images.Keys(i).ToUpper = my_FD_LED_Color_Read.ToUpper Then
                        LEDbmp = ImageList_FDLED.Images.Item(i)
                        flagRead = True

                        FD_Icons(1) = Me.Systray_FDLED_IDLE.Icon
                        FD_Icons(3) = Icon.FromHandle(LEDbmp.GetHicon)
                    End If

                    M_DevLED.Text = ImageList_FDLED.Images.Keys(i)
                    M_DevLED.Tag = ImageList_FDLED.Images.Keys(i)
                    M_DevLED.Image = ImageList_FDLED.Images.Item(i)
                    M_DevLED.ImageAlign = ContentAlignment.MiddleLeft
                    M_DevLED.Checked = flagRead
                    Me.ToolStripMenuItem_FD_LED_Color_Read.DropDownItems.Add(M_DevLED)
                    AddHandler M_DevLED.Click, AddressOf ToolStripMenuItem_FD_LED_Color_Read_Click
                Next

                'SHOW SUBMENU FOR DEVICE-LEDS (WRITE)
                Dim flagWrite As Boolean
                Dim M_DevLED_Write As ToolStripMenuItem
                ' The write colour fills both slot 5 (write only) and slot 7 (read and write), so
                ' simultaneous activity shows the write colour.
                For i = 0 To ImageList_FDLED.Images.Count - 1

                    flagWrite = False
                    M_DevLED_Write = New ToolStripMenuItem

                    If ImageList_FDLED.Images.Keys(i).ToUpper = my_FD_LED_Color_Write.ToUpper Then
                        LEDbmp = ImageList_FDLED.Images.Item(i)
                        flagWrite = True

                        FD_Icons(5) = Icon.FromHandle(LEDbmp.GetHicon)
                        FD_Icons(7) = Icon.FromHandle(LEDbmp.GetHicon)
                    End If

                    M_DevLED_Write.Text = ImageList_FDLED.Images.Keys(i)
                    M_DevLED_Write.Tag = ImageList_FDLED.Images.Keys(i)
                    M_DevLED_Write.Image = ImageList_FDLED.Images.Item(i)
                    M_DevLED_Write.ImageAlign = ContentAlignment.MiddleLeft
                    M_DevLED_Write.Checked = flagWrite
                    Me.ToolStripMenuItem_FD_LED_Color_Write.DropDownItems.Add(M_DevLED_Write)
                    AddHandler M_DevLED_Write.Click, AddressOf ToolStripMenuItem_FD_LED_Color_Write_Click
                Next

                'CHECK OS VERSION
                If (System.Environment.OSVersion.Version.Major <= 5) Then
                    my_MsgBox("Sorry, this software works only on Windows 7 / 8 (32 & 64 bit)." & vbNewLine & vbNewLine & _
                              "Current operating system is not supported.", MessageBoxIcon.Error, False)
                    PRG_Exit = True
                    Application.Exit()

                ElseIf initDrives(True) = False Then
                    'FORCE RESCAN
                    PRG_Exit = True

                Else
                    'HIDE FORM (DO NOT REMOVE)
                    Hide_Form(Me)
                    ' Show, followed by DoEvents, lets the form's window be created and its
                    ' pending messages run before it is hidden again.
                    Me.Show()

                    Application.DoEvents()
                    Hide_Form(Me)

                    'CHECK UPDATES
                    Systray_FDLED.Text = Strings.Left(PRG_Title & " - initializing", 60)
                    PRG_CheckUpdates(False)

                    'CHECK AUTOSTARTUP
                    AutoStartup_Verify(ToolStripMenuItem_Autostart)

                    ' The saved values "10", "25", "100", "250", "500" and "750" each select their
                    ' own rate item. Any other non-empty text, "50" included, falls into Case Else
                    ' and gives 50 ms; no saved value gives 100 ms. setLEDinterval writes the
                    ' chosen value back.
                    If Config_Read("refreshLED", "", True) <> "" Then
                        Select Case Config_Read("refreshLED", "", True)
                            Case "10"
                                setLEDinterval(ToolStripMenuItem_UpdReallyFast, 10)
                            Case "25"
                                setLEDinterval(ToolStripMenuItem_UpdFastest, 25)
                            Case "100"
                                setLEDinterval(ToolStripMenuItem_UpdNormal, 100)
                            Case "250"
                                setLEDinterval(ToolStripMenuItem_UpdSlow, 250)
                            Case "500"
                                setLEDinterval(ToolStripMenuItem_UpdSlowest, 500)
                            Case "750"
                                setLEDinterval(ToolStripMenuItem_UpdReallySlow, 750)
                            Case Else
                                setLEDinterval(ToolStripMenuItem_UpdFast, 50)
                        End Select
                    Else
                        setLEDinterval(ToolStripMenuItem_UpdNormal, 100)
                    End If

                    Me.ContextMenuStrip = ContextMenuStrip_HDD

                    WEB_Verify_MD5_EXE()

                    'SHOW IF DONATION VERSION
                    Donate_Check(PRG_Donate_Days)

                    Systray_FDLED.Text = PRG_Title
                    ' The timers start only after the first scan, so Timer_LED_Tick always finds
                    ' PRV_PCounter already built.
                    Timer_LED.Enabled = True
                    Timer_Rescan.Enabled = True
                End If
            End If

            PRG_Loading = False

            If PRG_Exit Then
                Application.Exit()
            End If

        Catch ex As Exception
            ' Any exception during loading reaches this point; the program reports it and exits
            ' instead of running half-initialised.
            MessageBox.Show("CANNOT LOAD " & PRG_Name & vbNewLine & vbNewLine & _
                            "FATAL ERROR: " & ex.Message, PRG_Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
            PRG_Loaded = False
            PRG_Exit = True
            Application.Exit()
        End Try
    End Sub

    Sub Donate_Set()
        ' Forces a drive rescan; Timer_Update_Tick calls it when the donation state has changed.
        initDrives(True)
    End Sub

    Private Sub Timer_Update_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_Update.Tick
        'TIMER UPDATE

        Dim my_continue As Boolean
        Dim my_check As Boolean

        Try
            ' Disabled first so a slow web call cannot overlap another tick; later ticks come
            ' every 30 s. If an exception escapes, the Catch does not re-enable the timer, and
            ' checking stops.
            Me.Timer_Update.Enabled = False
            Me.Timer_Update.Interval = 30000

            my_continue = True
            ' Phase one checks for an update on each tick. After a successful check, or once the
            ' count passes 10, it switches to stats-only mode.
            GLB_Timer_CK_count += 1

            If GLB_Timer_CK_onlyStats Then
                ' Stats are sent once the network is available or after more than 5 ticks, with
                ' both sides of Or evaluated. my_continue then becomes False, and the timer stays
                ' off from then on.
                If My.Computer.Network.IsAvailable Or GLB_Timer_CK_count > 5 Then
                    'ONLY_STATS
                    my_continue = False

                    Me.WebBrowser_Stats.Navigate(WEB_Generate_Stats_URL())

                    'check donate

                    If PRG_Donate_Last_State = "E" Or PRG_Donate_Last_State = "" Then

                        'check donate ONLINE
                        my_check = PRG_Donate
                        ' Donation is checked online only when the last state is "E" or empty. A
                        ' change in PRG_Donate triggers a forced rescan through Donate_Set.
                        Donate_Check(PRG_Donate_Days)

                        If my_check <> PRG_Donate Then
                            Donate_Set()
                        End If

                    End If
                End If
            Else
                'CHECK FOR SOFTWARE UPDATE

                If WEB_CheckUpdate(True, Nothing) Then
                    'GO TO STATS
                    GLB_Timer_CK_onlyStats = True
                Else
                    If GLB_Timer_CK_count > 10 Then
                        'SWITCH TO ONLY STATS
                        GLB_Timer_CK_onlyStats = True
                    End If
                End If
            End If

            ' Example: on tick 3 with the update check failing, my_continue stays True and the
            ' timer fires again 30 s later.
            Me.Timer_Update.Enabled = my_continue

        Catch ex As Exception
            Update_LOG("ERROR [Timer_Update_Tick] [" & ex.Message & "]", False, "", False)
        End Try
    End Sub

    Private Sub Timer_Close_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_Close.Tick
        'TIMER CLOSE

        Try
            ' Ends the application as soon as it fires; any exception from the exit is ignored.
            PRG_Exit = True
            Application.Exit()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ToolStripMenuItem_FD_LED_Color_Read_Click(sender As Object, e As EventArgs)
        Dim LEDbmp As Bitmap
        Dim LEDindex As Integer
        ' sender.tag is resolved at run time; it holds the image key that Form_Main_Load stored.
        Dim LEDname = sender.tag

        Config_Save("LED_Color_Read", LEDname, "", False, True)

        Dim CKmenuItem As ToolStripMenuItem
        ' The loop variable is typed ToolStripMenuItem, so this relies on the submenu holding only
        ' the items that Form_Main_Load added.
        For Each CKmenuItem In ToolStripMenuItem_FD_LED_Color_Read.DropDownItems
            CKmenuItem.Checked = False
        Next

        For LEDindex = 0 To ImageList_FDLED.Images.Count - 1
            If ImageList_FDLED.Images.Keys(LEDindex).ToUpper = LEDname.ToUpper Then
                LEDbmp = ImageList_FDLED.Images.Item(LEDindex)
                ' Only slot 3 changes, so the new colour appears on the next LED tick without any
                ' rebuild.
                FD_Icons(3) = Icon.FromHandle(LEDbmp.GetHicon)
                Exit For
            End If
        Next

        sender.checked = True
    End Sub

    Private Sub ToolStripMenuItem_FD_LED_Color_Write_Click(sender As Object, e As EventArgs)
        Dim LEDbmp As Bitmap
        Dim LEDindex As Integer
        Dim LEDname = sender.tag

        Config_Save("LED_Color_Write", LEDname, "", False, True)

        Dim CKmenuItem As ToolStripMenuItem
        For Each CKmenuItem In ToolStripMenuItem_FD_LED_Color_Write.DropDownItems
            CKmenuItem.Checked = False
        Next

        For LEDindex = 0 To ImageList_FDLED.Images.Count - 1
            If ImageList_FDLED.Images.Keys(LEDindex).ToUpper = LEDname.ToUpper Then
                LEDbmp = ImageList_FDLED.Images.Item(LEDindex)
                ' Both write slots change, as they do at load time, so read-and-write activity
                ' keeps showing the write colour.
                FD_Icons(5) = Icon.FromHandle(LEDbmp.GetHicon)
                FD_Icons(7) = Icon.FromHandle(LEDbmp.GetHicon)
                Exit For
            End If
        Next

        sender.checked = True
    End Sub

    Private Sub Timer_LED_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_LED.Tick
        Try
            ' This tick is skipped while initDrives rebuilds the counters. Exit Try still runs the
            ' Finally block, which leaves the timer enabled.
            If HDD_Rescan = True Then
                'NO TIMER ANIMATION WHILE RESCANNING
                Exit Try
            Else
                ' Disabled during sampling so the DoEvents call below cannot start a nested tick.
                Timer_LED.Enabled = False
            End If

            Dim my_val1 As Single
            Dim my_Read_activ As Integer = 0
            Dim my_Write_activ As Integer = 0

            ' A non-zero read rate on any drive sets the value 2, and a non-zero write rate sets
            ' 4. These are flags, not sums over drives. A counter that throws is skipped for this
            ' tick.
            For Each pC In PRV_PCounter
                Try
                    ' Skips the empty entry left by a rebuild without drives. pCounterW is not
                    ' checked on its own because both counters are created together.
                    If Not pC.pCounterR Is Nothing Then

                        my_val1 = pC.pCounterR.NextValue
                        If my_val1 <> 0 Then
                            my_Read_activ = 2
                        End If

                        my_val1 = pC.pCounterW.NextValue
                        If my_val1 <> 0 Then
                            my_Write_activ = 4
                        End If

                    End If

                Catch ex As Exception
                End Try
            Next

            ' Example: reading on E: and writing on F: gives 1 + 2 + 4 = 7, the read-and-write
            ' icon; no activity gives 1.
            Systray_FDLED.Icon = FD_Icons(1 + my_Read_activ + my_Write_activ)

            Application.DoEvents()

        Catch ex As Exception
            'GENERAL ERROR - RESCAN SCHEDULED
            initDrives(False)

        Finally
            ' Runs on the skip, success and failure paths alike. A failure outside the per-counter
            ' Try first calls initDrives(False).
            Timer_LED.Enabled = True

        End Try
    End Sub

    Private Sub ToolStripMenuItem_CKUPD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_CKUPD.Click
        '"CHECK FOR UPDATE" MENU - click

        WEB_CheckUpdate(False, Systray_FDLED)
    End Sub

    Private Sub ToolStripMenuItem_Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_Exit.Click
        '"EXIT" MENU - click

        PRG_Exit = True
        ' PRG_Exit is set first, then the form is disposed and closed.
        Dispose()
        Close()
    End Sub

    Private Sub ToolStripMenuItem_Donate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_Donate.Click
        '"DONATE / REGISTER" MENU - click

        Form_Donate.Show()
    End Sub

    Private Sub ToolStripMenuItem_About_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_About.Click
        '"ABOUT" MENU - CLICK

        Form_About.Show()
    End Sub

    ''' <summary>
    ''' Returns False only when no drive counter could be created and the error is judged fatal;
    ''' every other path returns True. A full rebuild happens when forced, when the drive count
    ''' changes, or when readiness or probe results change.
    ''' </summary>
    Private Function initDrives(Optional my_ForceScan As Boolean = False) As Boolean
        'RESCAN FLASH DRIVES

        HDD_Rescan = True
        ' A pending HDD_RescanForce from an earlier failure makes this call a forced one and is
        ' cleared here.
        If HDD_RescanForce Then
            my_ForceScan = True
            HDD_RescanForce = False
        End If

        Dim my_drives() As DriveInfo = DriveInfo.GetDrives()
        Dim my_drive As DriveInfo
        Dim CountDisk As Integer
        Dim flagExit As Boolean
        Dim my_error As String

        'IN CASE A DEVICE IS CONNECTED, FORCE REINITIALIZATION
        Dim flagR_ReadyStatus As String = ""
        ' Builds the readiness fingerprint for removable drives, skipping A:. An exception stops
        ' it partway, and the partial string is still compared below.
        Try
            For Each driveI As DriveInfo In my_drives
                If Strings.Left(driveI.Name, 2).ToUpper <> "A:" Then
                    If driveI.DriveType = DriveType.Removable Then
                        flagR_ReadyStatus = flagR_ReadyStatus & driveI.Name & driveI.IsReady.ToString & "|"
                    End If
                End If
            Next

        Catch ex As Exception
            'UNKNOWN ERROR
        End Try

        ' Example: inserting a card into reader E: changes "E:\False|" to "E:\True|", which forces
        ' a rebuild even though the drive count is unchanged.
        If HDD_LastReadyStatus <> flagR_ReadyStatus Then
            HDD_LastReadyStatus = flagR_ReadyStatus
            my_ForceScan = True
        End If

        ' VB evaluates And before Or, so this reads (same count And HDD_LastRescan <= 1) Or
        ' forced. Probes therefore run on the first two calls after a rebuild, or whenever a scan
        ' is forced.
        If my_drives.Length = HDD_RescanLength And HDD_LastRescan <= 1 Or my_ForceScan Then
            'DOUBLE SCAN IN CASE AN USB IS SCANNED AS CDROM FIRST

            'IF ANY DEVICE IS USER-READY -> RESCAN

            Dim flagName As String = ""

            'CHECK DRIVE NAMES FOR USER-READY DEVICES
            For Each driveJ As DriveInfo In my_drives
                Try


                    If Strings.Left(driveJ.Name, 2).ToUpper <> "A:" Then

                        ' The probe creates a read counter for an instance such as "E:" and reads
                        ' RawValue. Success adds the drive name to flagName. Failures are logged
                        ' only in DEBUG_DEV mode, and only on the call where HDD_LastRescan is 1.
                        If driveJ.DriveType = DriveType.Removable And driveJ.IsReady Then

                            'TRY TO READ - NOT WINDOWS SYSTEM VOLUMES
                            Try
                                Dim pCounterR_Name As System.Diagnostics.PerformanceCounter
                                Dim my_TestNR As Long

                                pCounterR_Name = New System.Diagnostics.PerformanceCounter
                                pCounterR_Name.CategoryName = "LogicalDisk"
                                pCounterR_Name.CounterName = "Disk Read Bytes/sec"
                                pCounterR_Name.ReadOnly = True
                                pCounterR_Name.InstanceName = Strings.Left(driveJ.Name, 2)
                                Application.DoEvents()
                                my_TestNR = pCounterR_Name.RawValue
                                pCounterR_Name.Dispose()

                                flagName = flagName & driveJ.Name

                            Catch ex As Exception
                                If DEBUG_DEV = True And HDD_LastRescan = 1 Then
                                    Try
                                        Update_LOG("[ERROR] initDrives.rescan(" & Strings.Left(driveJ.Name, 2) & "): " & ex.Message, False, "", False)
                                    Catch ex1 As Exception
                                        'SKIP
                                    End Try
                                End If
                            End Try
                        End If

                    End If
                Catch ex As Exception
                    Update_LOG("[ERROR] initDrives.driveName: " & ex.Message, False, "", False)
                End Try

            Next driveJ

            'SAVE DRIVE NAMES FOR USER-READY DEVICES
            If HDD_LastNames <> flagName Then
                ' A drive whose probe starts or stops succeeding changes flagName, which turns
                ' this call into a full rebuild.
                my_ForceScan = True
            End If
            HDD_LastNames = flagName
        End If

        ' A rebuild runs when the drive count changed or a scan was forced by the caller, the
        ' readiness fingerprint or the probe.
        If my_drives.Length <> HDD_RescanLength Or my_ForceScan Then
            'DOUBLE SCAN IN CASE AN USB IS SCANNED AS CDROM FIRST

            HDD_RescanLength = my_drives.Length
            ' Resetting to 0 reopens the two-call probe window for the next calls.
            HDD_LastRescan = 0

            'SAVE OLD DEVICES
            Dim my_Old_flashDrives As String = "|"
            ' Disposing an item removes it from the dropdown, so index 0 moves to the next item
            ' until the list is empty. Drive tags are collected as "|E: [USB] [14.9 GB]|"; the
            ' placeholder, whose Tag is empty, is left out.
            While ToolStripMenuItem_FlashDrives.DropDownItems.Count <> 0
                If ToolStripMenuItem_FlashDrives.DropDownItems(0).Tag <> "" Then
                    my_Old_flashDrives = my_Old_flashDrives & ToolStripMenuItem_FlashDrives.DropDownItems(0).Tag & "|"
                End If
                ToolStripMenuItem_FlashDrives.DropDownItems(0).Dispose()
            End While

            'START RESCAN DRIVES
            If PRV_PCounter IsNot Nothing Then
                ' The old counters are disposed before the array is reset, so each rebuild
                ' releases the previous set.
                For Each pC In PRV_PCounter
                    If Not pC.pCounterR Is Nothing Then
                        pC.pCounterR.Dispose()
                        pC.pCounterW.Dispose()
                    End If
                Next
            End If
            ' One empty entry remains if no drive succeeds; ReDim Preserve below grows the array
            ' from it.
            ReDim PRV_PCounter(0)

            CountDisk = 0
            my_error = ""
            For Each my_drive In my_drives
                ' Repeats the probe. If it throws, the drive gets no menu item and no counters,
                ' and its message is added to my_error.
                If my_drive.DriveType = DriveType.Removable And my_drive.IsReady Then

                    Try
                        Dim pCounterR_Name As System.Diagnostics.PerformanceCounter
                        Dim my_TestNR As Long

                        pCounterR_Name = New System.Diagnostics.PerformanceCounter
                        pCounterR_Name.CategoryName = "LogicalDisk"
                        pCounterR_Name.CounterName = "Disk Read Bytes/sec"
                        pCounterR_Name.ReadOnly = True
                        pCounterR_Name.InstanceName = Strings.Left(my_drive.Name, 2)
                        Application.DoEvents()
                        my_TestNR = pCounterR_Name.RawValue
                        pCounterR_Name.Dispose()


                        Dim M_FlashDrive As ToolStripMenuItem = _
                             New ToolStripMenuItem
                        Dim DriveName As String
                        Dim DriveLabel As String = ""
                        Dim DriveCapacity As String = ""
                        Dim DriveCapacityValue As Double

                        'VOL LABEL
                        Try
                            If my_drive.VolumeLabel <> "" Then
                                DriveLabel = " [" & my_drive.VolumeLabel & "]"
                            End If
                        Catch ex As Exception
                            DriveLabel = ""
                        End Try

                        'VOL MEMORY
                        Try
                            ' Example: 16,008,609,792 bytes / 1024 / 1024 / 1024 = 14.909, rounded
                            ' to 14.9, gives " [14.9 GB]". If reading the size throws, the
                            ' capacity part is left blank.
                            DriveCapacityValue = Math.Round((my_drive.TotalSize / 1024 / 1024 / 1024), 1)
                            DriveCapacity = " [" & DriveCapacityValue.ToString & " GB]"
                        Catch ex As Exception
                            DriveCapacity = ""
                        End Try

                        ' Text and Tag look like "E: [USB] [14.9 GB]". Because the whole Tag is
                        ' compared with the old list, a change of label or size also counts as a
                        ' new drive.
                        DriveName = Strings.Left(my_drive.Name, 2).ToUpper & DriveLabel & DriveCapacity
                        M_FlashDrive.Text = DriveName
                        M_FlashDrive.Tag = M_FlashDrive.Text

                        ToolStripMenuItem_FlashDrives.DropDownItems.Add(M_FlashDrive)

                        'BALLOON
                        If Not my_Old_flashDrives.Contains("|" & M_FlashDrive.Tag & "|") Then
                            Try
                                Systray_FDLED.BalloonTipTitle = "New flash drive detected"
                                Systray_FDLED.BalloonTipIcon = ToolTipIcon.Info
                                Systray_FDLED.BalloonTipText = M_FlashDrive.Tag
                                Systray_FDLED.ShowBalloonTip(2000)
                            Catch ex As Exception
                                Update_LOG("[ERROR] initDrives.ShowBalloonTip(" & M_FlashDrive.Tag & "): " & ex.Message, False, "", False)
                            End Try
                        End If


                        ' Grows the array to CountDisk + 1 entries and keeps the earlier ones; the
                        ' first drive reuses the empty entry 0.
                        ReDim Preserve PRV_PCounter(CountDisk)

                        Dim my_letter As String = Strings.Left(my_drive.Name, 2).ToUpper

                        ' The drive letter, such as "E:", is the LogicalDisk instance name for
                        ' both counters.
                        PRV_PCounter(CountDisk).pDisk = my_letter
                        PRV_PCounter(CountDisk).pCounterR = New System.Diagnostics.PerformanceCounter
                        PRV_PCounter(CountDisk).pCounterR.CategoryName = "LogicalDisk"
                        PRV_PCounter(CountDisk).pCounterR.CounterName = "Disk Read Bytes/sec"
                        PRV_PCounter(CountDisk).pCounterR.ReadOnly = True
                        PRV_PCounter(CountDisk).pCounterR.InstanceName = my_letter

                        PRV_PCounter(CountDisk).pCounterW = New System.Diagnostics.PerformanceCounter
                        PRV_PCounter(CountDisk).pCounterW.CategoryName = "LogicalDisk"
                        PRV_PCounter(CountDisk).pCounterW.CounterName = "Disk Write Bytes/sec"
                        PRV_PCounter(CountDisk).pCounterW.ReadOnly = True
                        PRV_PCounter(CountDisk).pCounterW.InstanceName = my_letter

                        CountDisk += 1

                    Catch ex As Exception
                        'DEBUG
                        my_error = my_error & "ERROR [initDrives(" & my_ForceScan & ")] [" & my_drive.Name.ToUpper & "] " & ex.Message & vbNewLine
                    End Try
                End If
            Next
            ' Handles only the case where every ready removable drive failed; a partial failure
            ' leaves the successful drives in place and reports nothing.
            If CountDisk = 0 And my_error <> "" Then
                'GENERATED ERROR IN PROCESSING DISKS
                flagExit = True
                Update_LOG(my_error, False, "", False)
                ' These two error texts lead to a help prompt, and flagExit stays True, which
                ' closes the program.
                If InStr(my_error.ToUpper, "INPUT STRING WAS NOT IN A CORRECT FORMAT") > 0 Then
                    If MessageBox.Show("No drives found! Your Windows Performance Counter is corrupt." & vbNewLine & vbNewLine & _
                                       "Read this to fix your problem: http://support.microsoft.com/kb/300956" & vbNewLine & vbNewLine & _
                                       "Press OK to open the Microsoft KB page.", PRG_Name, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.OK Then
                        Process.Start("http://support.microsoft.com/kb/300956")

                    End If
                ElseIf InStr(my_error.ToUpper, "CATEGORY DOES NOT EXIST") > 0 Then
                    If MessageBox.Show("No drives found! Your Windows Performance Counter is disabled." & vbNewLine & vbNewLine & _
                                       "Read this to fix your problem: http://technet.microsoft.com/en-us/library/cc784382%28WS.10%29.aspx" & vbNewLine & vbNewLine & _
                                       "Press OK to open the Microsoft Technet page.", PRG_Name, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.OK Then
                        Process.Start("http://technet.microsoft.com/en-us/library/cc784382%28WS.10%29.aspx")

                    End If
                Else
                    'RESCAN IF BOOTING
                    If PRG_Loading Then
                        ' Counted only while PRG_Loading. The seventh failure shows the errors,
                        ' leaves flagExit True, and the program closes.
                        HDD_RescanErrors = HDD_RescanErrors + 1
                        If HDD_RescanErrors > 6 Then
                            MessageBox.Show("No drives found! Possible errors:" & vbNewLine & vbNewLine & _
                                            my_error, PRG_Name, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            If MessageBox.Show("You can try to fix these errors by following these tips:" & vbNewLine & vbNewLine & _
                                               "http://support.microsoft.com/kb/300956" & vbNewLine & vbNewLine & _
                                               "http://technet.microsoft.com/en-us/library/cc784382%28WS.10%29.aspx" & vbNewLine & vbNewLine & _
                                               "Press OK to open the Microsoft KB pages.", PRG_Name, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.OK Then
                                Process.Start("http://support.microsoft.com/kb/300956")
                                Process.Start("http://technet.microsoft.com/en-us/library/cc784382%28WS.10%29.aspx")

                            End If
                        Else
                            ' Schedules a forced retry on the next call through HDD_RescanForce,
                            ' with the probe window reopened.
                            HDD_LastRescan = 0
                            HDD_RescanForce = True
                            flagExit = False
                        End If
                    Else
                        ' Outside startup every failure is retried this way, with no limit.
                        HDD_LastRescan = 0
                        HDD_RescanForce = True
                        flagExit = False
                    End If
                End If
                ' Returning from this block leaves the menu empty and HDD_Rescan True, so LED
                ' ticks keep skipping until a later call reaches the end of the method.
                If flagExit Then
                    MessageBox.Show("The application will close. Please fix this error and execute again the software.", PRG_Name, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    PRG_Exit = True
                    Return False
                End If
                Return True
            End If

            ' Only a scan that found no usable drive and no errors adds the disabled placeholder.
            ' Its empty Tag keeps it out of the old-drive list.
            If CountDisk = 0 And my_error = "" Then
                'NO DEVICE FOUND

                Dim M_NoFlashDrive As New ToolStripMenuItem
                M_NoFlashDrive.Text = "No flash drives detected"
                M_NoFlashDrive.Tag = ""
                M_NoFlashDrive.Enabled = False
                ToolStripMenuItem_FlashDrives.DropDownItems.Add(M_NoFlashDrive)
            End If
        Else
            ' No rebuild this call: the counter rises toward its cap of 2, which closes the probe
            ' window.
            HDD_LastRescan = HDD_LastRescan + 1
            If HDD_LastRescan > 1 Then
                'RESCAN EVERY 10 SECONDS
                HDD_LastRescan = 2
            End If
        End If

        ' Clearing the flag lets Timer_LED_Tick resume sampling the new counters.
        HDD_Rescan = False
        Return True
    End Function

    Private Sub ToolStripMenuItem_UpdReallyFast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_UpdReallyFast.Click
        setLEDinterval(ToolStripMenuItem_UpdReallyFast, 10)
    End Sub

    Private Sub ToolStripMenuItem_UpdFastest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_UpdFastest.Click
        setLEDinterval(ToolStripMenuItem_UpdFastest, 25)
    End Sub

    Private Sub ToolStripMenuItem_UpdFast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_UpdFast.Click
        setLEDinterval(ToolStripMenuItem_UpdFast, 50)
    End Sub

    Private Sub ToolStripMenuItem_UpdNormal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_UpdNormal.Click
        setLEDinterval(ToolStripMenuItem_UpdNormal, 100)
    End Sub

    Private Sub ToolStripMenuItem_UpdSlow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_UpdSlow.Click
        setLEDinterval(ToolStripMenuItem_UpdSlow, 250)
    End Sub

    Private Sub ToolStripMenuItem_UpdSlowest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_UpdSlowest.Click
        setLEDinterval(ToolStripMenuItem_UpdSlowest, 500)
    End Sub
    Private Sub ToolStripMenuItem_UpdReallySlow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_UpdReallySlow.Click
        setLEDinterval(ToolStripMenuItem_UpdReallySlow, 750)
    End Sub
    ''' <summary>
    ''' Unchecks every rate item so only the chosen one stays checked. The saved value must match a
    ''' Case in Form_Main_Load to be restored.
    ''' </summary>
    Private Sub setLEDinterval(ByRef my_menuItem As ToolStripMenuItem, my_Interval As Integer)

        ToolStripMenuItem_UpdReallyFast.Checked = False
        ToolStripMenuItem_UpdFastest.Checked = False
        ToolStripMenuItem_UpdFast.Checked = False
        ToolStripMenuItem_UpdNormal.Checked = False
        ToolStripMenuItem_UpdSlow.Checked = False
        ToolStripMenuItem_UpdSlowest.Checked = False
        ToolStripMenuItem_UpdReallySlow.Checked = False

        my_menuItem.Checked = True

        ' The new interval applies from Timer_LED's next tick. The number is saved as it is, for
        ' example 250, and Form_Main_Load restores it as "250".
        Timer_LED.Interval = my_Interval
        Config_Save("refreshLED", my_Interval, "", False, True)

    End Sub

    Private Sub ToolStripMenuItem_Autostart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_Autostart.Click
        'Start with Windows

        AutoStartup_AddRemove(Me.ToolStripMenuItem_Autostart)
    End Sub

    ''' <summary>
    ''' One monitored drive: pDisk is the letter, such as "E:", and the two counters read bytes per
    ''' second. It is a structure, so For Each yields copies, but the counters are shared
    ''' references, so Dispose through a copy still releases them.
    ''' </summary>
    Private Structure str_Counter
        Dim pDisk As String
        Dim pCounterR As System.Diagnostics.PerformanceCounter
        Dim pCounterW As System.Diagnostics.PerformanceCounter
    End Structure

    Private Sub Timer_Rescan_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_Rescan.Tick
        'TIMER RESCAN - STORAGE ERRORS
        Me.Timer_Rescan.Enabled = False

        ' The timer is off during the call because initDrives pumps messages with DoEvents and can
        ' run long.
        initDrives(False)

        ' initDrives sets PRG_Exit when it decides the counter errors are fatal, and the form then
        ' closes itself.
        If PRG_Exit Then
            Dispose()
            Close()
        End If

        ' The timer is re-enabled afterwards, whatever the outcome.
        Me.Timer_Rescan.Enabled = True

    End Sub


    Private Sub ToolStripMenuItem_Rescan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_Rescan.Click

        ' A manual rescan is always forced, so the menu and counters are rebuilt even if nothing
        ' seems to have changed.
        initDrives(True)
    End Sub
End Class
