''' <summary>
''' The results screen, panel 2 under the bar. It shows the rows of ù.í in lf (title), lg
''' (detail) and li (check), paged by the scroll bar íý; the tabs at the top switch the mode
''' (TabModes.SwitchMode), and the same rows serve as the music player's playlist. The preview
''' pop-up (AttractionPanel) sits under it.
''' </summary>
Public Class âï
    Inherits System.Windows.Forms.Form

    ''' <summary>The category bars of the overview, by catalog index; slot 2 stays empty.</summary>
    Public Shared ma(6) As PictureBox

    Public lf(14) As Label
    Public lg(14) As Label
    Public li(14) As PictureBox
    ''' <summary>Number of rows the current mode shows.</summary>
    Public ll As Integer = 0
    Public WithEvents íý As New VScrollBar
    ''' <summary>The filter box at the top; typing in the bar clears it, Tab from the bar reaches it.</summary>
    Public WithEvents íì As New TextBox
    Public WithEvents íú As New PictureBox
    Public WithEvents îó As New PictureBox
    Public WithEvents íç As New PictureBox
    Public WithEvents íÿ As New PictureBox
    Public WithEvents êè As New PictureBox
    ''' <summary>Backdrop of the top and of the rows.</summary>
    Public îí As New PictureBox
    Public ëí As New PictureBox
    ''' <summary>How many rows were found.</summary>
    Public îî As New Label
    Public WithEvents íå As New Label
    Public WithEvents ëî As New Label
    Private categoryBars(6) As PictureBox

    ' The music player: play button, volume bar, elapsed time, track labels and the other
    ' buttons of its panel.
    Public WithEvents íó As New PictureBox
    Public êé As New PictureBox
    Public êì As New PictureBox
    Public íí As New PictureBox
    Public íî As New PictureBox
    Public íñ As New PictureBox
    Public íù As New PictureBox
    Public êù As New PictureBox
    Private musicBackground As New PictureBox
    Public ëó As New Label
    Public ëñ As New Label
    Public ëù As New Label
    Public ëú As New Label
    Public ëç As New Label
    Public ëÿ As New Label
    Public lj(5) As Label
    Public lk(9) As Bitmap
    Public lh(11) As Image
    ''' <summary>The highlighted tab, and the image it takes back when another is chosen.</summary>
    Public lr As PictureBox
    Public ls As Bitmap
    ''' <summary>The playing thread, 1 while playing, and the playlist index of the track.</summary>
    Public buttload As System.Threading.Thread
    Public bsw As Integer = 0
    Public s As Integer = 0

    ''' <summary>The row refresh thread; it runs while lx is 0.</summary>
    Public lz As System.Threading.Thread
    Public lx As Integer = 0

    Public AttractionPanel As Form6

    Public Sub New()
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Me.ShowInTaskbar = False
        Me.BackColor = Color.Black
        Me.StartPosition = FormStartPosition.Manual
        Me.ClientSize = New Size(264, 636)
        Dim i As Integer
        Dim tabs() As PictureBox = {íú, îó, íç, íÿ, êè}
        For i = 0 To 4
            tabs(i).Location = New Point(4 + 34 * i, 602)
            tabs(i).Size = New Size(32, 32)
            tabs(i).SizeMode = PictureBoxSizeMode.StretchImage
            tabs(i).Cursor = Cursors.Hand
            Me.Controls.Add(tabs(i))
        Next
        For i = 0 To 14
            lf(i) = New Label
            lf(i).Size = New Size(210, 14)
            lf(i).Cursor = Cursors.Hand
            lf(i).Tag = i
            AddHandler lf(i).Click, AddressOf Row_Click
            AddHandler lf(i).MouseEnter, AddressOf Row_MouseEnter
            AddHandler lf(i).MouseLeave, AddressOf Row_MouseLeave
            lg(i) = New Label
            lg(i).Size = New Size(218, 12)
            li(i) = New PictureBox
            li(i).Size = New Size(16, 16)
            li(i).BackgroundImageLayout = ImageLayout.Stretch
            li(i).Tag = i
            AddHandler li(i).Click, AddressOf Check_Click
            Me.Controls.Add(lf(i))
            Me.Controls.Add(lg(i))
            Me.Controls.Add(li(i))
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
        íì.Location = New Point(22, 38)
        íì.Size = New Size(220, 20)
        íý.Location = New Point(247, 90)
        íý.Size = New Size(17, 480)
        íý.Minimum = 0
        îî.Location = New Point(210, 580)
        îî.AutoSize = True
        îî.ForeColor = Color.Gray
        For Each lbl As Label In New Label() {íå, ëî}
            lbl.AutoSize = True
            lbl.ForeColor = Color.White
            lbl.BackColor = Color.Transparent
            lbl.Cursor = Cursors.Hand
        Next
        ëî.Location = New Point(110, 580)
        íó.SizeMode = PictureBoxSizeMode.StretchImage
        íó.Cursor = Cursors.Hand
        êé.Location = New Point(180, 180)
        êé.Size = New Size(62, 12)
        êì.Location = New Point(180, 150)
        êì.Size = New Size(36, 14)
        musicBackground.Location = New Point(0, 110)
        musicBackground.Size = New Size(264, 98)
        musicBackground.SizeMode = PictureBoxSizeMode.StretchImage
        musicBackground.Image = My.Resources.music_background
        For Each lbl As Label In New Label() {ëó, ëñ, ëù, ëú, ëç, ëÿ}
            lbl.AutoSize = True
            lbl.ForeColor = Color.White
            lbl.BackColor = Color.Transparent
        Next
        îí.Location = New Point(0, 600)
        îí.Size = New Size(264, 36)
        îí.BackColor = Color.Black
        ëí.Location = New Point(0, 0)
        ëí.Size = New Size(264, 636)
        ëí.Image = My.Resources.search_results_bar
        Me.Controls.AddRange(New Control() {íì, íý, îî, íå, ëî, íó, êé, êì, íí, íî, íñ, íù, êù, ëó, ëñ, ëù, ëú, ëç, ëÿ, musicBackground, îí, ëí})
        ' Leaving the screen, from itself or from any of its controls, is leaving the bar.
        AddHandler Me.MouseLeave, AddressOf Screen_MouseLeave
        For Each ctl As Control In Me.Controls
            AddHandler ctl.MouseLeave, AddressOf Screen_MouseLeave
        Next
        TabModes.HideAllControls(Me)
        âô.ì(Me)
        âô.ã(Me)
        âô.ý(Me)
    End Sub

    Private Sub âï_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The pop-up places itself under this screen, so it is made once the screen is in its place.
        Me.Location = New Point(Form1.Location.X + 5, Form1.Location.Y + 41)
        AttractionPanel = New Form6
        TabModes.UpdateTabBitmaps(Me)
        TabModes.SwitchMode(0)
        Me.BeginInvoke(New MethodInvoker(AddressOf Me.Hide))
    End Sub

    Public Function êÿ() As PictureBox
        Return categoryBars(0)
    End Function
    Public Function îè() As PictureBox
        Return categoryBars(1)
    End Function
    Public Function îì() As PictureBox
        Return categoryBars(3)
    End Function
    Public Function îý() As PictureBox
        Return categoryBars(4)
    End Function
    Public Function îå() As PictureBox
        Return categoryBars(5)
    End Function
    Public Function îé() As PictureBox
        Return categoryBars(6)
    End Function
    Public Function getbackgroundbutton() As PictureBox
        Return musicBackground
    End Function
    Public Function getplsButton() As PictureBox
        Return íó
    End Function

    ''' <summary>
    ''' Shows the bar of catalog iIndex at location; the search thread calls it, so the screen's
    ''' own thread does the work.
    ''' </summary>
    Public Shared Sub âõ(ByVal iIndex As Integer, ByVal location As Point)
        If IsNothing(ma(iIndex)) Then Exit Sub
        õ.ba.frm_preview.Invoke(New MethodInvoker(Sub()
                                                ma(iIndex).Location = location
                                                ma(iIndex).Image = TabModes.TabImages(iIndex)
                                                ma(iIndex).Visible = True
                                                ma(iIndex).Enabled = True
                                                ma(iIndex).BringToFront()
                                            End Sub))
    End Sub

    ''' <summary>
    ''' Starts the thread that shows the rows again whenever õ.ââ says the list changed.
    ''' </summary>
    Public Sub StartRows()
        If Not IsNothing(lz) AndAlso lz.IsAlive Then Exit Sub
        lx = 0
        õ.âã = True
        lz = New System.Threading.Thread(AddressOf RowLoop)
        lz.IsBackground = True
        lz.Start()
    End Sub

    Private Sub RowLoop()
        Do While lx = 0 And õ.âì
            If õ.ââ And Me.IsHandleCreated Then
                õ.ââ = False
                Me.Invoke(New MethodInvoker(AddressOf ShowRows))
            End If
            System.Threading.Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>
    ''' Fills the ll rows from ù.í, from the scroll bar's position on.
    ''' </summary>
    Public Sub ShowRows()
        Dim first As Integer = 0
        ' The search thread refills ù.í meanwhile, so the rows come from a copy of it.
        Dim rows() As Object
        Try
            rows = ù.í.ToArray()
        Catch
            Exit Sub
        End Try
        Dim count As Integer = rows.Length
        If íý.Visible Then
            íý.Maximum = Math.Max(0, count - 1)
            first = íý.Value
        End If
        For i As Integer = 0 To ll - 1
            Dim row As âë = Nothing
            If first + i < count Then row = CType(rows(first + i), âë)
            If IsNothing(row) Then
                lf(i).Text = ""
                lg(i).Text = ""
                li(i).Visible = False
            Else
                lf(i).Text = row.è
                lg(i).Text = row.ì
                li(i).Visible = õ.í <> 10 And Not (row.ý = 19 Or row.ý = 13 Or row.ý = 14)
                ' A checked row shows the check; an unchecked one an empty box.
                li(i).BackColor = If(row.ò, Color.Transparent, Color.DimGray)
                li(i).BackgroundImage = If(row.ò, My.Resources.check, Nothing)
            End If
        Next
        îî.Text = (CatalogSearch.iResultIndex + 1) & " rows"
    End Sub

    Private Function RowAt(ByVal sender As Object) As âë
        Dim index As Integer = CInt(sender.Tag)
        If íý.Visible Then index += íý.Value
        If index < ù.í.Count Then Return CType(ù.í(index), âë)
        Return Nothing
    End Function

    Private Sub Row_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim row As âë = RowAt(sender)
        If IsNothing(row) Then Exit Sub
        Try
            If row.ý = 6 Or row.ý = 7 Then
                Search._open(row.ý, row)
            ElseIf row.ý = 19 Or row.ý = 13 Or row.ý = 14 Then
            ElseIf õ.í = 10 Then
                ' In the player a row chooses the track.
                s = ù.í.IndexOf(row)
                âô.â(Me, s)
            ElseIf row.ý = 5 Then
                Process.Start(row.â)
            Else
                Process.Start(row.â & row.è)
            End If
        Catch
        End Try
    End Sub

    Private Sub Check_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim row As âë = RowAt(sender)
        If IsNothing(row) Then Exit Sub
        row.ò = Not row.ò
        ShowRows()
    End Sub

    ''' <summary>
    ''' The pointer on a row shows the preview of its file, by its kind.
    ''' </summary>
    Private Sub Row_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        Dim row As âë = RowAt(sender)
        If IsNothing(row) Then Exit Sub
        If row.ý = 19 Or row.ý = 13 Or row.ý = 14 Or row.ý = 6 Or row.ý = 7 Then Exit Sub
        Dim path As String = row.â & row.è
        ' Set first: the music preview's player runs while it is set.
        õ.ü = True
        Dim extension As String = System.IO.Path.GetExtension(row.è).TrimStart(".").ToLower
        If row.ý = 5 Then
            AttractionPanel.folderpreviewshow(row.â)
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
            õ.ü = False
            Exit Sub
        End If
        AttractionPanel.Location = New Point(Me.Location.X - 5, Me.Location.Y + Me.Height + 5)
    End Sub

    Private Sub Row_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        õ.ü = False
    End Sub

    Friend Sub Screen_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        If Not õ.ba.PointerOnBar() Then õ.ba.Form1_MouseLeave(sender, e)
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

    Private Sub íú_Click(ByVal sender As Object, ByVal e As EventArgs) Handles íú.Click
        TabModes.SwitchMode(0)
    End Sub
    Private Sub îó_Click(ByVal sender As Object, ByVal e As EventArgs) Handles îó.Click
        TabModes.SwitchMode(8)
    End Sub
    Private Sub íç_Click(ByVal sender As Object, ByVal e As EventArgs) Handles íç.Click
        TabModes.SwitchMode(10)
    End Sub
    Private Sub íÿ_Click(ByVal sender As Object, ByVal e As EventArgs) Handles íÿ.Click
        TabModes.SwitchMode(11)
    End Sub
    Private Sub êè_Click(ByVal sender As Object, ByVal e As EventArgs) Handles êè.Click
        TabModes.SwitchMode(12)
    End Sub

    ''' <summary>
    ''' The filter of the search ("@d" a drive, "@text" a folder, "-text" a name left out, "a or b")
    ''' runs the search again with the bar's query.
    ''' </summary>
    Private Sub íì_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles íì.TextChanged
        If íì.Focused And (õ.í < 8 Or õ.í = 10) Then
            Dim search As New õ
            search.è(õ.ba.frm_search.TextBox1.Text, íì.Text)
        End If
    End Sub

    Private Sub íý_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles íý.ValueChanged
        ShowRows()
    End Sub

    ''' <summary>
    ''' "Select All" checks every row; in the player the same label writes the playlist.
    ''' </summary>
    Private Sub íå_Click(ByVal sender As Object, ByVal e As EventArgs) Handles íå.Click
        If õ.í = 10 Then
            Dim dialog As New SaveFileDialog
            dialog.Filter = "M3U playlist|*.m3u"
            If dialog.ShowDialog() = DialogResult.OK Then WritePlaylist(dialog.FileName)
        Else
            For Each row As âë In ù.í
                If Not (row.ý = 19 Or row.ý = 13 Or row.ý = 14) Then row.ò = True
            Next
            ShowRows()
        End If
    End Sub

    Public Sub WritePlaylist(ByVal fileName As String)
        Dim writer As New System.IO.StreamWriter(fileName)
        For Each row As âë In ù.í
            If row.ý <> 19 Then writer.WriteLine(row.â & row.è)
        Next
        writer.Close()
    End Sub

    ''' <summary>
    ''' Deletes the files and folders of the checked rows, and drops their rows.
    ''' </summary>
    Private Sub ëî_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ëî.Click
        For Each row As âë In ù.í.ToArray()
            If row.ò Then
                Try
                    If row.ý = 5 Then
                        System.IO.Directory.Delete(row.â, True)
                    Else
                        System.IO.File.Delete(row.â & row.è)
                    End If
                    ' The overview lays its rows out by position: there a spacer takes the row's place.
                    If õ.í = 0 Then
                        ù.í(ù.í.IndexOf(row)) = New âë With {.ý = 19}
                    Else
                        ù.í.Remove(row)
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
    Private Sub íó_Click(ByVal sender As Object, ByVal e As EventArgs) Handles íó.Click
        If bsw = 0 Then
            If s >= ù.í.Count Then Exit Sub
            bsw = 1
            fr.musicplaying = True
            buttload = New System.Threading.Thread(AddressOf PlayTrack)
            buttload.IsBackground = True
            buttload.Start(CType(ù.í(s), âë))
        Else
            bsw = 0
        End If
    End Sub

    Private Sub PlayTrack(ByVal track As Object)
        Dim frame As Integer = 0
        Try
            ù.bc = New Microsoft.DirectX.AudioVideoPlayback.Audio(track.â & track.è)
            ù.bc.Play()
            Do While bsw = 1 And ù.bc.Playing And õ.âì
                Me.Invoke(New MethodInvoker(Sub()
                                                buttono(Me, CInt(Math.Floor(ù.bc.CurrentPosition)))
                                                musicBackground.Image = lh(frame Mod 12)
                                            End Sub))
                frame += 1
                System.Threading.Thread.Sleep(250)
            Loop
            ù.bc.Stop()
        Catch
        End Try
        bsw = 0
        fr.musicplaying = False
        Me.Invoke(New MethodInvoker(Sub()
                                        buttono(Me, 0)
                                        musicBackground.Image = My.Resources.music_background
                                    End Sub))
    End Sub

    Public Sub Closeall()
        lx = 1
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
