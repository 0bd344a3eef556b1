''' <summary>
''' Start, LED, drives list, rescan, colours, refresh rate and exit.
''' </summary>
Public Class FormMainTests

    ''' <summary>
    ''' A fixed, ready drive whose counters never change; the drive list is expected to leave it
    ''' out.
    ''' </summary>
    Const SYSTEM_C As String = "C:\|Fixed|True|SYSTEM|500000000000|0|0"
    ''' <summary>
    ''' The menu text expected for the shared E: drive line: 16008609792 / 1024³ ≈ 14.91, shown to
    ''' one decimal as 14.9 GB.
    ''' </summary>
    Const LISTED_E As String = "E: [KINGSTON] [14.9 GB]"

    <Fact>
    Public Sub Start_ReadsSettingsScansDrivesAndShowsTheIdleLedHidden()
        ' A saved refresh rate of 250 ms must reach Timer_LED.Interval on load.
        SaveSetting(PRG_Name, "Settings", "refreshLED", "250")
        Drives(SYSTEM_C, KINGSTON & "0|0")
        WithMain(Sub(f)
                     ' After load the main window is expected to stay hidden, leaving only the
                     ' tray icon.
                     Assert.False(f.Visible)
                     Assert.True(f.Systray_FDLED.Visible)
                     Assert.Equal(PRG_Title, f.Systray_FDLED.Text)
                     Assert.Equal(250, f.Timer_LED.Interval)
                     Assert.Equal({LISTED_E}, Texts(f.ToolStripMenuItem_FlashDrives))
                     Assert.True(f.Timer_LED.Enabled And f.Timer_Rescan.Enabled)
                     ' The first counter read gives 0 bytes a second, so with no change this tick
                     ' must show the idle icon.
                     Tick(f.Timer_LED)
                     Assert.Same(f.Systray_FDLED_IDLE.Icon, f.Systray_FDLED.Icon)
                 End Sub)
    End Sub

    <Fact>
    Public Sub Led_ShowsWriteReadAndIdleWithWriteWinningOverRead()
        SaveSetting(PRG_Name, "Settings", "LED_Color_Read", "Blue")
        SaveSetting(PRG_Name, "Settings", "LED_Color_Write", "Yellow")
        Drives(KINGSTON & "0|0")
        WithMain(Sub(f)
                     ' This first tick only records the baseline counts; each later tick compares
                     ' against the previous one.
                     Tick(f.Timer_LED)
                     ' The appended fields are bytes read, then bytes written, so "0|4096" is 4096
                     ' bytes written and nothing read.
                     Drives(KINGSTON & "0|4096")
                     Tick(f.Timer_LED)
                     Assert.Equal(Color.Yellow.ToArgb, Colour(f.Systray_FDLED.Icon).ToArgb)
                     ' Only reads grow here (read 0 to 4096, written stays 4096), so the read
                     ' colour shows.
                     Drives(KINGSTON & "4096|4096")
                     Tick(f.Timer_LED)
                     Assert.Equal(Color.Blue.ToArgb, Colour(f.Systray_FDLED.Icon).ToArgb)
                     ' Both counts grow by 4096, and the write colour is expected to win.
                     Drives(KINGSTON & "8192|8192")
                     Tick(f.Timer_LED)
                     Assert.Equal(Color.Yellow.ToArgb, Colour(f.Systray_FDLED.Icon).ToArgb)
                     ' No count changed since the last tick, so the LED returns to idle.
                     Tick(f.Timer_LED)
                     Assert.Same(f.Systray_FDLED_IDLE.Icon, f.Systray_FDLED.Icon)
                 End Sub)
    End Sub

    <Fact>
    Public Sub DrivesList_ListsReadyRemovableDrivesOnlyWithABalloon()
        ' Besides E:, the table has a fixed disk, a removable drive that isn't ready, and a ready
        ' CD drive; only E: should be listed, and its entry becomes the balloon text.
        Drives(SYSTEM_C, KINGSTON & "0|0", "F:\|Removable|False|||0|0", "D:\|CDRom|True|DISC|700000000|0|0")
        WithMain(Sub(f)
                     Assert.Equal({LISTED_E}, Texts(f.ToolStripMenuItem_FlashDrives))
                     Assert.Equal(LISTED_E, f.Systray_FDLED.BalloonTipText)
                 End Sub)
    End Sub

    <Fact>
    Public Sub Rescan_FollowsPluggedAndPulledDrivesAndTheirCounters()
        Drives(KINGSTON & "0|0")
        WithMain(Sub(f)
                     ' A second removable drive appears; a rescan tick must list it after E: and
                     ' announce only the new one. 8004304896 / 1024³ ≈ 7.45, shown as 7.5 GB.
                     Drives(KINGSTON & "0|0", "G:\|Removable|True|SANDISK|8004304896|0|0")
                     Tick(f.Timer_Rescan)
                     Assert.Equal({LISTED_E, "G: [SANDISK] [7.5 GB]"}, Texts(f.ToolStripMenuItem_FlashDrives))
                     Assert.Equal("G: [SANDISK] [7.5 GB]", f.Systray_FDLED.BalloonTipText)
                     ' A baseline tick comes first, so the next tick sees 4096 bytes read on the
                     ' new drive's counter.
                     Tick(f.Timer_LED)
                     Drives(KINGSTON & "0|0", "G:\|Removable|True|SANDISK|8004304896|4096|0")
                     Tick(f.Timer_LED)
                     Assert.NotSame(f.Systray_FDLED_IDLE.Icon, f.Systray_FDLED.Icon)

                     ' An empty table pulls out every drive, so the menu then holds only the
                     ' placeholder entry.
                     Drives()
                     f.ToolStripMenuItem_Rescan.PerformClick()
                     Assert.Equal({"No flash drives detected"}, Texts(f.ToolStripMenuItem_FlashDrives))
                 End Sub)
    End Sub

    <Fact>
    Public Sub Rescan_LeavesOutADriveWhoseCounterCantBeReadAndScansAgain()
        ' Both counter fields are blank, so reading this drive's counter throws; the drive is
        ' expected to be left out, giving an empty list rather than the placeholder.
        Drives(KINGSTON & "|")
        WithMain(Sub(f)
                     Assert.Empty(Texts(f.ToolStripMenuItem_FlashDrives))
                     ' Once the counts become readable, the next rescan tick must pick the drive
                     ' up.
                     Drives(KINGSTON & "0|0")
                     Tick(f.Timer_Rescan)
                     Assert.Equal({LISTED_E}, Texts(f.ToolStripMenuItem_FlashDrives))
                 End Sub)
    End Sub

    <Fact>
    Public Sub ReadColour_ChecksTheChoiceLightsItSavesAndRestoresIt()
        Drives(KINGSTON & "0|0")
        WithMain(Sub(f)
                     ' Item 3 of the read-colour submenu is expected to be Orange; clicking it
                     ' must leave only that item checked.
                     f.ToolStripMenuItem_FD_LED_Color_Read.DropDownItems(3).PerformClick()
                     Assert.Equal({"Orange"}, Checked(f.ToolStripMenuItem_FD_LED_Color_Read))
                     Tick(f.Timer_LED)
                     Drives(KINGSTON & "4096|0")
                     Tick(f.Timer_LED)
                     Assert.Equal(Color.Orange.ToArgb, Colour(f.Systray_FDLED.Icon).ToArgb)
                 End Sub)
        ' A new Form_Main reads the saved choice back, which proves it was stored.
        WithMain(Sub(f) Assert.Equal({"Orange"}, Checked(f.ToolStripMenuItem_FD_LED_Color_Read)))
    End Sub

    <Fact>
    Public Sub WriteColour_ChecksTheChoiceLightsItSavesAndRestoresIt()
        Drives(KINGSTON & "0|0")
        WithMain(Sub(f)
                     ' Item 4 of the write-colour submenu is expected to be Fuchsia.
                     f.ToolStripMenuItem_FD_LED_Color_Write.DropDownItems(4).PerformClick()
                     Assert.Equal({"Fuchsia"}, Checked(f.ToolStripMenuItem_FD_LED_Color_Write))
                     Tick(f.Timer_LED)
                     Drives(KINGSTON & "0|4096")
                     Tick(f.Timer_LED)
                     Assert.Equal(Color.Fuchsia.ToArgb, Colour(f.Systray_FDLED.Icon).ToArgb)
                 End Sub)
        WithMain(Sub(f) Assert.Equal({"Fuchsia"}, Checked(f.ToolStripMenuItem_FD_LED_Color_Write)))
    End Sub

    <Fact>
    Public Sub Colours_UnknownSavedNamesFallBackToGreenAndRed()
        ' A name the colour menus don't offer must fall back to the default read and write
        ' colours.
        SaveSetting(PRG_Name, "Settings", "LED_Color_Read", "Purple")
        SaveSetting(PRG_Name, "Settings", "LED_Color_Write", "Purple")
        Drives()
        WithMain(Sub(f)
                     Assert.Equal({"Green"}, Checked(f.ToolStripMenuItem_FD_LED_Color_Read))
                     Assert.Equal({"Red"}, Checked(f.ToolStripMenuItem_FD_LED_Color_Write))
                 End Sub)
    End Sub

    <Fact>
    Public Sub RefreshRate_ChecksTheChoiceSetsTheTimerSavesAndRestoresIt()
        Drives()
        WithMain(Sub(f)
                     f.ToolStripMenuItem_UpdSlowest.PerformClick()
                     ' Checked returns every checked item, so a one-element array shows the other
                     ' rates were unchecked.
                     Assert.Equal({"slowest (500ms)"}, Checked(f.ToolStripMenuItem_HDDRefresh))
                     Assert.Equal(500, f.Timer_LED.Interval)
                 End Sub)
        WithMain(Sub(f)
                     Assert.Equal({"slowest (500ms)"}, Checked(f.ToolStripMenuItem_HDDRefresh))
                     Assert.Equal(500, f.Timer_LED.Interval)
                 End Sub)
    End Sub

    ''' <summary>
    ''' "33" is not an offered rate and falls back to 50 ms, while an empty value gives 100 ms; in
    ''' both cases exactly one rate item must be checked.
    ''' </summary>
    <Theory>
    <InlineData("33", 50)>
    <InlineData("", 100)>
    Public Sub RefreshRate_FallsBackTo50msForAnUnknownValueAnd100msForNone(ByVal saved As String, ByVal interval As Integer)
        SaveSetting(PRG_Name, "Settings", "refreshLED", saved)
        Drives()
        WithMain(Sub(f)
                     Assert.Equal(interval, f.Timer_LED.Interval)
                     Assert.Single(Checked(f.ToolStripMenuItem_HDDRefresh))
                 End Sub)
    End Sub

    <Fact>
    Public Sub Exit_DisposesTheFormAndEndsTheProgram()
        Drives()
        WithMain(Sub(f)
                     ' Exit must set PRG_Exit and dispose the form while the test thread still
                     ' holds it.
                     f.ToolStripMenuItem_Exit.PerformClick()
                     Assert.True(PRG_Exit)
                     Assert.True(f.IsDisposed)
                 End Sub)
    End Sub

End Class
