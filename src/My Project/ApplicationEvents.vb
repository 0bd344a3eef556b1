Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' Mono's NotifyIcon(IContainer) does not join the container, so Form_Main's Dispose leaves its
        ''' tray icons to their finalizers, which hang or crash the process at exit.
        ''' </summary>
        Private Sub MyApplication_Shutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shutdown
            If Forms.m_Form_Main IsNot Nothing Then
                Forms.m_Form_Main.Systray_FDLED.Dispose()
                Forms.m_Form_Main.Systray_FDLED_IDLE.Dispose()
            End If
        End Sub
    End Class

End Namespace
