Option Explicit On

Partial Public Class TabModes

    ''' <summary>
    ''' The overview (mode 0): under each category bar that ShowResultBar places, 84 pixels apart
    ''' from y 70, two rows, twelve in all.
    ''' </summary>
    Private Shared Function ShowOverview(ByRef screen As ResultsScreen) As Integer
        Dim index As Integer = ShowSearchResults(screen)
        Dim top As Integer
        screen.ResultsScrollBar.Visible = False
        For index = 0 To 14
            If index < 12 Then
                top = 94 + 84 * (index \ 2) + 32 * (index Mod 2)
                screen.TitleLabels(index).Location = New Point(35, top)
                screen.DetailLabels(index).Location = New Point(27, top + 14)
                screen.CheckMarks(index).Location = New Point(7, top - 2)
            Else
                screen.TitleLabels(index).Visible = False
                screen.DetailLabels(index).Visible = False
                screen.CheckMarks(index).Visible = False
            End If
        Next
        screen.StartRows()
        Return 12
    End Function

    ''' <summary>
    ''' The music player (mode 10): the player on top and, below it, fifteen one-line rows of the
    ''' playlist that the media catalog search fills.
    ''' </summary>
    Private Shared Function ShowMusicPlayer(ByRef screen As ResultsScreen) As Integer
        Dim index As Integer
        HideAllControls(screen)
        EnterMusicMode(screen)
        For Each trackLabel As Label In screen.TrackLabels
            trackLabel.Visible = True
            trackLabel.BringToFront()
        Next
        screen.SpareTrackLabel.Visible = False
        screen.GetMusicBackground().Visible = True
        screen.GetMusicBackground().SendToBack()
        For index = 0 To 14
            screen.TitleLabels(index).Location = New Point(27, 212 + 23 * index)
            screen.TitleLabels(index).Text = ""
            screen.TitleLabels(index).ForeColor = System.Drawing.Color.Snow
            screen.TitleLabels(index).BackColor = System.Drawing.Color.Black
            screen.TitleLabels(index).Image = Nothing
            screen.TitleLabels(index).Visible = True
            screen.TitleLabels(index).Enabled = True
        Next
        screen.ResultsScrollBar.Value = 0
        screen.StartRows()
        Return 15
    End Function
End Class
