Partial Public Class TabModes

    ''' <summary>
    ''' Encyclopedia mode: the screen shows the encyclopedia screen, created on first use, above
    ''' the five mode tabs, which stay live so the user can leave. The rows are hidden, so their
    ''' refresh thread is stopped.
    ''' </summary>
    Private Shared Sub ShowEncyclopedia(ByRef screen As ResultsScreen)
        HideAllControls(screen)
        StopRowRefreshThread(screen)
        For Each tab As PictureBox In New PictureBox() {screen.SearchTab, screen.MailTab, screen.MusicTab, screen.EncyclopediaTab, screen.QuickLaunchTab}
            tab.Visible = True
            tab.Enabled = True
        Next
        If IsNothing(misc.encyclopediascreen) Then
            misc.encyclopediascreen = New Aera
            misc.encyclopediascreen.Location = New Point(0, 0)
            screen.Controls.Add(misc.encyclopediascreen)
        End If
        misc.encyclopediascreen.Visible = True
        misc.encyclopediascreen.Enabled = True
    End Sub
End Class
