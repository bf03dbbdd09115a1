''' <summary>
''' Search bar flags that have no other name.
''' </summary>
Module BarFlags
    Public nosco As Boolean = False
    Public keepvisible As Boolean = False
    ''' <summary>True while the music player plays a song.</summary>
    Public musicplaying As Boolean = False

    ''' <summary>
    ''' Shows the player's elapsed time, mm:ss in the digits DigitImages, in its time box ElapsedTimeBox.
    ''' </summary>
    Public Sub ShowElapsedTime(ByRef player As ResultsScreen, ByVal seconds As Integer)
        Dim digits As String = ((seconds \ 60) Mod 100).ToString("00") & (seconds Mod 60).ToString("00")
        Dim time As New Bitmap(36, 14)
        Dim g As Graphics = Graphics.FromImage(time)
        For i As Integer = 0 To 3
            g.DrawImage(player.DigitImages(CInt(Val(digits(i)))), i * 9, 0, 9, 14)
        Next
        g.Dispose()
        player.ElapsedTimeBox.Image = time
    End Sub
End Module
