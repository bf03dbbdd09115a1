' Switches the results window between modes chosen by an integer: 0 shows the overview, 1 to 7
' show search results, 8 mail, 10 music, 11 the encyclopedia and 12 quick launch. SwitchMode saves
' the query, calls the screen builder for the new mode, and undoes the quick launch screen when
' leaving mode 12. For search and music modes it then restarts the catalog search on a new thread,
' swaps the tab images and records the new mode in AppState.Mode. The builders share the fonts and
' tab bitmaps below and the flags in AppState and SearchData. HideAllControls runs before a layout
' is set up, because the setup code only turns controls on.
Option Explicit On

Partial Public Class TabModes

    ''' <summary>
    ''' Seven slots each, indices 0 to 6; UpdateTabBitmaps fills every slot except index 2.
    ''' </summary>
    Public Shared TabEnterImages(6) As Bitmap
    Public Shared TabImages(6) As Bitmap

    ''' <summary>
    ''' One Font object per style is shared by every result row. ShowSearchResults assigns these
    ''' objects to labels rather than copies, so they must not be disposed while rows are shown.
    ''' </summary>
    Private Shared DescriptionFont As New Font("Georgia", 6.5, FontStyle.Regular)
    Private Shared TitleFont As New Font("Arial", 7.75, FontStyle.Bold)

    Private Shared ConsoleFont As New Font("Lucida Console", 6.5, FontStyle.Regular)

    ''' <summary>
    ''' The whole switch is skipped unless AppState.âå and AppState.ì are both False.
    ''' VisibleRowCount is set only by the list builders for modes 0 to 10, so modes 11 and 12 keep
    ''' the previous count.
    ''' </summary>
    Public Shared Sub SwitchMode(ByVal mode As Integer)
        If Not AppState.âå And Not AppState.ì Then
            ' The box is read only in search or music modes, because in quick launch it holds
            ' "Quick Launch...", which must not become the saved query.
            If AppState.Mode < 8 Or AppState.Mode = 10 Then
                AppState.QueryText = AppState.MainForm.frm_search.TextBox1.Text
            End If
            If mode = 0 Then
                AppState.MainForm.frm_preview.VisibleRowCount = ShowOverview(AppState.MainForm.frm_preview)
            ElseIf mode > 0 And mode < 8 Then
                AppState.MainForm.frm_preview.VisibleRowCount = ShowSearchResults(AppState.MainForm.frm_preview)
            ElseIf mode = 8 Then
                AppState.MainForm.frm_preview.VisibleRowCount = ShowMail(AppState.MainForm.frm_preview)
            ElseIf mode = 10 Then
                AppState.MainForm.frm_preview.VisibleRowCount = ShowMusicPlayer(AppState.MainForm.frm_preview)
            ElseIf mode = 11 Then
                ShowEncyclopedia(AppState.MainForm.frm_preview)
            ElseIf mode = 12 Then
                ShowQuickLaunch(AppState.MainForm.frm_preview)
            End If
            ' Leaving quick launch undoes ShowQuickLaunch: its screen is hidden and the results
            ' screen is made opaque again.
            If AppState.Mode = 12 And Not mode = 12 Then
                AppState.MainForm.frm_properties.Opacity = 0
                AppState.MainForm.frm_preview.Opacity = 1
                SearchData.ResultsScreenShown = 1
            ElseIf SearchData.bd = 1 Then
                AppState.MainForm.ShowMain()
                AppState.MainForm.frm_preview.Opacity = 1
                SearchData.ResultsScreenShown = 1
                SearchData.bd = 0
            End If
            ' Only search and music modes rerun the query; modes 8, 11 and 12 reach AppState.Mode
            ' only at the end.
            If mode < 8 Or mode = 10 Then
                ' Coming from e-mail, encyclopedia or quick launch, ShowQuickLaunch may have disabled
                ' the box and filled it with "Quick Launch...", so it is cleared and enabled
                ' again.
                If AppState.Mode = 8 Or AppState.Mode > 10 Then
                    AppState.MainForm.frm_search.TextBox1.Text = ""
                    AppState.MainForm.frm_search.TextBox1.Enabled = True
                End If
                ' The mode is stored before any search thread starts, so AppState.Mode already
                ' holds the new mode while that search runs.
                AppState.Mode = mode
                If Not AppState.QueryText.Length = 0 Then
                    CatalogSearch.iResultIndex = -1
                    ' Comparison ignores case. For example, after mail mode the box was cleared
                    ' above while QueryText still holds "report", so "" differs and the box is
                    ' refilled with "report" without starting a thread here. If the box already
                    ' reads "Report", the thread is started at once.
                    If Not String.Compare(AppState.MainForm.frm_search.TextBox1.Text, AppState.QueryText, True) = 0 Then
                        AppState.MainForm.frm_search.TextBox1.Text = AppState.QueryText
                    Else
                        ' A running search is aborted and CatalogSearch.CloseCatalog is called before a new thread
                        ' starts, so only one thread is left in CatalogSearch.SearchThread.
                        If AppState.IsSearching Then
                            CatalogSearch.SearchThread.Abort()
                            CatalogSearch.CloseCatalog()
                            CatalogSearch.SearchThread = New Threading.Thread(AddressOf CatalogSearch.RunSearch)
                            CatalogSearch.SearchThread.Start()
                        Else
                            CatalogSearch.SearchThread = New Threading.Thread(AddressOf CatalogSearch.RunSearch)
                            CatalogSearch.SearchThread.Start()
                        End If
                    End If
                Else
                    ' An empty query starts no search; music mode instead puts "mp3 or wma" in the
                    ' box.
                    If mode = 10 Then
                        AppState.MainForm.frm_search.TextBox1.Text = "mp3 or wma"
                    End If
                End If
            End If
            ' The search tab looks active for modes below 8. Each other tab shows its enabled
            ' image only for its own mode, so exactly one of the mail, music, encyclopedia and
            ' quick launch tabs is lit, or none of them for modes below 8.
            If mode >= 8 Then
                AppState.MainForm.frm_preview.SearchTab.Image = My.Resources.insight_search_disabled
            Else
                AppState.MainForm.frm_preview.SearchTab.Image = My.Resources.insight_search_button
            End If
            If Not mode = 8 Then
                AppState.MainForm.frm_preview.MailTab.Image = My.Resources.outlook_disabled
            Else
                AppState.MainForm.frm_preview.MailTab.Image = My.Resources.outlook_enabled
            End If
            If Not mode = 10 Then
                AppState.MainForm.frm_preview.MusicTab.Image = My.Resources.music_disabled
            Else
                AppState.MainForm.frm_preview.MusicTab.Image = My.Resources.music_enabled
            End If
            If Not mode = 11 Then
                AppState.MainForm.frm_preview.EncyclopediaTab.Image = My.Resources.wiki_disabled
            Else
                AppState.MainForm.frm_preview.EncyclopediaTab.Image = My.Resources.wiki_enabled
            End If
            If Not mode = 12 Then
                AppState.MainForm.frm_preview.QuickLaunchTab.Image = My.Resources.maps_disabled
            Else
                AppState.MainForm.frm_preview.QuickLaunchTab.Image = My.Resources.quick_launch_enter
            End If
            ' Repeated here so that modes 8, 11 and 12, which skip the assignment above, are
            ' recorded too.
            AppState.Mode = mode
        End If
    End Sub

    ''' <summary>
    ''' Fills the shared OverviewBars array from the bar builders of the given screen. It also loads
    ''' the normal and hover images for each tab, using the same indices as OverviewBars, so index 2
    ''' is skipped in all three arrays.
    ''' </summary>
    Public Shared Sub UpdateTabBitmaps(ByRef screen As ResultsScreen)
        '/ Update the button tab bitmaps
        ResultsScreen.OverviewBars(0) = screen.ApplicationsBar()
        ResultsScreen.OverviewBars(1) = screen.MediaBar()
        ResultsScreen.OverviewBars(3) = screen.DocumentsBar()
        ResultsScreen.OverviewBars(4) = screen.ImagesBar()
        ResultsScreen.OverviewBars(5) = screen.MiscellaneousBar()
        ResultsScreen.OverviewBars(6) = screen.FoldersBar()
        TabImages(0) = My.Resources.Application_tab
        TabImages(1) = My.Resources.Media_Tab
        TabImages(3) = My.Resources.Documents_Tab
        TabImages(4) = My.Resources.Images_Tab
        TabImages(5) = My.Resources.Misc_Tab
        TabImages(6) = My.Resources.Folders_Tab

        TabEnterImages(0) = My.Resources.Application_tab_Enter
        TabEnterImages(1) = My.Resources.Media_Tab_Enter
        TabEnterImages(3) = My.Resources.Documents_Tab_Enter
        TabEnterImages(4) = My.Resources.Images_Tab_Enter
        TabEnterImages(5) = My.Resources.Misc_Tab_Enter
        TabEnterImages(6) = My.Resources.Folders_Tab_Enter
    End Sub

    ''' <summary>
    ''' Hides every control, restores the search layout and builds the result rows. It returns the
    ''' number of rows built, which SwitchMode stores as VisibleRowCount and which is also used as
    ''' the scroll bar page size.
    ''' </summary>
    Private Shared Function ShowSearchResults(ByRef screen As ResultsScreen) As Integer
        '////////////////////////////////////////////////////////////////////////////
        '//
        '// Set up the rows that hold the search results
        ' //
        '////////////////////////////////////////////////////////////////////////////
        CatalogSearch.iResultIndex = -1
        Dim top, index As Integer

        ' A copy of the resource image is made so it can be disposed once all rows have been
        ' cropped from it.
        Dim barImage As New Bitmap(My.Resources.search_results_bar)

        HideAllControls(screen)

        SetupSearchResultsScreen(screen)
        screen.ResultsScrollBar.Visible = True
        screen.ResultsScrollBar.Enabled = True
        screen.ResultsScrollBar.Value = 0
        screen.RowCountLabel.Visible = True
        screen.RowCountLabel.Enabled = True

        index = 0
        top = 94
        ' Rows start at 94 and step 32 while below 550, giving rows at 94, 126 ... 542. That is 15
        ' rows, indices 0 to 14, so TitleLabels, DetailLabels and CheckMarks need at least 15 entries.
        Do While top < 550
            screen.TitleLabels(index).Enabled = True
            screen.DetailLabels(index).Enabled = True
            screen.CheckMarks(index).Enabled = True
            screen.TitleLabels(index).Visible = True
            screen.DetailLabels(index).Visible = True
            screen.CheckMarks(index).Visible = True
            screen.TitleLabels(index).Text = ""
            screen.DetailLabels(index).Text = ""
            screen.DetailLabels(index).ForeColor = System.Drawing.Color.FromArgb(120, 120, 120)
            screen.TitleLabels(index).ForeColor = System.Drawing.Color.Snow
            screen.TitleLabels(index).Font = TitleFont
            screen.DetailLabels(index).Font = DescriptionFont
            screen.TitleLabels(index).BackColor = System.Drawing.Color.Black
            screen.DetailLabels(index).BackColor = System.Drawing.Color.Black
            screen.CheckMarks(index).BackColor = System.Drawing.Color.Transparent

            screen.CheckMarks(index).BackgroundImage = My.Resources.check
            screen.TitleLabels(index).Location = New Point(35, top)
            screen.DetailLabels(index).Location = New Point(27, (top + 14))
            ' The check mark sits 2 pixels above the title so it lines up with the title text.
            screen.CheckMarks(index).Location = New Point(7, top - 2)
            ' Each label gets its own crop of the bar image, taken at the label's own location, so
            ' its background matches the bar behind it. For example, row 0's title at (35, 94)
            ' gets pixels x 35 to 244 and y 94 to 113, and its detail label at (27, 108) gets a
            ' 218 by 12 strip.
            Dim bm As Bitmap = New Bitmap(210, 20)
            Dim gr As Graphics = Graphics.FromImage(bm)
            Dim cutArea As New Rectangle(screen.TitleLabels(index).Location.X, screen.TitleLabels(index).Location.Y, 210, 20)
            Dim pasteRec As New Rectangle(0, 0, 210, 20)
            gr.DrawImage(barImage, pasteRec, cutArea, GraphicsUnit.Pixel)
            gr.Dispose()
            screen.TitleLabels(index).Image = bm

            bm = New Bitmap(218, 12)
            gr = Graphics.FromImage(bm)
            cutArea = New Rectangle(screen.DetailLabels(index).Location.X, screen.DetailLabels(index).Location.Y, 218, 12)
            pasteRec = New Rectangle(0, 0, 218, 12)
            gr.DrawImage(barImage, pasteRec, cutArea, GraphicsUnit.Pixel)
            gr.Dispose()
            screen.DetailLabels(index).Image = bm

            top += 32
            index += 1
        Loop
        barImage.Dispose()
        ' With 15 rows, one page of scrolling moves exactly one screenful.
        screen.ResultsScrollBar.LargeChange = index

        Return index
    End Function

    ''' <summary>
    ''' Sets up the music layout. The Select All label is reused as the playlist link and moved to
    ''' the top, and the scroll bar is moved down to y 210 and shortened to 355, compared with y 90
    ''' and 480 in the search layout. The player controls and all tabs are then shown and enabled.
    ''' </summary>
    Private Shared Sub EnterMusicMode(ByRef screen As ResultsScreen)
        screen.SelectAllLabel.Enabled = True
        screen.SelectAllLabel.Text = "Create a .M3U playlist"
        screen.SelectAllLabel.Location = New Point(165, 2)
        screen.SelectAllLabel.Visible = True

        screen.ResultsScrollBar.Enabled = True
        ' Fixed at 15, the same row count that ShowSearchResults produces.
        screen.ResultsScrollBar.LargeChange = 15
        screen.ResultsScrollBar.Location = New Point(247, 210)
        screen.ResultsScrollBar.Size = New Size(17, 355)
        screen.ResultsScrollBar.Visible = True

        '// Show / Enable icons
        screen.íí.Enabled = True
        screen.íî.Enabled = True
        screen.PlayButton.Enabled = True
        screen.íñ.Enabled = True
        screen.íù.Enabled = True
        screen.êù.Enabled = True
        screen.VolumeBar.Enabled = True
        screen.SearchTab.Enabled = True
        screen.MusicTab.Enabled = True
        screen.EncyclopediaTab.Enabled = True
        screen.QuickLaunchTab.Enabled = True
        screen.MailTab.Visible = True
        screen.MailTab.Enabled = True
        screen.ElapsedTimeBox.Enabled = True
        screen.ElapsedTimeBox.Visible = True

        '// Show / Enable mp3 textboxes
        screen.íí.Visible = True
        screen.íî.Visible = True
        screen.PlayButton.Visible = True
        screen.íñ.Visible = True
        screen.íù.Visible = True
        screen.VolumeBar.Visible = True
        screen.SearchTab.Visible = True
        screen.MusicTab.Visible = True
        screen.EncyclopediaTab.Visible = True
        screen.QuickLaunchTab.Visible = True
        screen.êù.Visible = True

        '// Customize stuff
        screen.PlayButton.Image = My.Resources.play_button
        screen.PlayButton.Location = New Point(110, 167)
        screen.PlayButton.Size = New Size(40, 40)

        '// Move the text back to the left
        screen.SongLabel.Location = New Point(3, 5)
        screen.ArtistLabel.Location = New Point(3, 24)
        screen.AlbumLabel.Location = New Point(3, 44)
        screen.YearLabel.Location = New Point(3, 64)
        screen.TrackNumberLabel.Location = New Point(3, 84)
        screen.SpareTrackLabel.Visible = False
        screen.SpareTrackLabel.Enabled = False
        screen.SongLabel.Font = New Font("Arial", 13)

        '// Hilite music tab
        screen.MusicTab.Image = My.Resources.music_enabled
        screen.QuickLaunchTab.Image = My.Resources.maps_disabled

        ' The lit tab is stored together with the image that shows it as unlit.
        screen.HighlightedTab = screen.MusicTab
        screen.HighlightedTabDisabledImage = My.Resources.music_disabled

        '// Enable clicking on the textbox at the top
        screen.FilterBox.Enabled = True
        screen.FilterBox.Location = New Point(22, 32)
        screen.FilterBox.Visible = True
        screen.VolumeBar.Enabled = True
        screen.VolumeBar.Visible = True

        '// Show playlist information
        MusicPlayer.DrawVolumeBar(screen)
        '// And update quick launch screen
        AppState.ShowPreview = False
        ' The elapsed-time display starts at 0.
        ShowElapsedTime(screen, 0)

        screen.TabBackground.Visible = True
        screen.TabBackground.Enabled = True
    End Sub

    ''' <summary>
    ''' Only the direct children of the screen are changed; controls inside containers become hidden
    ''' along with their parent. Disabling them as well stops hidden controls from taking input
    ''' until a layout routine turns them back on.
    ''' </summary>
    Public Shared Sub HideAllControls(ByRef screen As ResultsScreen)
        Dim ctl As Control
        For Each ctl In screen.Controls
            ctl.Visible = False
            ctl.Enabled = False
        Next
    End Sub

    ''' <summary>
    ''' Aborts the refresh thread only if it is still alive, then drops the reference. Both stop
    ''' flags are set even when no thread exists, so calling it twice only sets the same flags
    ''' again.
    ''' </summary>
    Public Shared Sub StopRowRefreshThread(ByRef screen As ResultsScreen)
        If Not IsNothing(screen.RowRefreshThread) Then
            If screen.RowRefreshThread.IsAlive Then
                screen.RowRefreshThread.Abort()
            End If
            screen.RowRefreshThread = Nothing
        End If
        AppState.RowLoopRunning = False
        screen.StopRowRefresh = 1
    End Sub

    ''' <summary>
    ''' Only turns controls on and places them, so it relies on HideAllControls running first. The
    ''' scroll bar covers y 90 to 570, which spans the rows from 94 to 542 and their detail lines,
    ''' and Select All sits below the last row at y 580.
    ''' </summary>
    Private Shared Sub SetupSearchResultsScreen(ByRef screen As ResultsScreen)
        '//-------------------------------------------------------------
        '// Set up the screen for the search results
        '//-------------------------------------------------------------
        screen.ResultsScrollBar.Location = New Point(247, 90)
        screen.ResultsScrollBar.Size = New Size(17, 480)
        screen.FilterBox.Visible = True
        screen.FilterBox.Enabled = True
        screen.TabBackground.Visible = True
        screen.TabBackground.Enabled = True
        screen.ResultsBackground.Visible = True
        screen.ResultsBackground.Enabled = True
        screen.SelectAllLabel.Visible = True
        screen.SelectAllLabel.Enabled = True
        screen.SelectAllLabel.Location = New Point(24, 580)
        screen.SelectAllLabel.Text = "Select All"
        screen.DeleteSelectedLabel.Visible = True
        screen.DeleteSelectedLabel.Enabled = True
        screen.SearchTab.Visible = True
        screen.SearchTab.Enabled = True
        screen.MusicTab.Visible = True
        screen.MusicTab.Enabled = True
        screen.EncyclopediaTab.Visible = True
        screen.EncyclopediaTab.Enabled = True
        screen.QuickLaunchTab.Visible = True
        screen.QuickLaunchTab.Enabled = True
        screen.MailTab.Visible = True
        screen.MailTab.Enabled = True
        screen.DeleteSelectedLabel.Text = "Delete Selected"
    End Sub

    ''' <summary>
    ''' Takes the screen ByVal, unlike the other builders. It hands the display over to the
    ''' properties form, and SwitchMode reverses the opacity changes when another mode is chosen.
    ''' </summary>
    Private Shared Sub ShowQuickLaunch(ByVal screen As ResultsScreen)
        '////////////////////////////////////////////////////////////////////////////
        '//   Cancel The Search
        '////////////////////////////////////////////////////////////////////////////
        AppState.RowLoopRunning = False
        screen.StopRowRefresh = 1

        '//Switch back to normal screen and fade back in
        screen.Opacity = 0
        SearchData.ResultsScreenShown = 0
        SearchData.QuickLaunchShown = 1
        AppState.MainForm.frm_properties.Opacity = 1
        AppState.MainForm.frm_properties.ShowQuickLaunch()
        AppState.MainForm.frm_properties.QuickLaunchTab.Image = My.Resources.quick_launch_enter
        AppState.MainForm.frm_properties.HighlightedTab = AppState.MainForm.frm_properties.QuickLaunchTab
        ' The box is disabled and given placeholder text; SwitchMode clears and re-enables it on
        ' the way back to a search or music mode.
        AppState.MainForm.frm_search.TextBox1.Enabled = False
        AppState.MainForm.frm_search.TextBox1.Text = "Quick Launch..."
    End Sub
End Class
