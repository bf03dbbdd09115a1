Partial Public Class TabModes

    ''' <summary>
    ''' Encyclopedia mode: the screen shows only the encyclopedia screen, created on first use.
    ''' </summary>
    Private Shared Sub í(ByRef screen As âï)
        HideAllControls(screen)
        If IsNothing(misc.firefox) Then
            misc.firefox = New Aera
            misc.firefox.Location = New Point(0, 0)
            screen.Controls.Add(misc.firefox)
        End If
        misc.firefox.Visible = True
        misc.firefox.Enabled = True
    End Sub
End Class
