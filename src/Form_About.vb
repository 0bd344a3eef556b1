Public Class Form_About

    Private Sub Form_About_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim my_Info As New ApplicationServices.AssemblyInfo(GetType(Form_About).Assembly)

        Me.Text = "About " & PRG_Name
        ' PRG_Title ends in " (registered)" once Donate_Check has found the saved code registered.
        Me.Label_Title.Text = PRG_Title
        Me.Label_Version.Text = "Version " & PRG_Version
        Me.Label_Copyright.Text = my_Info.Copyright
    End Sub

    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        Me.Close()
    End Sub
End Class
