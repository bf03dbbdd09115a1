''' <summary>
''' The results screen, panel 2 under the bar. It shows the rows of SearchData.Results in TitleLabels (title), DetailLabels
''' (detail) and CheckMarks (check), paged by the scroll bar ResultsScrollBar; the tabs at the top switch the mode
''' (TabModes.SwitchMode), and the same rows serve as the music player's playlist. The preview
''' pop-up (AttractionPanel) sits under it.
''' </summary>
Public Class ResultsScreen
    Inherits System.Windows.Forms.Form

    ''' <summary>The category bars of the overview, by catalog index; slot 2 stays empty.</summary>
    Public Shared OverviewBars(6) As PictureBox

    Public TitleLabels(14) As Label
    Public DetailLabels(14) As Label
    Public CheckMarks(14) As PictureBox
    ''' <summary>Number of rows the current mode shows.</summary>
    Public VisibleRowCount As Integer = 0
    Public WithEvents ResultsScrollBar As New VScrollBar
    ''' <summary>The filter box at the top; typing in the bar clears it, Tab from the bar reaches it.</summary>
    Public WithEvents FilterBox As New TextBox
    Public WithEvents SearchTab As New PictureBox
    Public WithEvents MailTab As New PictureBox
    Public WithEvents MusicTab As New PictureBox
    Public WithEvents EncyclopediaTab As New PictureBox
    Public WithEvents QuickLaunchTab As New PictureBox
    ''' <summary>Backdrop of the top and of the rows.</summary>
    Public TabBackground As New PictureBox
    Public ResultsBackground As New PictureBox
    ''' <summary>How many rows were found.</summary>
    Public RowCountLabel As New Label
    Public WithEvents SelectAllLabel As New Label
    Public WithEvents DeleteSelectedLabel As New Label
    Private categoryBars(6) As PictureBox

    ' The music player: play button, volume bar, elapsed time, track labels and the other
    ' buttons of its panel.
    Public WithEvents PlayButton As New PictureBox
    Public VolumeBar As New PictureBox
    Public ElapsedTimeBox As New PictureBox
    Public íí As New PictureBox
    Public íî As New PictureBox
    Public íñ As New PictureBox
    Public íù As New PictureBox
    Public êù As New PictureBox
    Private musicBackground As New PictureBox
    Public SongLabel As New Label
    Public ArtistLabel As New Label
    Public AlbumLabel As New Label
    Public YearLabel As New Label
    Public TrackNumberLabel As New Label
    Public SpareTrackLabel As New Label
    Public TrackLabels(5) As Label
    Public DigitImages(9) As Bitmap
    Public FrameImages(11) As Image
    ''' <summary>The highlighted tab, and the image it takes back when another is chosen.</summary>
    Public HighlightedTab As PictureBox
    Public HighlightedTabDisabledImage As Bitmap
    ''' <summary>The playing thread, 1 while playing, and the playlist index of the track.</summary>
    Public PlayThread As System.Threading.Thread
    Public IsPlaying As Integer = 0
    Public TrackIndex As Integer = 0

    ''' <summary>The row refresh thread; it runs while StopRowRefresh is 0.</summary>
    Public RowRefreshThread As System.Threading.Thread
    Public StopRowRefresh As Integer = 0

    Public AttractionPanel As Form6

    Public Sub New()
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Me.ShowInTaskbar = False
        Me.BackColor = Color.Black
        Me.StartPosition = FormStartPosition.Manual
        Me.ClientSize = New Size(264, 636)
        Dim i As Integer
        Dim tabs() As PictureBox = {SearchTab, MailTab, MusicTab, EncyclopediaTab, QuickLaunchTab}
        For i = 0 To 4
            tabs(i).Location = New Point(4 + 34 * i, 602)
            tabs(i).Size = New Size(32, 32)
            tabs(i).SizeMode = PictureBoxSizeMode.StretchImage
            tabs(i).Cursor = Cursors.Hand
            Me.Controls.Add(tabs(i))
        Next
        For i = 0 To 14
            TitleLabels(i) = New Label
            TitleLabels(i).Size = New Size(210, 14)
            TitleLabels(i).Cursor = Cursors.Hand
            TitleLabels(i).Tag = i
            AddHandler TitleLabels(i).Click, AddressOf Row_Click
            AddHandler TitleLabels(i).MouseEnter, AddressOf Row_MouseEnter
            AddHandler TitleLabels(i).MouseLeave, AddressOf Row_MouseLeave
            DetailLabels(i) = New Label
            DetailLabels(i).Size = New Size(218, 12)
            CheckMarks(i) = New PictureBox
            CheckMarks(i).Size = New Size(16, 16)
            CheckMarks(i).BackgroundImageLayout = ImageLayout.Stretch
            CheckMarks(i).Tag = i
            AddHandler CheckMarks(i).Click, AddressOf Check_Click
            Me.Controls.Add(TitleLabels(i))
            Me.Controls.Add(DetailLabels(i))
            Me.Controls.Add(CheckMarks(i))
        Next
        For i = 0 To 6
            If i <> 2 Then
                categoryBars(i) = New PictureBox
                categoryBars(i).Size = New Size(264, 22)
                categoryBars(i).SizeMode = PictureBoxSizeMode.StretchImage
                categoryBars(i).Cursor = Cursors.Hand
                categoryBars(i).Tag = i
                AddHandler categoryBars(i).Click, AddressOf Bar_Click
                AddHandler categoryBars(i).MouseEnter, AddressOf Bar_MouseEnter
                AddHandler categoryBars(i).MouseLeave, AddressOf Bar_MouseLeave
                Me.Controls.Add(categoryBars(i))
            End If
        Next
        FilterBox.Location = New Point(22, 38)
        FilterBox.Size = New Size(220, 20)
        ResultsScrollBar.Location = New Point(247, 90)
        ResultsScrollBar.Size = New Size(17, 480)
        ResultsScrollBar.Minimum = 0
        RowCountLabel.Location = New Point(210, 580)
        RowCountLabel.AutoSize = True
        RowCountLabel.ForeColor = Color.Gray
        For Each lbl As Label In New Label() {SelectAllLabel, DeleteSelectedLabel}
            lbl.AutoSize = True
            lbl.ForeColor = Color.White
            lbl.BackColor = Color.Transparent
            lbl.Cursor = Cursors.Hand
        Next
        DeleteSelectedLabel.Location = New Point(110, 580)
        PlayButton.SizeMode = PictureBoxSizeMode.StretchImage
        PlayButton.Cursor = Cursors.Hand
        VolumeBar.Location = New Point(180, 180)
        VolumeBar.Size = New Size(62, 12)
        ElapsedTimeBox.Location = New Point(180, 150)
        ElapsedTimeBox.Size = New Size(36, 14)
        musicBackground.Location = New Point(0, 110)
        musicBackground.Size = New Size(264, 98)
        musicBackground.SizeMode = PictureBoxSizeMode.StretchImage
        musicBackground.Image = My.Resources.music_background
        For Each lbl As Label In New Label() {SongLabel, ArtistLabel, AlbumLabel, YearLabel, TrackNumberLabel, SpareTrackLabel}
            lbl.AutoSize = True
            lbl.ForeColor = Color.White
            lbl.BackColor = Color.Transparent
        Next
        TabBackground.Location = New Point(0, 600)
        TabBackground.Size = New Size(264, 36)
        TabBackground.BackColor = Color.Black
        ResultsBackground.Location = New Point(0, 0)
        ResultsBackground.Size = New Size(264, 636)
        ResultsBackground.Image = My.Resources.search_results_bar
        Me.Controls.AddRange(New Control() {FilterBox, ResultsScrollBar, RowCountLabel, SelectAllLabel, DeleteSelectedLabel, PlayButton, VolumeBar, ElapsedTimeBox, íí, íî, íñ, íù, êù, SongLabel, ArtistLabel, AlbumLabel, YearLabel, TrackNumberLabel, SpareTrackLabel, musicBackground, TabBackground, ResultsBackground})
        ' Leaving the screen, from itself or from any of its controls, is leaving the bar.
        AddHandler Me.MouseLeave, AddressOf Screen_MouseLeave
        For Each ctl As Control In Me.Controls
            AddHandler ctl.MouseLeave, AddressOf Screen_MouseLeave
        Next
        TabModes.HideAllControls(Me)
        MusicPlayer.LoadDigitImages(Me)
        MusicPlayer.CollectTrackLabels(Me)
        MusicPlayer.LoadFrameImages(Me)
    End Sub

    Private Sub ResultsScreen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The pop-up places itself under this screen, so it is made once the screen is in its place.
        Me.Location = New Point(Form1.Location.X + 5, Form1.Location.Y + 41)
        AttractionPanel = New Form6
        TabModes.UpdateTabBitmaps(Me)
        TabModes.SwitchMode(0)
        Me.BeginInvoke(New MethodInvoker(AddressOf Me.Hide))
    End Sub

    Public Function ApplicationsBar() As PictureBox
        Return categoryBars(0)
    End Function
    Public Function MediaBar() As PictureBox
        Return categoryBars(1)
    End Function
    Public Function DocumentsBar() As PictureBox
        Return categoryBars(3)
    End Function
    Public Function ImagesBar() As PictureBox
        Return categoryBars(4)
    End Function
    Public Function MiscellaneousBar() As PictureBox
        Return categoryBars(5)
    End Function
    Public Function FoldersBar() As PictureBox
        Return categoryBars(6)
    End Function
    Public Function GetMusicBackground() As PictureBox
        Return musicBackground
    End Function
    Public Function GetPlayButton() As PictureBox
        Return PlayButton
    End Function

    ''' <summary>
    ''' Shows the bar of catalog iIndex at location; the search thread calls it, so the screen's
    ''' own thread does the work.
    ''' </summary>
    Public Shared Sub ShowCategoryBar(ByVal iIndex As Integer, ByVal location As Point)
        If IsNothing(OverviewBars(iIndex)) Then Exit Sub
        AppState.MainForm.frm_preview.Invoke(New MethodInvoker(Sub()
                                                OverviewBars(iIndex).Location = location
                                                OverviewBars(iIndex).Image = TabModes.TabImages(iIndex)
                                                OverviewBars(iIndex).Visible = True
                                                OverviewBars(iIndex).Enabled = True
                                                OverviewBars(iIndex).BringToFront()
                                            End Sub))
    End Sub

    ''' <summary>
    ''' Starts the thread that shows the rows again whenever AppState.HasUpdates says the list changed.
    ''' </summary>
    Public Sub StartRows()
        If Not IsNothing(RowRefreshThread) AndAlso RowRefreshThread.IsAlive Then Exit Sub
        StopRowRefresh = 0
        AppState.RowLoopRunning = True
        RowRefreshThread = New System.Threading.Thread(AddressOf RowLoop)
        RowRefreshThread.IsBackground = True
        RowRefreshThread.Start()
    End Sub

    Private Sub RowLoop()
        Do While StopRowRefresh = 0 And AppState.IsRunning
            If AppState.HasUpdates And Me.IsHandleCreated Then
                AppState.HasUpdates = False
                Me.Invoke(New MethodInvoker(AddressOf ShowRows))
            End If
            System.Threading.Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>
    ''' Fills the VisibleRowCount rows from SearchData.Results, from the scroll bar's position on.
    ''' </summary>
    Public Sub ShowRows()
        Dim first As Integer = 0
        ' The search thread refills SearchData.Results meanwhile, so the rows come from a copy of it.
        Dim rows() As Object
        Try
            rows = SearchData.Results.ToArray()
        Catch
            Exit Sub
        End Try
        Dim count As Integer = rows.Length
        If ResultsScrollBar.Visible Then
            ResultsScrollBar.Maximum = Math.Max(0, count - 1)
            first = ResultsScrollBar.Value
        End If
        For i As Integer = 0 To VisibleRowCount - 1
            Dim row As SearchResult = Nothing
            If first + i < count Then row = CType(rows(first + i), SearchResult)
            If IsNothing(row) Then
                TitleLabels(i).Text = ""
                DetailLabels(i).Text = ""
                CheckMarks(i).Visible = False
            Else
                TitleLabels(i).Text = row.Title
                DetailLabels(i).Text = row.Detail
                CheckMarks(i).Visible = AppState.Mode <> 10 And Not (row.ItemType = 19 Or row.ItemType = 13 Or row.ItemType = 14)
                ' A checked row shows the check; an unchecked one an empty box.
                CheckMarks(i).BackColor = If(row.IsSelected, Color.Transparent, Color.DimGray)
                CheckMarks(i).BackgroundImage = If(row.IsSelected, My.Resources.check, Nothing)
            End If
        Next
        RowCountLabel.Text = (CatalogSearch.iResultIndex + 1) & " rows"
    End Sub

    Private Function RowAt(ByVal sender As Object) As SearchResult
        Dim index As Integer = CInt(sender.Tag)
        If ResultsScrollBar.Visible Then index += ResultsScrollBar.Value
        If index < SearchData.Results.Count Then Return CType(SearchData.Results(index), SearchResult)
        Return Nothing
    End Function

    Private Sub Row_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim row As SearchResult = RowAt(sender)
        If IsNothing(row) Then Exit Sub
        Try
            If row.ItemType = 6 Or row.ItemType = 7 Then
                Search._open(row.ItemType, row)
            ElseIf row.ItemType = 19 Or row.ItemType = 13 Or row.ItemType = 14 Then
            ElseIf AppState.Mode = 10 Then
                ' In the player a row chooses the track.
                TrackIndex = SearchData.Results.IndexOf(row)
                MusicPlayer.ShowTrackInfo(Me, TrackIndex)
            ElseIf row.ItemType = 5 Then
                Process.Start(row.Folder)
            Else
                Process.Start(row.Folder & row.Title)
            End If
        Catch
        End Try
    End Sub

    Private Sub Check_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim row As SearchResult = RowAt(sender)
        If IsNothing(row) Then Exit Sub
        row.IsSelected = Not row.IsSelected
        ShowRows()
    End Sub

    ''' <summary>
    ''' The pointer on a row shows the preview of its file, by its kind.
    ''' </summary>
    Private Sub Row_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        Dim row As SearchResult = RowAt(sender)
        If IsNothing(row) Then Exit Sub
        If row.ItemType = 19 Or row.ItemType = 13 Or row.ItemType = 14 Or row.ItemType = 6 Or row.ItemType = 7 Then Exit Sub
        Dim path As String = row.Folder & row.Title
        ' Set first: the music preview's player runs while it is set.
        AppState.ShowPreview = True
        Dim extension As String = System.IO.Path.GetExtension(row.Title).TrimStart(".").ToLower
        If row.ItemType = 5 Then
            AttractionPanel.folderpreviewshow(row.Folder)
        ElseIf Array.IndexOf(New String() {"jpg", "jpeg", "png", "bmp", "gif", "tif", "tiff"}, extension) >= 0 Then
            AttractionPanel.imagepreview(path)
        ElseIf extension = "exe" Then
            AttractionPanel.applicationpreview(path)
        ElseIf extension = "mp3" Or extension = "wma" Then
            AttractionPanel.musicpreview(path, extension)
        ElseIf Array.IndexOf(New String() {"avi", "mpg", "mpeg", "wmv", "mov", "mp4", "mkv", "divx"}, extension) >= 0 Then
            AttractionPanel.moviepreview(path)
        ElseIf Array.IndexOf(New String() {"txt", "xml", "html", "htm", "rtf", "ini", "log", "csv"}, extension) >= 0 Then
            AttractionPanel.textpreview(path)
        Else
            AppState.ShowPreview = False
            Exit Sub
        End If
        AttractionPanel.Location = New Point(Me.Location.X - 5, Me.Location.Y + Me.Height + 5)
    End Sub

    Private Sub Row_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        AppState.ShowPreview = False
    End Sub

    Friend Sub Screen_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        If Not AppState.MainForm.PointerOnBar() Then AppState.MainForm.Form1_MouseLeave(sender, e)
    End Sub

    Private Sub Bar_Click(ByVal sender As Object, ByVal e As EventArgs)
        TabModes.SwitchMode(CInt(sender.Tag) + 1)
    End Sub

    Private Sub Bar_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        sender.Image = TabModes.TabEnterImages(CInt(sender.Tag))
    End Sub

    Private Sub Bar_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        sender.Image = TabModes.TabImages(CInt(sender.Tag))
    End Sub

    Private Sub SearchTab_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SearchTab.Click
        TabModes.SwitchMode(0)
    End Sub
    Private Sub MailTab_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MailTab.Click
        TabModes.SwitchMode(8)
    End Sub
    Private Sub MusicTab_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MusicTab.Click
        TabModes.SwitchMode(10)
    End Sub
    Private Sub EncyclopediaTab_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EncyclopediaTab.Click
        TabModes.SwitchMode(11)
    End Sub
    Private Sub QuickLaunchTab_Click(ByVal sender As Object, ByVal e As EventArgs) Handles QuickLaunchTab.Click
        TabModes.SwitchMode(12)
    End Sub

    ''' <summary>
    ''' The filter of the search ("@d" a drive, "@text" a folder, "-text" a name left out, "a or b")
    ''' runs the search again with the bar's query.
    ''' </summary>
    Private Sub FilterBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FilterBox.TextChanged
        If FilterBox.Focused And (AppState.Mode < 8 Or AppState.Mode = 10) Then
            Dim search As New AppState
            search.BeginSearch(AppState.MainForm.frm_search.TextBox1.Text, FilterBox.Text)
        End If
    End Sub

    Private Sub ResultsScrollBar_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ResultsScrollBar.ValueChanged
        ShowRows()
    End Sub

    ''' <summary>
    ''' "Select All" checks every row; in the player the same label writes the playlist.
    ''' </summary>
    Private Sub SelectAllLabel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SelectAllLabel.Click
        If AppState.Mode = 10 Then
            Dim dialog As New SaveFileDialog
            dialog.Filter = "M3U playlist|*.m3u"
            If dialog.ShowDialog() = DialogResult.OK Then WritePlaylist(dialog.FileName)
        Else
            For Each row As SearchResult In SearchData.Results
                If Not (row.ItemType = 19 Or row.ItemType = 13 Or row.ItemType = 14) Then row.IsSelected = True
            Next
            ShowRows()
        End If
    End Sub

    Public Sub WritePlaylist(ByVal fileName As String)
        Dim writer As New System.IO.StreamWriter(fileName)
        For Each row As SearchResult In SearchData.Results
            If row.ItemType <> 19 Then writer.WriteLine(row.Folder & row.Title)
        Next
        writer.Close()
    End Sub

    ''' <summary>
    ''' Deletes the files and folders of the checked rows, and drops their rows.
    ''' </summary>
    Private Sub DeleteSelectedLabel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteSelectedLabel.Click
        For Each row As SearchResult In SearchData.Results.ToArray()
            If row.IsSelected Then
                Try
                    If row.ItemType = 5 Then
                        System.IO.Directory.Delete(row.Folder, True)
                    Else
                        System.IO.File.Delete(row.Folder & row.Title)
                    End If
                    ' The overview lays its rows out by position: there a spacer takes the row's place.
                    If AppState.Mode = 0 Then
                        SearchData.Results(SearchData.Results.IndexOf(row)) = New SearchResult With {.ItemType = 19}
                    Else
                        SearchData.Results.Remove(row)
                        CatalogSearch.iResultIndex -= 1
                    End If
                Catch
                End Try
            End If
        Next
        ShowRows()
    End Sub

    ''' <summary>
    ''' Plays the chosen track, or stops the one playing.
    ''' </summary>
    Private Sub PlayButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PlayButton.Click
        If IsPlaying = 0 Then
            If TrackIndex >= SearchData.Results.Count Then Exit Sub
            IsPlaying = 1
            BarFlags.musicplaying = True
            PlayThread = New System.Threading.Thread(AddressOf PlayTrack)
            PlayThread.IsBackground = True
            PlayThread.Start(CType(SearchData.Results(TrackIndex), SearchResult))
        Else
            IsPlaying = 0
        End If
    End Sub

    Private Sub PlayTrack(ByVal track As Object)
        Dim frame As Integer = 0
        Try
            SearchData.TrackAudio = New Microsoft.DirectX.AudioVideoPlayback.Audio(track.Folder & track.Title)
            SearchData.TrackAudio.Play()
            Do While IsPlaying = 1 And SearchData.TrackAudio.Playing And AppState.IsRunning
                Me.Invoke(New MethodInvoker(Sub()
                                                ShowElapsedTime(Me, CInt(Math.Floor(SearchData.TrackAudio.CurrentPosition)))
                                                musicBackground.Image = FrameImages(frame Mod 12)
                                            End Sub))
                frame += 1
                System.Threading.Thread.Sleep(250)
            Loop
            SearchData.TrackAudio.Stop()
        Catch
        End Try
        IsPlaying = 0
        BarFlags.musicplaying = False
        Me.Invoke(New MethodInvoker(Sub()
                                        ShowElapsedTime(Me, 0)
                                        musicBackground.Image = My.Resources.music_background
                                    End Sub))
    End Sub

    Public Sub Closeall()
        StopRowRefresh = 1
        Me.Owner = Nothing
        AttractionPanel.Form6close()
        Me.Close()
    End Sub

    ''' <summary>Opening the panel leaves the focus in the bar's search box.</summary>
    Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' &H80 is WS_EX_TOOLWINDOW, as for the bar.
            cp.ExStyle = cp.ExStyle Or &H80
            Return cp
        End Get
    End Property
End Class
