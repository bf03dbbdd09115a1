' Runs a bar pinned to the top edge of the screen that owns four windows: the search bar and three
' panels (results list, preview screen, properties/quick launch), each placed 5 px right of and 41
' px below the bar. Load builds these windows and the shared module state, and mouse enter and
' leave then expand and collapse the bar. Collapse records in SearchResult_int which panel was
' open and starts modSearch.AnimateForm on a new thread; DragForm and MouseEnter pass that number
' back to ShowSearchPanel to reopen it. Flags kept in modIndex, modWait, modFlags and AppState
' gate most steps, chiefly while indexing, dragging or a dialog is open. Tray menu handlers toggle
' previews, clear the index folder, update catalogs and exit.
Imports Microsoft.Win32

Public Class Form1

    Public frm_search As Form2
    Public frm_results As frmResults
    Public thrSearch As System.Threading.Thread
    Public thrIndex As System.Threading.Thread
    Public thrAnimate As System.Threading.Thread
    ''' <summary>
    ''' 1 while the bar is expanded, set by MouseEnter and DragForm; Collapse sets it back to 0, so
    ''' MouseEnter acts only once per collapse.
    ''' </summary>
    Public Expanded_int As Integer
    Public frm_preview As ResultsScreen
    Public frm_properties As frmProperties
    ''' <summary>
    ''' Panel to reopen: 0 none, 1 results list, 2 preview screen, 3 quick launch; ShowSearchPanel
    ''' uses it as a 1-based index into its panel arrays.
    ''' </summary>
    Public SearchResult_int As Integer = 0
    Private LastSearchText As String
    Private thrMonitor As System.Threading.Thread
    ''' <summary>
    ''' Created with the form, unlike the other windows, so the clean-up in Form1_Load always finds
    ''' it set.
    ''' </summary>
    Private frm_about As frmAbout = New frmAbout
    Private thrShake As System.Threading.Thread

    Public Sub New()
        Me.SetStyle(System.Windows.Forms.ControlStyles.UserPaint, True)
        InitializeComponent()
    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' With this off, WinForms raises no exception when a control is used from a thread other
        ' than the one that created it, as happens in DragForm.
        System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
        AddHandler SystemEvents.PowerModeChanged, AddressOf Me.OnPowerChange
        AddHandler SystemEvents.DisplaySettingsChanged, AddressOf Me.OnDisplayChange
        Try
            modMain.Initialize()
            modStartup.Initialize()
            AppState.MainForm = Me
            ' Only X ever changes afterwards; DragForm keeps Y at 0.
            Me.Location = New Point(640, 0)
            Me.ShowInTaskbar = False
            frm_search = New Form2
            ' Each child is owned by the bar, so WinForms keeps it in front of the bar and
            ' minimizes and closes it with the bar.
            frm_search.Owner = Me
            frm_search.Show()
            frm_results = New frmResults
            frm_results.Owner = Me
            frm_results.Show()
            frm_preview = New ResultsScreen
            frm_preview.Owner = Me
            frm_preview.Show()
            frm_properties = New frmProperties
            frm_properties.Owner = Me
            frm_properties.Show()
            frm_about.Owner = Me
            ' All three panel flags start at 0, so Collapse finds no open panel until
            ' ShowSearchPanel sets one.
            modIndex.BL_ResultsScreenOpen = 0
            modIndex.BL_QuickLaunchOpen = 0
            modIndex.BL_ResultsPanelOpen = 0
            SearchResult_int = 0
            modIndex.GB_Indexer = New FileIndexer()
            modConfig.Load_Config()
            modIndex.IndexNewDrives()
            ' Collapse and ShowSearchPanel write TargetForm and TargetHeight on AnimatedPanel, so
            ' it must exist before the first mouse event.
            modSearch.SearchProc = New modIndex.AnimationTarget
            modSearch.AnimatedPanel = New modIndex.AnimationTarget
            frm_search.Opacity = 1
            modWait.ML_Wait_IsRunning = 1
            AppState.MainForm = Me
            modRegistry.SystemTray_Registry()
            ' The setting is saved at once, so the wizard is shown on the first run only, even if
            ' the program ends abnormally later.
            If My.Settings.First_Run = True Then
                Dim WizardFRM = New Form4
                WizardFRM.Show()
                My.Settings.First_Run = False
                My.Settings.Save()
            End If
        Catch ex As System.Exception
            ' A failure at any point in start-up lands here; the null checks skip the windows not
            ' yet created when it happened.
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            If Not IsNothing(frm_results) Then frm_results.Closeall()
            If Not IsNothing(frm_properties) Then frm_properties.Closeall()
            If Not IsNothing(frm_about) Then frm_about.Closeall()
            If Not IsNothing(frm_search) Then frm_search.callclose()
            If Not IsNothing(frm_preview) Then frm_preview.Closeall()
            Me.Close()
        End Try
    End Sub

    Public Sub OnDisplayChange(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Same offsets as DragForm: with the bar at (640, 0) the panels go to (645, 41). Any
            ' exception, such as one from a window not yet created, is ignored.
            Me.frm_preview.Location = New Point(Me.Location.X + 5, Me.Location.Y + 41)
            Me.frm_results.Location = New Point(Me.Location.X + 5, Me.Location.Y + 41)
            Me.frm_preview.AttractionPanel.Location = New Point(Me.Location.X, Me.frm_preview.Location.Y + Me.frm_preview.Height + 5)
            Me.frm_properties.Location = New Point(Me.Location.X + 5, Me.Location.Y + 41)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub OnPowerChange(ByVal sender As Object, ByVal e As PowerModeChangedEventArgs)
        Try
            ' Only Suspend is acted on here; other power modes leave both flags as they are.
            If e.Mode = Microsoft.Win32.PowerModes.Suspend Then
                AppState.IsSuspended = True
                frm_preview.StopRowRefresh = 1
            End If
        Catch

        End Try

    End Sub

    Public Sub Collapse()
        Expanded_int = 0
        ' While indexing, the panel remembered last time is kept rather than cleared.
        If Not modFlags.GB_IsIndexing Then SearchResult_int = 0
        If modIndex.BL_ResultsPanelOpen = 1 Then
            modSearch.AnimatedPanel.TargetHeight = 320
            modSearch.AnimatedPanel.TargetForm = frm_results
            ' GB_ResetResults is used once: when set, the results list is not reopened later, and
            ' the flag is cleared.
            If modFlags.GB_ResetResults = 1 Then
                SearchResult_int = 0
                modFlags.GB_ResetResults = 0
            Else
                SearchResult_int = 1
            End If
            ' Each call starts a new animation thread; earlier ones are not waited for.
            thrAnimate = New System.Threading.Thread(AddressOf modSearch.AnimateForm)
            thrAnimate.Start()
        ElseIf modIndex.BL_ResultsScreenOpen = 1 Then
            modSearch.AnimatedPanel.TargetHeight = 567
            modSearch.AnimatedPanel.TargetForm = frm_preview
            ' The search text is saved only when the preview screen is the panel being collapsed.
            LastSearchText = frm_search.TextBox1.Text
            SearchResult_int = 2
            thrAnimate = New System.Threading.Thread(AddressOf modSearch.AnimateForm)
            thrAnimate.Start()
        ElseIf modIndex.BL_QuickLaunchOpen = 1 Then
            modSearch.AnimatedPanel.TargetHeight = 567
            modSearch.AnimatedPanel.TargetForm = frm_properties
            SearchResult_int = 3
            thrAnimate = New System.Threading.Thread(AddressOf modSearch.AnimateForm)
            thrAnimate.Start()
        ElseIf modSearch.Animating = 0 Then
            If Not modFlags.GB_IsIndexing Then BarView.ShowClockView(frm_search)
        End If
    End Sub

    Public Sub DragForm()
        modFlags.GB_Dragging = True
        modFlags.GB_IsMoving = True
        Dim mode As Integer = 0
        Dim offset As Integer
        Dim startPoint As Point
        startPoint = New Point(System.Windows.Forms.Control.MousePosition.X, System.Windows.Forms.Control.MousePosition.Y)
        ' Offset is the cursor's distance from the bar's left edge: cursor at 700, bar at 640
        ' gives 60; moving the cursor to 900 then puts the bar at 840.
        offset = System.Windows.Forms.Control.MousePosition.X - Me.Location.X
        ' Collapse runs first, so SearchResult_int holds the panel to reopen after the drop.
        Me.Collapse()
        mode = SearchResult_int
        Dim newLocation As New Point
        ' Busy loop that ends only when GB_Dragging is cleared elsewhere.
        Do While modFlags.GB_Dragging
            newLocation = New Point(System.Windows.Forms.Control.MousePosition.X - offset, 0)
            ' Outside 0 to screen width minus 274, the bar stays put and the offset is retaken, so
            ' dragging resumes from where it stopped rather than jumping.
            If newLocation.X < 0 Or newLocation.X > My.Computer.Screen.WorkingArea.Width - 274 Then
                offset = System.Windows.Forms.Control.MousePosition.X - Me.Location.X
            Else
                Me.Location = newLocation
                frm_search.Location = New Point(Me.Location.X + 5, Me.Location.Y + 6)
                ' Sleep(0) gives up the rest of the time slice so other threads can run during the
                ' loop.
                System.Threading.Thread.Sleep(0)
            End If
        Loop
        ' The panels are moved only once the drag ends, not during it.
        frm_preview.Location = New Point(Me.Location.X + 5, Me.Location.Y + 41)
        frm_results.Location = New Point(Me.Location.X + 5, Me.Location.Y + 41)
        frm_preview.AttractionPanel.Location = New Point(Me.Location.X, frm_preview.Location.Y + frm_preview.Height + 5)
        frm_properties.Location = New Point(Me.Location.X + 5, Me.Location.Y + 41)
        BarView.ShowSearchView(frm_search)
        frm_search.Invalidate()
        ' Reopens the panel that Collapse recorded and marks the bar as expanded for MouseLeave
        ' and MouseEnter.
        If SearchResult_int > 0 Then
            Expanded_int = 1
            modWait.ML_Expanded = 1
            modWait.ML_Collapsed = 0
            Me.ShowSearchPanel(SearchResult_int)
        End If
        modFlags.GB_IsMoving = False
    End Sub

    ''' <summary>
    ''' Opens panel n under the bar (1 frmResults, 2 the results screen, 3 quick launch), closes
    ''' the others, and grows it to its full height.
    ''' </summary>
    Public Sub ShowSearchPanel(ByVal n As Integer)
        ' DragForm runs on its own thread; the panels are shown on the bar's.
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of Integer)(AddressOf ShowSearchPanel), n)
            Exit Sub
        End If
        ' panels and heights are parallel; n outside 1 to 3 makes the index below throw.
        Dim panels() As Form = {frm_results, frm_preview, frm_properties}
        Dim heights() As Integer = {320, 636, 567}
        Dim i As Integer
        For i = 1 To 3
            If i <> n Then panels(i - 1).Hide()
        Next
        ' After these three lines exactly one of the panel flags is 1.
        modIndex.BL_ResultsPanelOpen = If(n = 1, 1, 0)
        modIndex.BL_ResultsScreenOpen = If(n = 2, 1, 0)
        modIndex.BL_QuickLaunchOpen = If(n = 3, 1, 0)
        SearchResult_int = n
        panels(n - 1).Location = New Point(Me.Location.X + 5, Me.Location.Y + 41)
        ' A panel that is already visible is only moved, without a new animation.
        If Not panels(n - 1).Visible Then
            ' Shown here, at no height, so that the caller can give the focus back to the bar.
            panels(n - 1).Height = 0
            panels(n - 1).Show()
            modSearch.AnimatedPanel.TargetForm = panels(n - 1)
            modSearch.AnimatedPanel.TargetHeight = heights(n - 1)
            thrAnimate = New System.Threading.Thread(AddressOf modSearch.AnimateForm)
            thrAnimate.Start(True)
        End If
    End Sub

    ''' <summary>
    ''' True while the pointer is on the bar or on the panel open under it, which the pointer
    ''' reaches from the bar.
    ''' </summary>
    Public Function PointerOnBar() As Boolean
        Dim pt As Point = System.Windows.Forms.Control.MousePosition
        If Me.Bounds.Contains(pt) Then Return True
        ' Hidden panels are skipped, so bounds left over from a closed panel do not count.
        For Each panel As Form In New Form() {frm_results, frm_preview, frm_properties}
            If panel.Visible AndAlso panel.Bounds.Contains(pt) Then Return True
        Next
        Return False
    End Function

    Public Sub DisableForm()
        Me.Enabled = False
    End Sub

    Public Sub HideAll()
        ' Nothing is hidden while a dialog is open.
        If Not (modIndex.BL_DialogOpen = 1) Then
            Me.Collapse()
            Me.Hide()
            frm_search.Hide()
        End If
    End Sub

    Private Sub InSight_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles InSight.MouseDoubleClick
        Me.ShowMain()
    End Sub

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        Me.ShowMain()
    End Sub

    Public Sub ShowMain()
        Me.Show()
        frm_search.Show()
        Me.Activate()
    End Sub

    Private Sub AboutInSightToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AboutInSightToolStripMenuItem.Click
        ' The About window opens only if it is not already open; it gets the menu item's text and
        ' the tray icon's text.
        If modIndex.BL_AboutOpen = 0 Then frm_about.ShowAbout(sender.Text, TrayIcon().Text)
    End Sub

    ''' <summary>
    ''' The tray icon, the bar's one NotifyIcon.
    ''' </summary>
    Private Function TrayIcon() As NotifyIcon
        ' Reads Form1's non-public instance fields by reflection and returns the value of the
        ' first one typed NotifyIcon; First throws InvalidOperationException if there is none.
        Return GetType(Form1).GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).First(Function(f) f.FieldType Is GetType(NotifyIcon)).GetValue(Me)
    End Function

    Private Sub HomepageToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HomepageToolStripMenuItem.Click
        Try
            ' If no handler can start, the exception is ignored.
            System.Diagnostics.Process.Start("www.desktopsearch.example")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ClearIndexesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearIndexesToolStripMenuItem.Click
        Try
            Dim i As Integer
            Dim fileName As String
            Dim files() As String
            ' Clearing is refused while catalogs are updating or indexing is running.
            If Not AppState.IsUpdatingCatalogs And Not modFlags.GB_IsIndexing Then
                If MessageBox.Show("All the indexes created by InSight would be deleted!.", "InSight", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = DialogResult.OK Then
                    ' If the folder is missing, nothing is cleared, in memory or on disk.
                    If System.IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\insight") Then
                        ' The in-memory lists and every search text box are emptied before the
                        ' watchers and files go.
                        SearchData.Drives.Clear()
                        SearchData.Results.Clear()
                        frm_preview.FilterBox.Text = ""
                        AppState.QueryText = ""
                        frm_search.TextBox1.Text = ""
                        SearchResult_int = 0
                        ' Only the first WatcherCount items are disposed, then the count is reset to
                        ' zero.
                        For i = 0 To modIndex.GB_Indexer.WatcherCount - 1
                            modIndex.GB_Indexer.Watchers(i).Dispose()
                        Next
                        modIndex.GB_Indexer.WatcherCount = 0
                        ' Deletes only files directly in the folder, not subfolders. Any exception
                        ' stops the remaining steps and is shown.
                        files = System.IO.Directory.GetFiles(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\insight")
                        For Each fileName In files
                            System.IO.File.Delete(fileName)
                        Next
                        frm_results.ClearResults()
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        ' An open dialog blocks exit only when neither a catalog update nor indexing is running;
        ' with a dialog open during indexing, the confirmation still appears.
        If Not (modIndex.BL_DialogOpen = 1) Or AppState.IsUpdatingCatalogs Or modFlags.GB_IsIndexing Then
            If MessageBox.Show("InSight will not be able to monitor your files for changes, if closed!." & vbCrLf & "This may cause inaccuracy in the search results.", "InSight", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = DialogResult.OK Then
                ' IsRunning is cleared first, and a one-second pause follows before any window is
                ' closed, giving code that checks it that long to see it.
                AppState.IsRunning = False
                System.Threading.Thread.Sleep(1000)
                ' If any close throws, the later steps, including Me.Close, are skipped and the
                ' error is ignored.
                Try
                    frm_results.Closeall()
                    frm_properties.Closeall()
                    frm_about.Closeall()
                    frm_search.callclose()
                    frm_preview.Closeall()
                    ' Its clean-up would otherwise run after the display is gone.
                    TrayIcon().Dispose()
                    Me.Close()
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    Private Sub EnableAudioToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EnableAudioToolStripMenuItem.Click
        ' sender is late-bound, so this works for any sender with a Checked property; the flag and
        ' the check mark always change together.
        If sender.checked = True Then
            modFlags.GB_AudioPreview = False
            sender.checked = False
        Else
            modFlags.GB_AudioPreview = True
            sender.checked = True
        End If
    End Sub

    Private Sub VideoPreviewToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VideoPreviewToolStripMenuItem.Click
        If sender.checked = True Then
            AppState.VideoPreview = False
            sender.checked = False
        Else
            AppState.VideoPreview = True
            sender.checked = True
        End If
    End Sub

    Private Sub OpenReadMe(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim proc As New System.Diagnostics.Process
            ' The path is relative, so it resolves against the process's current working
            ' directory; failures to start are ignored.
            proc.StartInfo.FileName = ".\InSight_ReadMe.pdf"
            proc.StartInfo.Arguments = "/s"
            proc.Start()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        ' The catalog update runs on its own thread and is skipped while indexing.
        If Not modFlags.GB_IsIndexing Then
            Dim updateThread As New System.Threading.Thread(AddressOf CatalogSearch.UpdateCatalogs)
            updateThread.Start()
        End If
    End Sub

    Friend Sub Form1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        ' Collapse happens only if the bar is not busy dragging, updating or indexing, is
        ' currently expanded, the pointer is on neither the bar nor its open panel, no dialog is
        ' open, and AppState.Mode is not 12.
        If Not modFlags.GB_Dragging And Not AppState.IsUpdatingCatalogs And Not modFlags.GB_IsIndexing Then
            If modWait.ML_Collapsed = 0 Then
                Dim pt As Point
                If Not modFlags.GB_Dragging Then
                    pt = New Point(System.Windows.Forms.Control.MousePosition.X, System.Windows.Forms.Control.MousePosition.Y)
                    pt = Me.PointToClient(pt)
                    If Not PointerOnBar() And modIndex.BL_DialogOpen = 0 And Not (AppState.Mode = 12) Then
                        modWait.ML_Collapsed = 1
                        modWait.ML_Expanded = 0
                        Me.Collapse()
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub Form1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        ' Once expanded, repeated MouseEnter events do nothing until Collapse resets Expanded_int.
        If Not modFlags.GB_Dragging And Not AppState.IsUpdatingCatalogs And Not modFlags.GB_IsIndexing Then
            If Expanded_int = 0 Then
                modWait.ML_Collapsed = 0
                Expanded_int = 1
                BarView.ShowSearchView(frm_search)
                If SearchResult_int > 0 Then Me.ShowSearchPanel(SearchResult_int)
                modWait.ML_Expanded = 1
            End If
        End If
    End Sub

    Private Sub ToolStripMenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        ' Launch failures are ignored, as with the homepage item.
        Try
            System.Diagnostics.Process.Start("https://www.paypal.com/cgi-bin/webscr?cmd=_s-xclick&hosted_button_id=YOUR_BUTTON_ID")
        Catch ex As Exception
        End Try
    End Sub
End Class
