Option Explicit On

Partial Public Class TabModes

    ''' <summary>
    ''' The overview (mode 0): under each category bar that ShowResultBar places, 84 pixels apart
    ''' from y 70, two rows, twelve in all.
    ''' </summary>
    Private Shared Function ì(ByRef screen As âï) As Integer
        Dim index As Integer = ShowSearchResults(screen)
        Dim top As Integer
        screen.íý.Visible = False
        For index = 0 To 14
            If index < 12 Then
                top = 94 + 84 * (index \ 2) + 32 * (index Mod 2)
                screen.lf(index).Location = New Point(35, top)
                screen.lg(index).Location = New Point(27, top + 14)
                screen.li(index).Location = New Point(7, top - 2)
            Else
                screen.lf(index).Visible = False
                screen.lg(index).Visible = False
                screen.li(index).Visible = False
            End If
        Next
        screen.StartRows()
        Return 12
    End Function

    ''' <summary>
    ''' The music player (mode 10): the player on top and, below it, fifteen one-line rows of the
    ''' playlist that the media catalog search fills.
    ''' </summary>
    Private Shared Function ò(ByRef screen As âï) As Integer
        Dim index As Integer
        HideAllControls(screen)
        EnterMusicMode(screen)
        For Each trackLabel As Label In screen.lj
            trackLabel.Visible = True
            trackLabel.BringToFront()
        Next
        screen.ëÿ.Visible = False
        screen.getbackgroundbutton().Visible = True
        screen.getbackgroundbutton().SendToBack()
        For index = 0 To 14
            screen.lf(index).Location = New Point(27, 212 + 23 * index)
            screen.lf(index).Text = ""
            screen.lf(index).ForeColor = System.Drawing.Color.Snow
            screen.lf(index).BackColor = System.Drawing.Color.Black
            screen.lf(index).Image = Nothing
            screen.lf(index).Visible = True
            screen.lf(index).Enabled = True
        Next
        screen.íý.Value = 0
        screen.StartRows()
        Return 15
    End Function
End Class
