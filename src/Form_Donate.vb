''' <summary>
''' Opens the donation page and registers a code. Register first saves the trimmed code to the
''' settings store, because Donate_Check reads it back from there, then runs the server check. It
''' then acts on the state that check leaves. If PRG_Donate is true, it calls Form_Main.Donate_Set
''' and thanks the user. State "E" means the server failed or gave an unknown answer. Any other
''' state means the code is not registered. A blank code stops before anything is saved or checked.
''' If the donation page fails to open, the error is only logged.
''' </summary>
Public Class Form_Donate

    Private Sub Form_Donate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Label_Donate.Text = PRG_Name & " is free to use. If you like it, please make a donation: " & _
                               "you get a registration code, which you enter below."
    End Sub

    Private Sub Button_Donate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Donate.Click
        Try
            Process.Start(PRG_Server & "donate")
        Catch ex As Exception
            Update_LOG("ERROR [Button_Donate_Click] [" & ex.Message & "]", False, "", False)
        End Try
    End Sub

    Private Sub Button_Register_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Register.Click
        If Me.TextBox_Code.Text.Trim = "" Then
            my_MsgBox("Please enter your registration code.", MessageBoxIcon.Warning, False)
            Exit Sub
        End If

        Config_Save("Donate_Code", Me.TextBox_Code.Text.Trim, "", False, True)
        Donate_Check(PRG_Donate_Days)

        If PRG_Donate Then
            Form_Main.Donate_Set()
            my_MsgBox("Thank you! " & PRG_Name & " is registered.", MessageBoxIcon.Information, False)
        ElseIf PRG_Donate_Last_State = "E" Then
            my_MsgBox("The registration server can't be reached. Please try again later.", MessageBoxIcon.Warning, False)
        Else
            my_MsgBox("This registration code is not registered.", MessageBoxIcon.Warning, False)
        End If
    End Sub
End Class
