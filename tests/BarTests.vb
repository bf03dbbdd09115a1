''' <summary>
''' The bar as the program starts it: the default Form1, loaded, with its search bar and panels.
''' </summary>
Public Class BarFixture
    Implements IDisposable
    ''' <summary>
    ''' The one Form1 that every test in BarTests shares, so whatever one test leaves in its panels,
    ''' fields or flags is still there for the next.
    ''' </summary>
    Public ReadOnly Bar As Form1

    Public Sub New()
        ' My.MyProject.Forms is not public, so it is read by reflection; its Form1 property
        ' creates the default instance on first access, the same form the program's own code
        ' reaches as My.Forms.Form1.
        Dim forms As Object = GetType(Form1).Assembly.GetType("My.MyProject").GetProperty("Forms", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)
        Bar = CType(forms.GetType.GetProperty("Form1").GetValue(forms), Form1)
        ' The catalogs and test folders all live under the Personal folder, so it must exist
        ' first; CreateDirectory does nothing when it is already there.
        System.IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Personal))
        Bar.Show()
        ' Runs the form's messages until frm_preview is hidden, which is the start-up state that
        ' StartShowsTheClockViewAndNoPanel checks.
        BarTests.Pump(Function() Not Bar.frm_preview.Visible)
        ' The program's own indexer would write the other tests' files into the catalogs meanwhile.
        modIndex.GB_Indexer.StopIndexing()
        ' Its sweep of the home folder ends with it: the drive joins the drive table now, not while
        ' another test reads that table.
        modIndex.GB_Indexer.PendingCount = modIndex.GB_Indexer.ProcessedCount
        ' Once pending equals processed there is nothing left to take, so this waits up to five
        ' seconds for the indexing flag to clear.
        BarTests.Pump(Function() Not modFlags.GB_IsIndexing)
        ' Disposing each of the WatcherCount watchers keeps the files the tests create from
        ' raising events in the shared indexer.
        For i As Integer = 0 To modIndex.GB_Indexer.WatcherCount - 1
            modIndex.GB_Indexer.Watchers(i).Dispose()
        Next
    End Sub

    ''' <summary>As Exit does: the running flag is cleared, so every worker loop ends.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        AppState.IsRunning = False
    End Sub
End Class

Public Class BarTests
    Implements IClassFixture(Of BarFixture)
    Private ReadOnly bar As Form1

    ''' <summary>
    ''' xUnit passes the one BarFixture made for the class, so every test gets the same bar.
    ''' </summary>
    Public Sub New(ByVal fixture As BarFixture)
        bar = fixture.Bar
    End Sub

    ''' <summary>Runs the bar's messages until the condition holds, five seconds at most.</summary>
    Public Shared Sub Pump(ByVal condition As Func(Of Boolean))
        ' Pump never fails on its own: after five seconds it simply returns, and the assertions
        ' that follow decide.
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Do Until condition() Or watch.ElapsedMilliseconds > 5000
            Application.DoEvents()
            ' The short sleep gives worker threads time to run between rounds of messages.
            System.Threading.Thread.Sleep(10)
        Loop
        ' One more round handles the messages queued by the step that made the condition true.
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub StartShowsTheClockViewAndNoPanel()
        Assert.Same(bar, AppState.MainForm)
        ' The bar starts at x 640 on the top edge of the screen.
        Assert.Equal(New Point(640, 0), bar.Location)
        Assert.NotNull(ClockGraphics.ClockDigits(9))
        Assert.Equal(1, BarView.ClockViewShown)
        Assert.False(bar.frm_search.TextBox1.Visible)
        ' The day is shown with two digits, so the 7th reads "07".
        Assert.Equal(Date.Now.Day.ToString("00"), bar.frm_search.Label2.Text)
        Assert.False(bar.frm_results.Visible Or bar.frm_preview.Visible Or bar.frm_properties.Visible)
    End Sub

    <Fact>
    Public Sub PanelsOpenOneAtATimeAndCollapseRemembersTheOpenOne()
        BarView.ShowSearchView(bar.frm_search)
        bar.ShowSearchPanel(1)
        ' The panel is fully open once its growing height reaches 320.
        Pump(Function() bar.frm_results.Height = 320)
        Assert.Equal(1, modIndex.BL_ResultsPanelOpen)
        ' Typing opens the results screen in place of the settings.
        bar.frm_search.TextBox1.Text = "zz"
        ' Typing starts the search on its own thread; the results screen is only checked after
        ' that thread ends.
        Pump(Function() Not CatalogSearch.SearchThread.IsAlive)
        Pump(Function() bar.frm_preview.Height = 636)
        Assert.False(bar.frm_results.Visible)
        Assert.Equal({0, 1}, {modIndex.BL_ResultsPanelOpen, modIndex.BL_ResultsScreenOpen})
        Assert.Equal(New Point(645, 41), bar.frm_preview.Location)
        ' Collapse is called with ML_Collapsed set to 1, and it is set back to 0 at the end so
        ' later tests start uncollapsed.
        modWait.ML_Collapsed = 1
        bar.Collapse()
        Pump(Function() Not bar.frm_preview.Visible)
        ' As the test's name says, SearchResult_int now records which screen was open before the
        ' collapse.
        Assert.Equal(2, bar.SearchResult_int)
        Assert.Equal(0, modIndex.BL_ResultsScreenOpen)
        Pump(Function() BarView.ClockViewShown = 1)
        Assert.Equal(1, BarView.ClockViewShown)
        modWait.ML_Collapsed = 0
    End Sub

    <Fact>
    Public Sub HideIconHidesTheBarAndOpenShowsIt()
        bar.HideAll()
        Assert.False(bar.Visible Or bar.frm_search.Visible)
        bar.ShowMain()
        Assert.True(bar.Visible And bar.frm_search.Visible)
        ' With a dialog open the bar stays.
        modIndex.BL_DialogOpen = 1
        bar.HideAll()
        ' The flag is cleared before the assertion, so a failing assertion cannot leave it set for
        ' other tests.
        modIndex.BL_DialogOpen = 0
        Assert.True(bar.Visible)
    End Sub

    <Fact>
    Public Sub PreviewMenuItemsTurnTheirFlagsOffAndOn()
        For Each pair In {Tuple.Create("EnableAudioToolStripMenuItem_Click", "EnableAudioToolStripMenuItem"), Tuple.Create("VideoPreviewToolStripMenuItem_Click", "VideoPreviewToolStripMenuItem")}
            ' VB stores a WithEvents member X in a private field named _X, so the item is read by
            ' that name.
            Dim item As ToolStripMenuItem = CType(GetType(Form1).GetField("_" & pair.Item2, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(bar), ToolStripMenuItem)
            Dim click As Reflection.MethodInfo = GetType(Form1).GetMethod(pair.Item1, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ' The first click turns the item and its flag off, and the second turns them back on.
            ' Both flags are therefore on again after each pass, which the combined check at the
            ' end of the loop needs.
            click.Invoke(bar, {item, EventArgs.Empty})
            Assert.False(item.Checked)
            Assert.False(If(pair.Item1.StartsWith("Enable"), modFlags.GB_AudioPreview, AppState.VideoPreview))
            click.Invoke(bar, {item, EventArgs.Empty})
            Assert.True(item.Checked And modFlags.GB_AudioPreview And AppState.VideoPreview)
        Next
    End Sub

    <Fact>
    Public Sub ShakeIndexesDropsFilesThatAreGone()
        ' Removing the catalog folder and reloading the configuration gives the sweep a catalog
        ' that holds only the two files added here.
        System.IO.Directory.Delete(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "/insight", True)
        modConfig.Load_Config()
        Dim dir As String = System.IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "/s" & Guid.NewGuid().ToString("N")).FullName & "/"
        ' Its worker pauses for the update, which waits for that.
        Dim indexer As New FileIndexer
        System.IO.File.WriteAllText(dir & "shakekept.txt", "x")
        System.IO.File.WriteAllText(dir & "shakegone.txt", "x")
        indexer.ProcessFile(dir & "shakekept.txt")
        indexer.ProcessFile(dir & "shakegone.txt")
        System.IO.File.Delete(dir & "shakegone.txt")
        ' Registers "/", the host's only drive, in the drive table.
        SearchData.Drives("/") = 0
        ' The tray menu runs it on a thread of its own, which hands each change of the box to the bar's.
        Dim fromOtherThread As New List(Of Boolean)
        ' Records, for every change of the box's text, whether that change arrived off the bar's
        ' thread.
        Dim record As EventHandler = Sub() fromOtherThread.Add(bar.frm_search.TextBox1.InvokeRequired)
        AddHandler bar.frm_search.TextBox1.TextChanged, record
        GetType(Form1).GetMethod("ToolStripMenuItem1_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(bar, {Nothing, EventArgs.Empty})
        ' The wait ends once the box has changed at least twice and is enabled again.
        Pump(Function() fromOtherThread.Count > 1 And bar.frm_search.TextBox1.Enabled)
        RemoveHandler bar.frm_search.TextBox1.TextChanged, record
        ' Distinct leaves {False} only when no change came from another thread; a single True adds
        ' a second element.
        Assert.Equal({False}, fromOtherThread.Distinct())
        indexer.StopIndexing()
        AppState.Mode = 4
        AppState.QueryText = "shake"
        AppState.FilterText = ""
        CatalogSearch.RunSearch()
        ' The deleted file is gone from the catalog after the sweep, so only the kept one matches
        ' "shake".
        Assert.Equal({"shakekept.txt"}, (From row As SearchResult In SearchData.Results Select row.Title).ToArray())
        Assert.False(AppState.IsUpdatingCatalogs)
    End Sub

    <Fact>
    Public Sub ShakeIndexesThatFailsLeavesTheSearchesWorking()
        Dim catalogs As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "/insight/"
        ' An empty general catalog gives the update something to rewrite.
        System.IO.File.WriteAllText(catalogs & "_gen_catalog.dat", "")
        ' Its temporary file cannot be made.
        System.IO.Directory.CreateDirectory(catalogs & "temp.dat")
        SearchData.Drives("/") = 0
        Dim indexer As New FileIndexer
        ' Runs the update directly on this thread, so it has finished before the checks below.
        CatalogSearch.UpdateCatalogs()
        indexer.StopIndexing()
        ' The blocking folder is removed so later tests can create temp.dat.
        System.IO.Directory.Delete(catalogs & "temp.dat")
        Assert.False(AppState.IsUpdatingCatalogs)
        Assert.True(bar.frm_search.TextBox1.Enabled)
    End Sub

    <Fact>
    Public Sub SuspendStopsNewSearches()
        ' The suspend event is handed straight to the bar's handler.
        bar.OnPowerChange(Nothing, New Microsoft.Win32.PowerModeChangedEventArgs(Microsoft.Win32.PowerModes.Suspend))
        AppState.Mode = 0
        AppState.QueryText = "a"
        CatalogSearch.RunSearch()
        ' IsSuspended is reset before the assertions, so a failure does not leave later searches
        ' blocked.
        AppState.IsSuspended = False
        Assert.Empty(SearchData.Results)
        Assert.Equal(1, bar.frm_preview.StopRowRefresh)
    End Sub
    ''' <summary>Answers OK to the message box the bar is about to show.</summary>
    Private Shared Sub AnswerOk()
        Dim answer As New System.Threading.Thread(Sub()
                                                      ' The half-second delay lets the message box open
                                                      ' before it is looked for.
                                                      System.Threading.Thread.Sleep(500)
                                                      ' OpenForms is copied first because closing a dialog
                                                      ' changes the collection.
                                                      For Each form As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                                          ' A modal form's DialogResult can only be set on its
                                                          ' own thread, hence the Invoke; setting it closes
                                                          ' the dialog.
                                                          If form.Modal Then form.Invoke(New MethodInvoker(Sub() form.DialogResult = DialogResult.OK))
                                                      Next
                                                  End Sub)
        ' As a background thread it cannot keep the test process alive.
        answer.IsBackground = True
        answer.Start()
    End Sub

    <Fact>
    Public Sub ClearIndexesDeletesTheCatalogsAndEmptiesTheLists()
        System.IO.File.WriteAllText(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "/insight/_gen_catalog.dat", "x")
        SearchData.Results.Add(New SearchResult)
        ' Started before the click, because the click blocks until the message box is answered.
        AnswerOk()
        GetType(Form1).GetMethod("ClearIndexesToolStripMenuItem_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(bar, {Nothing, EventArgs.Empty})
        Assert.Empty(System.IO.Directory.GetFiles(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "/insight"))
        Assert.Empty(SearchData.Results)
        Assert.Equal(0, SearchData.Drives.Count)
        Assert.Equal(0, modIndex.GB_Indexer.WatcherCount)
    End Sub

    <Fact>
    Public Sub MusicPlaysAndTypingStopsIt()
        ' An mp3 of 128 kbit/s frames, ten seconds long.
        Dim song As String = System.IO.Path.GetTempFileName() & ".mp3"
        ' At 128 kbit/s, 16,000 bytes make one second, so 160,000 bytes make ten seconds.
        Dim data(159999) As Byte
        data(0) = &HFF : data(1) = &HFB : data(2) = &H90 : data(3) = &H64
        System.IO.File.WriteAllBytes(song, data)
        Dim track As New SearchResult
        ' Folders end in "/", since a row's path is Folder followed by Title.
        track.Folder = System.IO.Path.GetDirectoryName(song) & "/"
        track.Title = System.IO.Path.GetFileName(song)
        SearchData.Results.Clear()
        SearchData.Results.Add(track)
        Dim screen As ResultsScreen = bar.frm_preview
        screen.TrackIndex = 0
        GetType(ResultsScreen).GetMethod("PlayButton_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(screen, {Nothing, EventArgs.Empty})
        ' Waits until the audio exists and its position has advanced to at least 1.
        Pump(Function() Not IsNothing(SearchData.TrackAudio) AndAlso SearchData.TrackAudio.CurrentPosition >= 1)
        Assert.True(BarFlags.musicplaying And SearchData.TrackAudio.Playing)
        Assert.Equal(1, screen.IsPlaying)
        bar.frm_search.TextBox1.Text = "stop"
        Pump(Function() Not BarFlags.musicplaying And Not CatalogSearch.SearchThread.IsAlive)
        Assert.False(SearchData.TrackAudio.Playing)
        Assert.Equal(0, screen.IsPlaying)
        ' The playlist is written as the paths of its tracks.
        SearchData.Results.Clear()
        SearchData.Results.Add(track)
        screen.WritePlaylist(song & ".m3u")
        ' The playlist holds exactly one line: the track's full path.
        Assert.Equal({song}, System.IO.File.ReadAllLines(song & ".m3u"))
    End Sub

    <Fact>
    Public Sub SearchBarExpandsAgainAfterThePointerLeftIt()
        Cursor.Position = New Point(0, 700)
        modWait.ML_Expanded = 0
        bar.Expanded_int = 0
        Dim search As Form2 = bar.frm_search
        ' Enter, leave, enter: Expanded_int should read 1, 0 and then 1 after each handler.
        For Each handler As String In {"Form2_MouseEnter", "Form2_MouseLeave", "Form2_MouseEnter"}
            GetType(Form2).GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(search, {search, EventArgs.Empty})
            Assert.Equal(If(handler.EndsWith("Enter"), 1, 0), bar.Expanded_int)
        Next
        ' Waits for the animation to end, so the next test does not start while the bar is moving.
        Pump(Function() modSearch.Animating = 0)
    End Sub

    <Fact>
    Public Sub LeavingPanelOneWhileItGrowsClosesItAndCollapsesTheBar()
        Cursor.Position = New Point(0, 700)
        modWait.ML_Collapsed = 0
        bar.Expanded_int = 1
        BarView.ShowSearchView(bar.frm_search)
        bar.ShowSearchPanel(1)
        ' The animation thread started by ShowSearchPanel is kept so the wait below can include
        ' its end.
        Dim opening As System.Threading.Thread = bar.thrAnimate
        GetType(frmResults).GetMethod("frmResults_MouseLeave", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(bar.frm_results, {bar.frm_results, EventArgs.Empty})
        Pump(Function() Not bar.frm_results.Visible And modSearch.Animating = 0 And Not opening.IsAlive)
        Assert.False(bar.frm_results.Visible)
        ' The panel is closed, the bar has collapsed and the clock view is back.
        Assert.Equal({0, 0, 1}, {modIndex.BL_ResultsPanelOpen, bar.Expanded_int, BarView.ClockViewShown})
        modWait.ML_Collapsed = 0
    End Sub

    <Fact>
    Public Sub DeleteSelectedDeletesFilesAndFoldersAndKeepsTheOverviewInPlace()
        ' Parent is the new folder, so dir ends in "/" with "full" inside it.
        Dim dir As String = System.IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "/d" & Guid.NewGuid().ToString("N") & "/full").Parent.FullName & "/"
        System.IO.File.WriteAllText(dir & "full/inner.txt", "x")
        System.IO.File.WriteAllText(dir & "a.txt", "x")
        Dim image As New SearchResult With {.Title = "b.png", .Folder = dir, .ItemType = 4}
        SearchData.Results.Clear()
        ' There are four rows: a selected file, a row of type 19 without a name, an unselected
        ' image and a selected folder.
        SearchData.Results.AddRange({New SearchResult With {.Title = "a.txt", .Folder = dir, .ItemType = 4, .IsSelected = True}, New SearchResult With {.ItemType = 19}, image, New SearchResult With {.Title = "full", .Folder = dir & "full", .ItemType = 5, .IsSelected = True}})
        AppState.Mode = 0
        ' Mode 0 is the overview, whose layout the deletion must keep.
        GetType(ResultsScreen).GetMethod("DeleteSelectedLabel_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(bar.frm_preview, {Nothing, EventArgs.Empty})
        Assert.False(System.IO.File.Exists(dir & "a.txt") Or System.IO.Directory.Exists(dir & "full"))
        Assert.Equal(4, SearchData.Results.Count)
        ' The row count stays at 4 and the image keeps index 2, so the rows are not shifted.
        Assert.Same(image, SearchData.Results(2))
    End Sub
End Class
