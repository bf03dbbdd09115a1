' Fills parts of a ResultsScreen: draws its volume bar, shows tag data for one search result in
' six labels, loads digit and frame images and gathers the labels into TrackLabels. ShowTrackInfo
' resets dataentry, then calls dataentry.mp3 or wmaentry.wma depending on the file extension. It
' then trims dataentry's fields and copies them into the labels. Every routine except
' CollectTrackLabels discards any exception it raises, so a failure leaves the screen partly
' updated.
Option Explicit On
Option Strict On

Module MusicPlayer

    Public Sub DrawVolumeBar(ByRef player As ResultsScreen)
        Try
            Dim g As Graphics = player.VolumeBar.CreateGraphics
            ' The / division is floating point, so Floor scales the volume to 0..58 pixels: 3000
            ' gives 3000 / 6000 * 58 = 29, and 6000 gives 58.
            Dim barWidth As Integer = dataentry.volume
            barWidth = CInt(Math.Floor(barWidth / 6000 * 58))
            ' volume bar is 58 pixels wide
            g.DrawImage(My.Resources.volume_bar, 2, 7, barWidth, 4)
            g.Dispose()
        Catch
        End Try
    End Sub

    Public Sub ShowTrackInfo(ByRef player As ResultsScreen, ByVal index As Integer)

        Dim filePath As String
        Dim track As SearchResult
        Try

            ' An iResultIndex of -1 marks an empty playlist, and the Else branch then blanks all six labels.
            If Not (CatalogSearch.iResultIndex = -1) Then
                'if not first song load

                dataentry.reset()        'reset metadata variables

                ' An index outside Results throws, and the Catch then leaves every label as it
                ' was.
                track = CType(SearchData.Results.Item(index), SearchResult)

                ' Folder and Title are joined with no separator, so Folder must already end with
                ' one for the path to be valid.
                filePath = String.Copy(track.Folder & track.Title)

                ' The extension is everything from the last dot and is compared
                ' case-insensitively. A path with no dot gives LastIndexOf -1, Substring(-1)
                ' throws, and no label changes.
                If String.Compare(".mp3", filePath.Substring(filePath.LastIndexOf(".")), True) = 0 Then
                    dataentry.mp3(filePath, True)
                Else

                    ' Every extension other than .mp3 goes to wmaentry.wma, yet the labels below
                    ' still read dataentry.
                    wmaentry.wma(filePath)
                End If

                'if we didnt pick up the title from the id tag, then use the filename
                If String.Compare(dataentry.song, "", True) = 0 Then
                    ' Falls back to the file name after the last separator; with no separator,
                    ' LastIndexOf gives -1 and the whole path is used.
                    dataentry.song = filePath.Substring(filePath.LastIndexOf(System.IO.Path.DirectorySeparatorChar) + 1)
                Else
                End If

                ' Titles over 30 characters become 27 characters plus "...", so the result is
                ' exactly 30 long.
                If dataentry.song.Length > 30 Then
                    dataentry.song = dataentry.song.Substring(0, 27) + "..."
                End If

                ' Over 36 characters keeps 32 plus "...", giving 35, and the album below uses the
                ' same limits.
                If dataentry.artist.Length > 36 Then
                    dataentry.artist = dataentry.artist.Substring(0, 32) + "..."
                End If

                If dataentry.album.Length > 36 Then
                    dataentry.album = dataentry.album.Substring(0, 32) + "..."
                End If

                player.SongLabel.Text = dataentry.song
                ' An empty field shows a placeholder instead of a blank label; the year and track
                ' number below do the same with "Unknown".
                If Not dataentry.artist = "" Then
                    player.ArtistLabel.Text = dataentry.artist
                Else
                    player.ArtistLabel.Text = "Unknown Artist"
                End If

                If Not dataentry.album = "" Then
                    player.AlbumLabel.Text = dataentry.album
                Else
                    player.AlbumLabel.Text = "Unknown Album"
                End If

                If Not dataentry.year = "" Then
                    player.YearLabel.Text = dataentry.year
                Else
                    player.YearLabel.Text = "Unknown"
                End If

                If Not dataentry.track = "" Then
                    player.TrackNumberLabel.Text = dataentry.track
                Else
                    player.TrackNumberLabel.Text = "Unknown"
                End If

                ' This label is cleared in both branches and is never given track data.
                player.SpareTrackLabel.Text = ""


            Else    'play called with nothing in playlist



                'clear metadata fields

                player.SongLabel.Text = ""
                player.ArtistLabel.Text = ""
                player.AlbumLabel.Text = ""
                player.YearLabel.Text = ""
                player.TrackNumberLabel.Text = ""
                player.SpareTrackLabel.Text = ""
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Works like ClockGraphics.LoadDigits but uses the _media resources and stores them in
    ''' player.DigitImages. A failing load leaves that slot and the later ones unset.
    ''' </summary>
    Public Sub LoadDigitImages(ByRef player As ResultsScreen)
        'Digit graphics
        Try
            player.DigitImages(0) = New Bitmap(My.Resources._0_media)
            player.DigitImages(1) = New Bitmap(My.Resources._1_media)
            player.DigitImages(2) = New Bitmap(My.Resources._2_media)
            player.DigitImages(3) = New Bitmap(My.Resources._3_media)
            player.DigitImages(4) = New Bitmap(My.Resources._4_media)
            player.DigitImages(5) = New Bitmap(My.Resources._5_media)
            player.DigitImages(6) = New Bitmap(My.Resources._6_media)
            player.DigitImages(7) = New Bitmap(My.Resources._7_media)
            player.DigitImages(8) = New Bitmap(My.Resources._8_media)
            player.DigitImages(9) = New Bitmap(My.Resources._9_media)
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Keep this order in step with any code that reaches these labels through TrackLabels.
    ''' </summary>
    Public Sub CollectTrackLabels(ByRef player As ResultsScreen)
        ' Create array of metadata labels
        player.TrackLabels(0) = player.SongLabel
        player.TrackLabels(1) = player.ArtistLabel
        player.TrackLabels(2) = player.AlbumLabel
        player.TrackLabels(3) = player.YearLabel
        player.TrackLabels(4) = player.TrackNumberLabel
        player.TrackLabels(5) = player.SpareTrackLabel

    End Sub

    Public Sub LoadFrameImages(ByRef player As ResultsScreen)
        ' frame images
        Try
            ' FrameImages(0) to FrameImages(11) hold frame_01 to frame_12, one less than the resource number.
            player.FrameImages(0) = My.Resources.frame_01
            player.FrameImages(1) = My.Resources.frame_02
            player.FrameImages(2) = My.Resources.frame_03
            player.FrameImages(3) = My.Resources.frame_04
            player.FrameImages(4) = My.Resources.frame_05
            player.FrameImages(5) = My.Resources.frame_06
            player.FrameImages(6) = My.Resources.frame_07
            player.FrameImages(7) = My.Resources.frame_08
            player.FrameImages(8) = My.Resources.frame_09
            player.FrameImages(9) = My.Resources.frame_10
            player.FrameImages(10) = My.Resources.frame_11
            player.FrameImages(11) = My.Resources.frame_12
        Catch
        End Try
    End Sub

End Module
