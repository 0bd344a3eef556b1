Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Loads Form_Main as the application framework does, through its My.Forms default instance, on an
''' STA thread of its own, over a drive table that the test writes. Message boxes are answered and
''' their texts kept in Dialogs.
''' </summary>
Module Harness

    ''' <summary>
    ''' One fixed file in the temp folder, rewritten by every Drives call.
    ''' </summary>
    Public ReadOnly Table As String = IO.Path.Combine(IO.Path.GetTempPath(), "fdled-tests-drives.txt")
    ''' <summary>
    ''' A ready removable E: drive up to its total size; callers append the bytes-read and
    ''' bytes-written fields.
    ''' </summary>
    Public Const KINGSTON As String = "E:\|Removable|True|KINGSTON|16008609792|"
    ''' <summary>
    ''' Texts of the message boxes answered during the current WithMain, cleared when the next one
    ''' starts.
    ''' </summary>
    Public ReadOnly Dialogs As New List(Of String)

    ''' <summary>
    ''' The variable is set on each call and the drive classes read the file anew each time, so a
    ''' rewrite takes effect at the next read; with no lines, no drive exists.
    ''' </summary>
    Sub Drives(ByVal ParamArray my_Lines() As String)
        IO.File.WriteAllLines(Table, my_Lines)
        Environment.SetEnvironmentVariable("FDLED_DRIVES", Table)
    End Sub

    Sub WithMain(ByVal my_Body As Action(Of Form_Main))
        Dim my_Error As Exception = Nothing
        ' Windows Forms needs an STA thread, so the form is created, used and disposed on this one
        ' thread.
        Dim my_Thread As New Thread(
            Sub()
                ' Message boxes block in their own modal loop; this timer keeps ticking inside it
                ' and closes them, so a test never waits on a dialog.
                Dim my_Closer As New Windows.Forms.Timer With {.Interval = 100}
                AddHandler my_Closer.Tick, AddressOf AnswerDialogs
                my_Closer.Start()
                ' Reset here because the exit test sets it, and the global outlives each form.
                PRG_Exit = False
                ' Uses the My.Forms default instance, so form code that names Form_Main reaches
                ' this same object.
                Dim my_Form = My.MyProject.Forms.Form_Main
                Try
                    my_Form.Show()
                    ' Lets Load finish and runs the posted Hide before the body inspects the form.
                    Application.DoEvents()
                    my_Body(my_Form)
                Catch ex As Exception
                    my_Error = ex
                Finally
                    my_Closer.Dispose()
                    ' The tray icons are disposed by hand before the form, as at application
                    ' shutdown; disposing the default instance also makes the next WithMain get a
                    ' new Form_Main.
                    my_Form.Systray_FDLED.Dispose()
                    my_Form.Systray_FDLED_IDLE.Dispose()
                    my_Form.Dispose()
                End Try
            End Sub)
        ' Cleared before the thread starts, so the body sees only this run's dialogs.
        Dialogs.Clear()
        my_Thread.SetApartmentState(ApartmentState.STA)
        my_Thread.Start()
        my_Thread.Join()
        ' Rethrown on the test thread with its original stack trace, so a failed assertion inside
        ' the body fails the test.
        If my_Error IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(my_Error).Throw()
    End Sub

    Private Sub AnswerDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each my_Form As Form In Application.OpenForms
            If my_Form.GetType.Name = "MessageBoxForm" Then
                ' Reads a non-public field of the message box form by reflection; at most one box
                ' is answered per tick.
                Dialogs.Add(my_Form.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(my_Form))
                my_Form.Close()
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' What the timer does when its interval runs out.
    ''' </summary>
    Sub Tick(ByVal my_Timer As Windows.Forms.Timer)
        ' Raises Tick synchronously through the protected OnTick, whether or not the timer is
        ' enabled, so each test decides exactly when a tick happens.
        GetType(Windows.Forms.Timer).GetMethod("OnTick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(my_Timer, {EventArgs.Empty})
    End Sub

    Function Colour(ByVal my_Icon As Icon) As Color
        ' A single pixel at (8, 8) is taken as the icon's LED colour.
        Return my_Icon.ToBitmap.GetPixel(8, 8)
    End Function

    Function Texts(ByVal my_Menu As ToolStripMenuItem) As String()
        Return my_Menu.DropDownItems.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToArray
    End Function

    Function Checked(ByVal my_Menu As ToolStripMenuItem) As String()
        ' OfType skips separators and any other items that aren't menu items.
        Return my_Menu.DropDownItems.OfType(Of ToolStripMenuItem).Where(Function(i) i.Checked).Select(Function(i) i.Text).ToArray
    End Function

    ''' <summary>
    ''' The update server stand-in on the port of the tests' App.config, publishing my_Release.
    ''' </summary>
    Sub WithServer(ByVal my_Release As String, ByVal my_Version As String, ByVal my_Body As Action)
        Dim my_Exe = IO.Path.Combine(IO.Path.GetDirectoryName(New Uri(GetType(Harness).Assembly.CodeBase).LocalPath), "UpdateServer.exe")
        ' With an empty my_Version the argument list ends after the exe path, so the server
        ' publishes the exe's own version; "99.0" becomes a fourth argument.
        Dim my_Server = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" 127.0.0.1 18765 ""{1}"" {2}", my_Exe, my_Release, my_Version)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Try
            ' Waits for the server's first output line, which is printed only after its listener
            ' starts, so requests don't race the start.
            my_Server.StandardOutput.ReadLine()
            my_Body()
        Finally
            ' The server loops forever, so it is killed and awaited before the next test binds the
            ' same port.
            my_Server.Kill()
            my_Server.WaitForExit()
        End Try
    End Sub

End Module
