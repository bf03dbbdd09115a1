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
        If IsNothing(misc.encyclopedia) Then
            misc.encyclopedia = New Aera
            misc.encyclopedia.Location = New Point(0, 0)
            screen.Controls.Add(misc.encyclopedia)
        End If
        misc.encyclopedia.Visible = True
        misc.encyclopedia.Enabled = True
    End Sub
End Class
