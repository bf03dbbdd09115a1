Option Explicit On
Option Strict On

Module âô

    ''' <summary>
    ''' Drawing through CreateGraphics is not kept. The bar disappears on the control's next repaint
    ''' and must be drawn again.
    ''' </summary>
    Public Sub è(ByRef player As âï)
        Try
            Dim g As Graphics = player.êé.CreateGraphics
            Dim barWidth As Integer = dataentry.volume
            ' Here / gives a Double, so the fraction is kept until Floor. 3000 gives 29 pixels and
            ' 6000 gives the full 58.
            barWidth = CInt(Math.Floor(barWidth / 6000 * 58))
            ' volume bar is 58 pixels wide
            g.DrawImage(My.Resources.volume_bar, 2, 7, barWidth, 4)
            g.Dispose()
        Catch
        End Try
    End Sub

    Public Sub â(ByRef player As âï, ByVal index As Integer)

        Dim filePath As String
        Dim track As âë
        Try

            ' A ne of -1 marks an empty playlist, and the Else branch then blanks all six labels.
            If Not (CatalogSearch.iResultIndex = -1) Then
                'if not first song load

                dataentry.reset()        'reset metadata variables

                track = CType(ù.í.Item(index), âë)

                filePath = String.Copy(track.â & track.è)

                ' The extension compare ignores case, so ".MP3" also takes the first branch. A
                ' path with no dot makes Substring throw, and the empty Catch then leaves the
                ' labels as they were.
                If String.Compare(".mp3", filePath.Substring(filePath.LastIndexOf(".")), True) = 0 Then
                    dataentry.mp3(filePath, True)
                Else

                    wmaentry.wma(filePath)
                End If

                'if we didnt pick up the title from the id tag, then use the filename
                If String.Compare(dataentry.song, "", True) = 0 Then
                    dataentry.song = filePath.Substring(filePath.LastIndexOf(System.IO.Path.DirectorySeparatorChar) + 1)
                Else
                End If

                ' A title over 30 characters becomes 27 characters plus "...", 30 in total. Artist
                ' and album become 32 characters plus "...", 35 in total.
                If dataentry.song.Length > 30 Then
                    dataentry.song = dataentry.song.Substring(0, 27) + "..."
                End If

                If dataentry.artist.Length > 36 Then
                    dataentry.artist = dataentry.artist.Substring(0, 32) + "..."
                End If

                If dataentry.album.Length > 36 Then
                    dataentry.album = dataentry.album.Substring(0, 32) + "..."
                End If

                player.ëó.Text = dataentry.song
                If Not dataentry.artist = "" Then
                    player.ëñ.Text = dataentry.artist
                Else
                    player.ëñ.Text = "Unknown Artist"
                End If

                If Not dataentry.album = "" Then
                    player.ëù.Text = dataentry.album
                Else
                    player.ëù.Text = "Unknown Album"
                End If

                If Not dataentry.year = "" Then
                    player.ëú.Text = dataentry.year
                Else
                    player.ëú.Text = "Unknown"
                End If

                If Not dataentry.track = "" Then
                    player.ëç.Text = dataentry.track
                Else
                    player.ëç.Text = "Unknown"
                End If

                player.ëÿ.Text = ""


            Else    'play called with nothing in playlist



                'clear metadata fields

                player.ëó.Text = ""
                player.ëñ.Text = ""
                player.ëù.Text = ""
                player.ëú.Text = ""
                player.ëç.Text = ""
                player.ëÿ.Text = ""
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub ì(ByRef player As âï)
        'Digit graphics
        Try
            player.lk(0) = New Bitmap(My.Resources._0_media)
            player.lk(1) = New Bitmap(My.Resources._1_media)
            player.lk(2) = New Bitmap(My.Resources._2_media)
            player.lk(3) = New Bitmap(My.Resources._3_media)
            player.lk(4) = New Bitmap(My.Resources._4_media)
            player.lk(5) = New Bitmap(My.Resources._5_media)
            player.lk(6) = New Bitmap(My.Resources._6_media)
            player.lk(7) = New Bitmap(My.Resources._7_media)
            player.lk(8) = New Bitmap(My.Resources._8_media)
            player.lk(9) = New Bitmap(My.Resources._9_media)
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Keep this order in step with any code that reaches these labels through lj.
    ''' </summary>
    Public Sub ã(ByRef player As âï)
        ' Create array of metadata labels
        player.lj(0) = player.ëó
        player.lj(1) = player.ëñ
        player.lj(2) = player.ëù
        player.lj(3) = player.ëú
        player.lj(4) = player.ëç
        player.lj(5) = player.ëÿ

    End Sub

    Public Sub ý(ByRef player As âï)
        ' frame images
        Try
            ' lh(0) to lh(11) hold frame_01 to frame_12, one less than the resource number.
            player.lh(0) = My.Resources.frame_01
            player.lh(1) = My.Resources.frame_02
            player.lh(2) = My.Resources.frame_03
            player.lh(3) = My.Resources.frame_04
            player.lh(4) = My.Resources.frame_05
            player.lh(5) = My.Resources.frame_06
            player.lh(6) = My.Resources.frame_07
            player.lh(7) = My.Resources.frame_08
            player.lh(8) = My.Resources.frame_09
            player.lh(9) = My.Resources.frame_10
            player.lh(10) = My.Resources.frame_11
            player.lh(11) = My.Resources.frame_12
        Catch
        End Try
    End Sub

End Module
