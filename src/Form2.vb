' Shows a borderless strip pinned just inside the main form, with a digital clock, day and month
' labels, a search box and icons for settings, hiding and dragging. Load places the form, sets
' lastchecked and starts RunClock on a worker thread. That thread calls Style_Analog about once a
' second, and OnPaint calls it too, so the two share the parsing fields under a lock. Style_Analog
' also starts the daily catalog update. Typing in TextBox1 restarts the catalog search thread, and
' mouse enter and leave expand or collapse the main form.
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.Threading

Public Class Form2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs RunClock; it is started once in Load.
    ''' </summary>
    Public ClockThread As System.Threading.Thread
    ''' <summary>
    ''' Holds the hour, then the minute, then the second while Style_Analog parses the time; it is
    ''' shared by the paint path and the clock thread and is only written under SyncLock Me.
    ''' </summary>
    Dim timePart As Integer
    Dim timeText As String
    Dim tensDigit As Integer
    Dim unitsDigit As Integer
    Dim thismonth As Integer
    Dim today As Integer
    ''' <summary>
    ''' Date of the last daily catalog update; Style_Analog compares only its Day with today's.
    ''' </summary>
    Dim lastchecked As Date

#Region "CONSTRUCTORS"

    ''' <summary>
    ''' PictureBox3_MouseDown has no Handles clause, so the AddHandler after InitializeComponent is
    ''' its only hookup.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        AddHandler PictureBox3.MouseDown, AddressOf PictureBox3_MouseDown
    End Sub

#End Region

#Region "LOAD"
    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Me.ShowInTaskbar = False
        ' RunClock runs on a worker thread and sets Label1 and Label2. This turns off the check
        ' that would otherwise throw on those cross-thread calls.
        Form.CheckForIllegalCrossThreadCalls = False

        ' Keeps the strip 5 pixels right of and 6 pixels below the main form's corner; OnPaint
        ' reapplies this offset.
        Me.Location = New Point(Form1.Location.X + 5, Form1.Location.Y + 6)
        BarView.ShowClockView(Me)
        ' A foreground thread by default, so it keeps the process alive until AppState.IsRunning turns
        ' False.
        ClockThread = New System.Threading.Thread(AddressOf Me.RunClock)
        ClockThread.Start()
        Me.TextBox1.Visible = False
        Me.PictureBox1.Visible = False
        Me.PictureBox3.Visible = False
        Me.PictureBox2.Visible = False
        ToolTip1.SetToolTip(Me.PictureBox1, "Configuration Menu")
        ToolTip2.SetToolTip(Me.PictureBox2, "Hide InSight.")
        Dim myTimeSpan As TimeSpan

        ' Moves timenow forward to about 03:01 of the next time hour 3 comes round. For 14:20:30,
        ' it adds 12h 40m 30s, giving 03:01:00 tomorrow. For 01:20:30, it adds 1h 40m 30s, giving
        ' 03:01:00 today. Subtracting a day then makes lastchecked today when loading after hour
        ' 3, so the first update waits for tomorrow's hour 3. Otherwise it is yesterday, so the
        ' update runs at today's hour 3.
        Dim timenow As Date = Now
        If timenow.Hour > 3 Then
            myTimeSpan = New TimeSpan(24 - timenow.Hour + 2, 60 - timenow.Minute, 60 - timenow.Second)
            timenow = timenow.Add(myTimeSpan)
        Else
            myTimeSpan = New TimeSpan(2 - timenow.Hour, 60 - timenow.Minute, 60 - timenow.Second)
            timenow = timenow.Add(myTimeSpan)
        End If
        lastchecked = timenow.Subtract(New TimeSpan(1, 0, 0, 0))


    End Sub
#End Region

#Region "PAINT"
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)


        ' Skipped while dragging so the drag code controls the position.
        If Not modFlags.GB_Dragging Then
            Me.Location = New Point(Form1.Location.X + 5, Form1.Location.Y + 6)
        End If


        If BarView.ClockViewShown = 1 Then
            ' Draws on a Graphics made from CreateGraphics, only while ClockViewShown is 1.
            Dim newG As Graphics = Me.CreateGraphics()
            Style_Analog(newG)
            newG.Dispose()
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Draws the current time as digit images and an AM or PM image onto g. It is called from
    ''' OnPaint and from the clock thread.
    ''' </summary>
    Public Sub Style_Analog(ByVal g As System.Drawing.Graphics)

        ' Any parse or draw exception is swallowed, leaving the previous digits on screen. Paint
        ' and the clock's loop draw on two threads, one after the other.
        SyncLock Me
            Try


                timePart = 0
                ' TimeOfDay formats as hh:mm:ss with an optional fraction, such as
                ' "14:05:09.1234567". Each step takes the text before the next colon and keeps the
                ' rest.
                timeText = Date.Now.TimeOfDay.ToString()
                timePart = timeText.Substring(0, timeText.IndexOf(":"))
                timeText = timeText.Substring(timeText.IndexOf(":") + 1)


                ' The hour is 24-hour, so 14 draws pm while its digits still show 1 and 4.
                If timePart >= 12 Then
                    g.DrawImage(My.Resources.pm, New Rectangle(154, 0, 27, 32))
                Else
                    g.DrawImage(My.Resources.am, New Rectangle(154, 0, 27, 32))
                End If

                ' Splits a two-digit value into tens and units, so 14 gives 1 and 4. ClockDigits is
                ' indexed by digit and must hold entries 0 through 9.
                unitsDigit = timePart Mod 10
                tensDigit = CInt((timePart - unitsDigit) / 10)
                ' Hours are drawn at x 52 and 67, minutes at 87 and 102, seconds at 122 and 137,
                ' and AM or PM at 154, all 32 pixels high.
                g.DrawImage(ClockGraphics.ClockDigits(tensDigit), New Rectangle(52, 0, 15, 32))
                g.DrawImage(ClockGraphics.ClockDigits(unitsDigit), New Rectangle(67, 0, 15, 32))

                Dim ret As Integer = timeText.IndexOf(":")
                timePart = timeText.Substring(0, timeText.IndexOf(":"))
                timeText = timeText.Substring(timeText.IndexOf(":") + 1)
                unitsDigit = timePart Mod 10
                tensDigit = CInt((timePart - unitsDigit) / 10)
                g.DrawImage(ClockGraphics.ClockDigits(tensDigit), New Rectangle(87, 0, 15, 32))
                g.DrawImage(ClockGraphics.ClockDigits(unitsDigit), New Rectangle(102, 0, 15, 32))

                ' The seconds text may carry a fraction, for example "09.1234567", so it is parsed
                ' with the invariant culture and floored, giving 9. Without a fraction, "09" also
                ' gives 9.
                timePart = Math.Floor(Convert.ToSingle(timeText, CultureInfo.InvariantCulture))
                unitsDigit = timePart Mod 10
                tensDigit = CInt((timePart - unitsDigit) / 10)
                g.DrawImage(ClockGraphics.ClockDigits(tensDigit), New Rectangle(122, 0, 15, 32))
                g.DrawImage(ClockGraphics.ClockDigits(unitsDigit), New Rectangle(137, 0, 15, 32))

                ' Runs UpdateCatalogs on its own thread at most once per calendar day, during hour 3.
                ' Setting lastchecked to Now blocks further runs until the day changes.
                If Date.Now.Hour = 3 And lastchecked.Day <> Date.Now.Day Then
                    Dim updateThread As New Thread(AddressOf CatalogSearch.UpdateCatalogs)
                    updateThread.Start()
                    lastchecked = Now
                End If
            Catch
            End Try
        End SyncLock

    End Sub
    ''' <summary>
    ''' Clock thread body. It draws once per loop until AppState.IsRunning turns False.
    ''' </summary>
    Public Sub RunClock()

        Dim thortn As Integer = 0
        Dim tickCount As Integer = 0

        ' One Graphics is created here and reused for the thread's whole life.
        Dim newG As Graphics = Me.CreateGraphics()
        today = Date.Now.Day


        ' The day is zero-padded, so 7 shows "07". The day and month labels are set only when the
        ' thread starts and are not refreshed by the loop.
        If today < 10 Then
            Me.Label2.Text = "0" + CStr(today)
        Else
            Me.Label2.Text = CStr(today)
        End If
        thismonth = Date.Now.Month
        ClockGraphics.SetMonthLabel(Me.Label1, thismonth)

        Do While AppState.IsRunning
            Try
                ' IsRunning is checked again here so no draw starts once shutdown has begun during
                ' the sleep.
                If Not modFlags.GB_Dragging And BarView.ClockViewShown = 1 And AppState.IsRunning Then
                    Style_Analog(newG)
                End If

                tickCount += 1
                ' With the 999 ms sleep, this forces a collection about every 100 seconds.
                If tickCount Mod 100 = 0 Then
                    System.GC.Collect()
                End If
            Catch
            End Try
            Thread.Sleep(999)
        Loop

    End Sub
#Region "MOUSE"
    ''' <summary>
    ''' The icon handlers swap between normal, hover and pressed images.
    ''' </summary>
    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter
        Me.PictureBox1.Image = My.Resources.settings_icon_enter


    End Sub

    Private Sub PictureBox1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseLeave
        Me.PictureBox1.Image = My.Resources.settings_icon


    End Sub

    Private Sub PictureBox2_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox2.MouseEnter
        Me.PictureBox2.Image = My.Resources.sleep_icon_enter


    End Sub

    Private Sub PictureBox2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox2.MouseLeave
        Me.PictureBox2.Image = My.Resources.sleep_icon

    End Sub

    Private Sub PictureBox2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseDown
        Me.PictureBox2.Image = My.Resources.sleep_icon_click
    End Sub

    Private Sub PictureBox2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseUp

        ' The hide icon does nothing while a dialog is open.
        If Not modIndex.BL_DialogOpen = 1 Then
            Form1.HideAll()
        End If

    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Me.PictureBox1.Image = My.Resources.settings_icon_click
    End Sub

    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        ' Releasing the button goes back to the hover image, because the cursor is still over the
        ' icon.
        Me.PictureBox1.Image = My.Resources.settings_icon_enter

        ' Opens search panel 1 only when no results panel or dialog is open and no catalog update
        ' is running.
        If modIndex.BL_ResultsPanelOpen = 0 And Not modIndex.BL_DialogOpen = 1 And Not AppState.IsUpdatingCatalogs Then
            Form1.ShowSearchPanel(1)
        End If


    End Sub

    ''' <summary>
    ''' Starts a new search on each edit. Any exception is swallowed, so a failure leaves the
    ''' previous search state in place.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        Try
            If Not BarFlags.nosco And sender.enabled = True Then
                Dim query As String = TextBox1.Text
                ' The filter is cleared before the new query is stored, so results are never
                ' filtered by a stale filter.
                Form1.frm_preview.FilterBox.Text = ""
                AppState.QueryText = query.ToLower
                AppState.FilterText = ""

                ' An empty query still clears the stored query and filter, but starts no search.
                If query.Length = 0 Then
                    Exit Sub
                End If

                Form1.frm_preview.ResultsScrollBar.Value = 0

                ' A running search is aborted and its catalog closed before a new RunSearch thread
                ' is started, so only one search thread is started at a time by this handler.
                If AppState.IsSearching Then
                    CatalogSearch.SearchThread.Abort()
                    CatalogSearch.CloseCatalog()
                    CatalogSearch.SearchThread = New Thread(AddressOf CatalogSearch.RunSearch)
                    CatalogSearch.SearchThread.Start()
                Else
                    CatalogSearch.SearchThread = New Thread(AddressOf CatalogSearch.RunSearch)
                    CatalogSearch.SearchThread.Start()
                End If

                ' Opens the results panel on the first keystroke, then puts focus and the caret
                ' back at the end of the text so typing continues.
                If modIndex.BL_ResultsScreenOpen = 0 Then
                    Form1.ShowSearchPanel(2)
                    Me.Focus()
                    TextBox1.Focus()
                    TextBox1.SelectionStart = TextBox1.TextLength
                    TextBox1.SelectionLength = 0
                End If

                ' Stops preview playback: it moves the track to its end, aborts the play thread
                ' and resets the elapsed time, background, play button and track index.
                If BarFlags.musicplaying Then

                    If Not IsNothing(SearchData.TrackAudio) Then
                        SearchData.TrackAudio.CurrentPosition = SearchData.TrackAudio.Duration
                    End If

                    Form1.frm_preview.PlayThread.Abort()
                    Form1.frm_preview.IsPlaying = 0
                    BarFlags.musicplaying = False
                    ShowElapsedTime(Form1.frm_preview, 0)
                    Form1.frm_preview.GetMusicBackground().Image = My.Resources.music_background
                    Form1.frm_preview.GetPlayButton().Image = My.Resources.play_button
                    Form1.frm_preview.TrackIndex = 0


                End If


                Form1.frm_preview.IsPlaying = 0

            End If

        Catch
        End Try
    End Sub
    Private Sub Form2_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.MouseLeave

        ' Does nothing during a drag, when nosco is set or while a dialog is open.
        If Not modFlags.GB_Dragging And Not BarFlags.nosco And Not modIndex.BL_DialogOpen = 1 Then
            If modWait.ML_Collapsed = 0 Then
                Dim mousepos As Point
                Dim area As Rectangle
                If Not modFlags.GB_Dragging Then
                    mousepos = New Point(MousePosition.X, MousePosition.Y)
                    mousepos = Form1.PointToClient(mousepos)
                    area = Form1.ClientRectangle
                    ' Hides only when the cursor is also outside the main window. modWait.ML_Collapsed
                    ' stays 1 until MouseEnter resets it, so this runs once per exit.
                    If Not Form1.PointerOnBar() And modSearch.Animating = 0 And Not AppState.Mode = 12 Then
                        modWait.ML_Collapsed = 1
                        modWait.ML_Expanded = 0
                        If Not BarFlags.keepvisible Then
                            Form1.Collapse()
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub Form2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove


    End Sub

    Private Sub Form2_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter

        ' Expands only on the first enter after a collapse, guarded by both ML_Expanded and
        ' Expanded_int.
        If Not modFlags.GB_Dragging And Not BarFlags.nosco And Not modIndex.BL_DialogOpen = 1 Then
            If modWait.ML_Expanded = 0 Then
                If Form1.Expanded_int = 0 Then
                    modWait.ML_Collapsed = 0
                    ' Expanded_int is set before fading in, so repeated enters don't start a second
                    ' fade.
                    Form1.Expanded_int = 1
                    BarView.ShowSearchView(Form1.frm_search)
                    ' Reopens the search panel that was showing before the collapse, if there was
                    ' one.
                    If Form1.SearchResult_int > 0 Then
                        Form1.ShowSearchPanel(Form1.SearchResult_int)
                    End If
                    modWait.ML_Expanded = 1
                End If
            End If
        End If

    End Sub

    Protected Overrides ReadOnly Property CreateParams() _
    As System.Windows.Forms.CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' Adds the extended window style bit &H80 to the styles set by the base class.
            cp.ExStyle = cp.ExStyle Or &H80
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' No return value is set, so this returns False in every case after possibly moving focus.
    ''' </summary>
    Protected Overrides Function ProcessTabKey(ByVal forward As Boolean) As Boolean
        If TextBox1.Focused Then
            ' Tab from the search box moves focus to the filter box only in these modes.
            If AppState.Mode < 8 Or AppState.Mode = 10 Then
                Form1.frm_preview.FilterBox.Focus()
            End If
        End If
    End Function


    Public Sub callclose()

        ' Clears Owner first, so closing this form is not tied to an owner form.
        Me.Owner = Nothing
        Me.Close()
    End Sub
#End Region

    Private Sub PictureBox3_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox3.MouseEnter
        Me.Cursor = Cursors.SizeAll
    End Sub

    ''' <summary>
    ''' Starts a drag: setting GB_Dragging also stops OnPaint from repositioning and stops the clock
    ''' thread from drawing.
    ''' </summary>
    Private Sub PictureBox3_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The drag runs on its own thread, so this thread is free to take the MouseUp that ends it.
        modFlags.GB_Dragging = True
        Dim dragThread As New Thread(AddressOf Form1.DragForm)
        dragThread.Start()
    End Sub

    Private Sub PictureBox3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox3.MouseUp
        Me.Cursor = Cursors.Arrow
        ' Ending the drag lets OnPaint snap the strip back to its offset from the main form.
        modFlags.GB_Dragging = False
    End Sub

    Private Sub PictureBox3_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox3.MouseLeave
        Me.Cursor = Cursors.Arrow
    End Sub

End Class
