Option Explicit On

Partial Public Class TabModes

    Public Shared TabEnterImages(6) As Bitmap
    Public Shared TabImages(6) As Bitmap

    Private Shared DescriptionFont As New Font("Georgia", 6.5, FontStyle.Regular)
    Private Shared TitleFont As New Font("Arial", 7.75, FontStyle.Bold)

    Private Shared ConsoleFont As New Font("Lucida Console", 6.5, FontStyle.Regular)

    Public Shared Sub SwitchMode(ByVal mode As Integer)
        ' The whole switch is skipped while either of these flags is set, so no tab images or mode
        ' change happen then.
        If Not õ.âå And Not õ.ì Then
            ' The box text is kept as the carried-over search only when leaving a text mode (below
            ' 8, or 10), so the placeholder texts of other modes are never reused.
            If õ.í < 8 Or õ.í = 10 Then
                õ.ê = õ.ba.frm_search.TextBox1.Text
            End If
            If mode = 0 Then
                õ.ba.frm_preview.ll = CInt(ì(õ.ba.frm_preview))
            ElseIf mode > 0 And mode < 8 Then
                õ.ba.frm_preview.ll = ShowSearchResults(õ.ba.frm_preview)
            ElseIf mode = 8 Then
                õ.ba.frm_preview.ll = ý(õ.ba.frm_preview)
            ElseIf mode = 10 Then
                õ.ba.frm_preview.ll = ò(õ.ba.frm_preview)
            ElseIf mode = 11 Then
                í(õ.ba.frm_preview)
            ElseIf mode = 12 Then
                CancelSearch(õ.ba.frm_preview)
            End If
            ' Leaving quick launch undoes CancelSearch: its screen is hidden and the results
            ' screen is made opaque again.
            If õ.í = 12 And Not mode = 12 Then
                õ.ba.frm_properties.Opacity = 0
                õ.ba.frm_preview.Opacity = 1
                ù.ò = 1
            ElseIf ù.bd = 1 Then
                õ.ba.ShowMain()
                õ.ba.frm_preview.Opacity = 1
                ù.ò = 1
                ù.bd = 0
            End If
            If mode < 8 Or mode = 10 Then
                ' Coming from e-mail, encyclopedia or quick launch, CancelSearch may have disabled
                ' the box and filled it with "Quick Launch...", so it is cleared and enabled
                ' again.
                If õ.í = 8 Or õ.í > 10 Then
                    õ.ba.frm_search.TextBox1.Text = ""
                    õ.ba.frm_search.TextBox1.Enabled = True
                End If
                õ.í = mode
                If Not õ.ê.Length = 0 Then
                    CatalogSearch.iResultIndex = -1
                    ' The comparison ignores case. Different text is written back into the box.
                    ' The same text would change nothing, so the search thread is restarted here
                    ' instead.
                    If Not String.Compare(õ.ba.frm_search.TextBox1.Text, õ.ê, True) = 0 Then
                        õ.ba.frm_search.TextBox1.Text = õ.ê
                    Else
                        ' A running search is aborted and âç.î is called before a new thread
                        ' starts, so only one thread is left in CatalogSearch.SearchThread.
                        If õ.â Then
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
                    ' Music mode with no carried-over text shows a hint in the box.
                    If mode = 10 Then
                        õ.ba.frm_search.TextBox1.Text = "mp3 or wma"
                    End If
                End If
            End If
            ' The search button is only live for the file search modes 0 to 7.
            If mode >= 8 Then
                õ.ba.frm_preview.íú.Image = My.Resources.insight_search_disabled
            Else
                õ.ba.frm_preview.íú.Image = My.Resources.insight_search_button
            End If
            If Not mode = 8 Then
                õ.ba.frm_preview.îó.Image = My.Resources.outlook_disabled
            Else
                õ.ba.frm_preview.îó.Image = My.Resources.outlook_enabled
            End If
            If Not mode = 10 Then
                õ.ba.frm_preview.íç.Image = My.Resources.music_disabled
            Else
                õ.ba.frm_preview.íç.Image = My.Resources.music_enabled
            End If
            If Not mode = 11 Then
                õ.ba.frm_preview.íÿ.Image = My.Resources.wiki_disabled
            Else
                õ.ba.frm_preview.íÿ.Image = My.Resources.wiki_enabled
            End If
            ' While in quick launch the maps tab shows the quick launch image.
            If Not mode = 12 Then
                õ.ba.frm_preview.êè.Image = My.Resources.maps_disabled
            Else
                õ.ba.frm_preview.êè.Image = My.Resources.quick_launch_enter
            End If
            õ.í = mode
        End If
    End Sub

    ''' <summary>
    ''' Slot 2 of each tab array is not assigned by this method.
    ''' </summary>
    Public Shared Sub UpdateTabBitmaps(ByRef screen As âï)
        '/ Update the button tab bitmaps
        âï.ma(0) = screen.êÿ()
        âï.ma(1) = screen.îè()
        âï.ma(3) = screen.îì()
        âï.ma(4) = screen.îý()
        âï.ma(5) = screen.îå()
        âï.ma(6) = screen.îé()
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

    Private Shared Function ShowSearchResults(ByRef screen As âï) As Integer
        '////////////////////////////////////////////////////////////////////////////
        '//
        '// Set up the rows that hold the search results
        ' //
        '////////////////////////////////////////////////////////////////////////////
        CatalogSearch.iResultIndex = -1
        Dim top, index As Integer

        Dim barImage As New Bitmap(My.Resources.search_results_bar)

        ' Everything is hidden first; only the controls set up below are shown again.
        HideAllControls(screen)

        SetupSearchResultsScreen(screen)
        screen.íý.Visible = True
        screen.íý.Enabled = True
        screen.íý.Value = 0
        screen.îî.Visible = True
        screen.îî.Enabled = True

        index = 0
        top = 94
        ' Rows start at 94 and step 32 while below 550, giving rows at 94, 126 ... 542. That is 15
        ' rows, indices 0 to 14, so lf, lg and li need at least 15 entries.
        Do While top < 550
            screen.lf(index).Enabled = True
            screen.lg(index).Enabled = True
            screen.li(index).Enabled = True
            screen.lf(index).Visible = True
            screen.lg(index).Visible = True
            screen.li(index).Visible = True
            screen.lf(index).Text = ""
            screen.lg(index).Text = ""
            screen.lg(index).ForeColor = System.Drawing.Color.FromArgb(120, 120, 120)
            screen.lf(index).ForeColor = System.Drawing.Color.Snow
            screen.lf(index).Font = TitleFont
            screen.lg(index).Font = DescriptionFont
            screen.lf(index).BackColor = System.Drawing.Color.Black
            screen.lg(index).BackColor = System.Drawing.Color.Black
            screen.li(index).BackColor = System.Drawing.Color.Transparent

            screen.li(index).BackgroundImage = My.Resources.check
            screen.lf(index).Location = New Point(35, top)
            screen.lg(index).Location = New Point(27, (top + 14))
            ' The check icon sits 2 px above the title row.
            screen.li(index).Location = New Point(7, top - 2)
            Dim bm As Bitmap = New Bitmap(210, 20)
            Dim gr As Graphics = Graphics.FromImage(bm)
            ' Each label gets the slice of the bar image at its own position, so its background
            ' lines up with the bar drawn behind it.
            Dim cutArea As New Rectangle(screen.lf(index).Location.X, screen.lf(index).Location.Y, 210, 20)
            Dim pasteRec As New Rectangle(0, 0, 210, 20)
            gr.DrawImage(barImage, pasteRec, cutArea, GraphicsUnit.Pixel)
            gr.Dispose()
            screen.lf(index).Image = bm

            bm = New Bitmap(218, 12)
            gr = Graphics.FromImage(bm)
            cutArea = New Rectangle(screen.lg(index).Location.X, screen.lg(index).Location.Y, 218, 12)
            pasteRec = New Rectangle(0, 0, 218, 12)
            gr.DrawImage(barImage, pasteRec, cutArea, GraphicsUnit.Pixel)
            gr.Dispose()
            screen.lg(index).Image = bm

            top += 32
            index += 1
        Loop
        barImage.Dispose()
        ' One page of the scroll bar equals the number of rows built, here 15.
        screen.íý.LargeChange = index

        Return index
    End Function

    Private Shared Sub EnterMusicMode(ByRef screen As âï)
        screen.íå.Enabled = True
        screen.íå.Text = "Create a .M3U playlist"
        screen.íå.Location = New Point(165, 2)
        screen.íå.Visible = True

        screen.íý.Enabled = True
        ' The music list pages 15 entries at a time, on a shorter bar than the 480 px one used for
        ' search results.
        screen.íý.LargeChange = 15
        screen.íý.Location = New Point(247, 210)
        screen.íý.Size = New Size(17, 355)
        screen.íý.Visible = True

        '// Show / Enable icons
        screen.íí.Enabled = True
        screen.íî.Enabled = True
        screen.íó.Enabled = True
        screen.íñ.Enabled = True
        screen.íù.Enabled = True
        screen.êù.Enabled = True
        screen.êé.Enabled = True
        screen.íú.Enabled = True
        screen.íç.Enabled = True
        screen.íÿ.Enabled = True
        screen.êè.Enabled = True
        screen.îó.Visible = True
        screen.îó.Enabled = True
        screen.êì.Enabled = True
        screen.êì.Visible = True

        '// Show / Enable mp3 textboxes
        screen.íí.Visible = True
        screen.íî.Visible = True
        screen.íó.Visible = True
        screen.íñ.Visible = True
        screen.íù.Visible = True
        screen.êé.Visible = True
        screen.íú.Visible = True
        screen.íç.Visible = True
        screen.íÿ.Visible = True
        screen.êè.Visible = True
        screen.êù.Visible = True

        '// Customize stuff
        screen.íó.Image = My.Resources.play_button
        screen.íó.Location = New Point(110, 167)
        screen.íó.Size = New Size(40, 40)

        '// Move the text back to the left
        screen.ëó.Location = New Point(3, 5)
        screen.ëñ.Location = New Point(3, 24)
        screen.ëù.Location = New Point(3, 44)
        screen.ëú.Location = New Point(3, 64)
        screen.ëç.Location = New Point(3, 84)
        screen.ëÿ.Visible = False
        screen.ëÿ.Enabled = False
        screen.ëó.Font = New Font("Arial", 13)

        '// Hilite music tab
        screen.íç.Image = My.Resources.music_enabled
        screen.êè.Image = My.Resources.maps_disabled

        ' The music tab is recorded together with the image it returns to when disabled.
        screen.lr = screen.íç
        screen.ls = My.Resources.music_disabled

        '// Enable clicking on the textbox at the top
        screen.íì.Enabled = True
        screen.íì.Location = New Point(22, 32)
        screen.íì.Visible = True
        screen.êé.Enabled = True
        screen.êé.Visible = True

        '// Show playlist information
        âô.è(screen)
        '// And update quick launch screen
        õ.ü = False
        buttono(screen, 0)

        screen.îí.Visible = True
        screen.îí.Enabled = True
    End Sub

    Public Shared Sub HideAllControls(ByRef screen As âï)
        Dim ctl As Control
        ' Only the direct children of the screen are walked; nested controls are hidden along with
        ' their parent.
        For Each ctl In screen.Controls
            ctl.Visible = False
            ctl.Enabled = False
        Next
    End Sub

    Public Shared Sub StopSearchThread(ByRef screen As âï)
        ' The reference is cleared whether or not the thread was still alive, and the flags are
        ' reset even when no thread exists.
        If Not IsNothing(screen.lz) Then
            If screen.lz.IsAlive Then
                screen.lz.Abort()
            End If
            screen.lz = Nothing
        End If
        õ.âã = False
        screen.lx = 1
    End Sub

    Private Shared Sub SetupSearchResultsScreen(ByRef screen As âï)
        '//-------------------------------------------------------------
        '// Set up the screen for the search results
        '//-------------------------------------------------------------
        screen.íý.Location = New Point(247, 90)
        screen.íý.Size = New Size(17, 480)
        screen.íì.Visible = True
        screen.íì.Enabled = True
        screen.îí.Visible = True
        screen.îí.Enabled = True
        screen.ëí.Visible = True
        screen.ëí.Enabled = True
        screen.íå.Visible = True
        screen.íå.Enabled = True
        screen.íå.Location = New Point(24, 580)
        screen.íå.Text = "Select All"
        screen.ëî.Visible = True
        screen.ëî.Enabled = True
        screen.íú.Visible = True
        screen.íú.Enabled = True
        screen.íç.Visible = True
        screen.íç.Enabled = True
        screen.íÿ.Visible = True
        screen.íÿ.Enabled = True
        screen.êè.Visible = True
        screen.êè.Enabled = True
        screen.îó.Visible = True
        screen.îó.Enabled = True
        screen.ëî.Text = "Delete Selected"
    End Sub

    Private Shared Sub CancelSearch(ByVal screen As âï)
        '////////////////////////////////////////////////////////////////////////////
        '//   Cancel The Search
        '////////////////////////////////////////////////////////////////////////////
        õ.âã = False
        screen.lx = 1

        '//Switch back to normal screen and fade back in
        screen.Opacity = 0
        ù.ò = 0
        ù.å = 1
        õ.ba.frm_properties.Opacity = 1
        õ.ba.frm_properties.ï()
        õ.ba.frm_properties.åì.Image = My.Resources.quick_launch_enter
        õ.ba.frm_properties.ãã = õ.ba.frm_properties.åì
        õ.ba.frm_search.TextBox1.Enabled = False
        õ.ba.frm_search.TextBox1.Text = "Quick Launch..."
    End Sub
End Class
