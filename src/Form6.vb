' A borderless pop-up that shows a preview of the selected item next to Form1: an image, a program
' file, a text file, a music or movie file, or a folder. A background fade thread raises or lowers
' Opacity according to AppState.ShowPreview for as long as AppState.IsRunning is true. Each public
' preview method first calls previewback to hide every label and reset the picture box, then lays
' out its own controls. Text previews read the file on a worker thread that refills two labels in
' turn while Timer1 scrolls them upward. Music previews read tags through dataentry or wmaentry
' and can play the song on another thread until dataentry.previewplaying is cleared.
Imports System.IO
Imports System.threading
Public Class Form6
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Runs the fade loop in fadeloop for as long as the form exists; it starts from Form6_Load.
    ''' </summary>
    Private fadethread As New Thread(New ThreadStart(AddressOf Me.fadeloop))
    ''' <summary>
    ''' Set to 1 on each fade-in pass and back to 0 when fading out.
    ''' </summary>
    Dim fadingin As Integer
    ''' <summary>
    ''' Fifteen labels, indices 0 to 14, built in Form6_Load; musicback uses 0 to 8 for tag fields
    ''' and moviefixedposition uses 9 to 14 for video details.
    ''' </summary>
    Dim label(14) As Label
    ''' <summary>
    ''' Starts out unstarted, so IsAlive is false on the first textpreview; textpreview replaces it
    ''' with a new thread for each file.
    ''' </summary>
    Public textthread As Thread = New Thread(AddressOf Me.threadtext)
    Public threadmainsong As Thread
    ''' <summary>
    ''' Holds Label1 and Label2, set in the constructor; the text preview uses them as two panes
    ''' that take turns scrolling.
    ''' </summary>
    Dim form6label(1) As Label
    Dim sreader2 As StreamReader
    Dim obj As Object = 0
    Dim stringtext As String
    ''' <summary>
    ''' Number of lines placed in each text pane; the scroll wait in threadtext uses it to bound how
    ''' long a pane scrolls.
    ''' </summary>
    Dim linecount(1) As Integer
    ''' <summary>
    ''' Timer1 moves the panes only while this is 1.
    ''' </summary>
    Dim timerflag As Integer
    Dim filestream2 As FileStream
    Dim scrollticks As Integer
    Dim titletext As String
    Private labelx As Integer
    Private labely As Integer
    ''' <summary>
    ''' cleartextlabels sets this to 1, and the outer loop in threadtext runs only while it is
    ''' nonzero.
    ''' </summary>
    Public textflag As Integer
    ''' <summary>
    ''' loadmusic sets this to 0 when playback ends or fails.
    ''' </summary>
    Public audioflag As Integer = 0

    Sub New()
        MyBase.New()
        ' Opacity is set to 0 before the form is built and shown, so the form is invisible until
        ' the fade loop raises it.
        Me.Opacity = 0
        Me.InitializeComponent()
        Me.Owner = Form1
        ' Maps ID3 frame IDs, both four-letter and three-letter forms, to display captions; a new
        ' table is created here each time, so Add never meets a duplicate key.
        dataentry.tagtable = New Hashtable
        dataentry.tagtable.Add("TIT2", "Song Title ")
        dataentry.tagtable.Add("TT2", "Song Title ")
        dataentry.tagtable.Add("TYER", "Year ")
        dataentry.tagtable.Add("TALB", "Album ")
        dataentry.tagtable.Add("TRCK", "Track NO.  ")
        dataentry.tagtable.Add("TPE2", "Band ")
        dataentry.tagtable.Add("TPE1", "Artist ")
        dataentry.tagtable.Add("TLEN", "Length ")
        dataentry.tagtable.Add("TCON", "Genre ")
        dataentry.tagtable.Add("TYE", "Year ")
        dataentry.tagtable.Add("TAL", "Album ")
        dataentry.tagtable.Add("TRK", "Track NO.  ")
        dataentry.tagtable.Add("TP2", "Band ")
        dataentry.tagtable.Add("TP1", "Artist ")
        dataentry.tagtable.Add("TLE", "Length ")
        dataentry.tagtable.Add("TCO", "Genre ")
        dataentry.tagtable.Add("APIC", "Album_Art")
        ' The form is shown at once but stays invisible because its opacity is 0.
        Me.Visible = True
        Me.form6label(0) = Label1
        Me.form6label(1) = Label2
        ' Places the pop-up 5 px below the results screen, lined up with Form1's left edge.
        Me.Location = New Point(Form1.Location.X, Form1.frm_preview.Location.Y + Form1.frm_preview.Height + 5)
    End Sub

    ''' <summary>
    ''' Fades in by 0.01 every 8 ms, stopping at about 0.96 because the check allows one step past
    ''' 0.95. Fades out by 0.01 every 6 ms. A full fade-in takes at least 96 x 8 ms, about 0.77 s.
    ''' Exceptions are swallowed so the loop keeps running until AppState.IsRunning is false.
    ''' </summary>
    Sub fadeloop()
        While AppState.IsRunning
            Try
                If AppState.ShowPreview Then
                    If Me.Opacity <= 0.95 Then
                        ' Opacity belongs to the UI thread, so the step runs through Invoke; if
                        ' the form is gone, Invoke throws and the empty Catch keeps the loop
                        ' alive.
                        Me.Invoke(New MethodInvoker(Sub() Me.Opacity = Me.Opacity + 0.01))
                    End If
                    fadingin = 1
                    Thread.Sleep(8)
                Else
                    If Not AppState.ShowPreview Then
                        If fadingin = 1 Then
                            fadingin = 0
                        End If
                        ' Form.Opacity clamps assigned values to the range 0 to 1, so fade-out
                        ' steps stop at 0.
                        If Me.Opacity <> 0 Then

                            Me.Invoke(New MethodInvoker(Sub() Me.Opacity = Me.Opacity - 0.01))
                        End If
                        Thread.Sleep(6)
                    End If
                End If
            Catch
            End Try
        End While
    End Sub
    Private Sub Form6_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Changes to controls from other threads are allowed; the fade and text threads hand theirs
        ' to this form's thread with Invoke, as Windows does by itself and Mono does not.
        Control.CheckForIllegalCrossThreadCalls = False
        FormBorderStyle = Windows.Forms.FormBorderStyle.None
        ShowInTaskbar = False
        ' Load runs once per form, so the fade thread is started only once; starting it a second
        ' time would throw.
        fadethread.Start()
        Dim count As Integer = 0
        Dim stylemain As New Font("Arial", 8, Drawing.FontStyle.Regular)
        count = 0
        ' Creates fifteen hidden, transparent, auto-sized labels named wlabel0 to wlabel14 that
        ' share one Arial 8 font.
        Do
            Me.label(count) = New Label
            Me.Controls.Add(Me.label(count))
            Me.label(count).Location = New Point(0, 0)
            Me.label(count).Visible = False
            Me.label(count).Name = "wlabel" & count
            Me.label(count).Font = stylemain
            Me.label(count).AutoSize = True
            Me.label(count).BackColor = Color.Transparent
            count += 1
        Loop While count <= 14
        ' Label 3 holds the track number, shown large and gray; musicback moves it to the upper
        ' right.
        Me.label(3).Font = New Font("Arial", 16, Drawing.FontStyle.Regular)
        Me.label(3).ForeColor = Color.Gray

    End Sub
    ''' <summary>
    ''' Puts the form back into a neutral state that every preview starts from: the picture box is
    ''' hidden, bordered and 64x64 at (2,2), all labels are hidden, and Label2 has no size limit.
    ''' </summary>
    Public Sub previewback()
        Me.BackgroundImage = My.Resources.preview_back
        Me.PictureBox1.Visible = False
        Me.PictureBox1.Location = New Point(2, 2)
        Me.PictureBox1.Size = New System.Drawing.Size(64, 64)
        Me.PictureBox1.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.SizeMode = PictureBoxSizeMode.CenterImage
        Me.form6label(0).Visible = False
        Me.form6label(1).Visible = False
        Me.form6label(1).MaximumSize = New Size(0, 0)
        Me.form6label(0).BackColor = Color.Transparent
        Me.form6label(1).BackColor = Color.Transparent
        Dim count As Integer = 0
        For count = 0 To 14 Step 1
            Me.label(count).Visible = False
        Next
    End Sub
    ''' <summary>
    ''' Scales the image to fit 120 px high, then 150 px wide, keeping its aspect ratio. For
    ''' example, 800x600 becomes 160x120 by height and then 150x112 by width, because CInt(112.5)
    ''' rounds to the even number 112.
    ''' </summary>
    Public Sub imagepreview(ByVal str As String)
        Me.previewback()
        Me.BackgroundImage = My.Resources.preview_image_back
        Dim height, width As Integer
        With Me.PictureBox1
            .Size = New Point(144, 150)
        End With
        Me.PictureBox1.BorderStyle = Windows.Forms.BorderStyle.None

        Me.PictureBox1.Visible = True

        Dim myCallback As Image.GetThumbnailImageAbort
        Dim myIntPtr As IntPtr
        myCallback = Nothing
        Try
            Dim myImage As Bitmap
            myImage = New Bitmap(str)
            If myImage.Height > 120 Then
                height = 120
                width = CInt(120 * (myImage.Width / myImage.Height))
            Else
                height = myImage.Height
                width = myImage.Width
            End If

            If width > 150 Then
                width = 150
                height = CInt(150 * (myImage.Height / myImage.Width))
            End If
            Me.PictureBox1.Image = myImage.GetThumbnailImage(width, height, myCallback, myIntPtr)
            ' The thumbnail is a separate image, so the source bitmap can be disposed; this
            ' releases the lock a Bitmap holds on its file.
            myImage.Dispose()
        Catch
            ' Any file that cannot be loaded as a bitmap leaves the picture empty.
            Me.PictureBox1.Image = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Layout for a program preview: a 32x32 icon at the top left, the name beside it, and the
    ''' details below, wrapped at 262 px with no height limit.
    ''' </summary>
    Sub previewapplication()
        Me.PictureBox1.Location = New Point(10, 6)
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.BorderStyle = Windows.Forms.BorderStyle.None
        Me.PictureBox1.Visible = True
        Me.form6label(0).Location = New Point(45, 8)
        Me.form6label(0).Text = ""
        Me.form6label(0).Visible = True
        Me.form6label(1).Location = New Point(5, 38)
        Me.form6label(1).Text = ""
        Me.form6label(1).Visible = True
        Me.form6label(0).ForeColor = Color.White
        Me.form6label(1).ForeColor = Color.White
        Me.form6label(1).MaximumSize = New Size(262, 0)
    End Sub
    ''' <summary>
    ''' Shows the file's associated icon, its name and extension, and its dates, size and folder.
    ''' </summary>
    Public Sub applicationpreview(ByVal str As String)
        Me.previewback()
        Me.previewapplication()
        Try
            Dim files As New FileInfo(str)
            Me.PictureBox1.Image = Icon.ExtractAssociatedIcon(str).ToBitmap
            Dim bytes As Single
            Dim size, prev As String
            prev = files.Name & vbNewLine & "Extension:- " & files.Extension
            Me.form6label(0).Text = prev
            bytes = files.Length
            size = ""
            ' The size is shown in MB when it is at least 1 MB and otherwise in KB. For example,
            ' 3,145,728 bytes gives 3 MB, and 524,288 bytes gives 0.5 MB, which becomes 512 KB.
            bytes = bytes / 1024 / 1024
            If bytes >= 1 Then
                size = bytes & " MB"
            Else
                bytes = bytes * 1024
                size = bytes & " KB"
            End If
            prev = ""
            prev = files.CreationTime & vbNewLine & "Size:- " & size & vbNewLine & _
            "Last Accessed:- " & files.LastAccessTimeUtc & vbNewLine & "Location:- " & files.Directory.ToString
            Me.form6label(1).Text = prev
        Catch
            ' A program deleted since it was indexed has no icon to show.
            Me.form6label(0).Text = "Error accessing the file."
        End Try

    End Sub
    ''' <summary>
    ''' Opens the file on this thread, then hands the reader to threadtext and starts Timer1 to
    ''' scroll the panes. If opening fails, no thread starts and the error appears in Label1.
    ''' </summary>
    Public Sub textpreview(ByVal str As String)
        Me.previewback()
        Me.cleartextlabels()
        ' Aborts any earlier reader thread first and waits until it has closed its file, so only
        ' one thread uses sreader2 and filestream2.
        If Me.textthread.IsAlive Then
            Me.textthread.Abort()
            Me.textthread.Join()
        End If
        Try
            ' threadtext's Finally closes this stream and its reader.
            Me.filestream2 = New IO.FileStream(str, FileMode.Open, FileAccess.Read)
            Me.sreader2 = New StreamReader(Me.filestream2)

            Me.textthread = New Threading.Thread(AddressOf threadtext)
            Me.textthread.Start()
            Me.timer1.Start()
        Catch
            Me.Label1.Visible = True
            Me.Label1.Location = New Point(7, 3)
            Me.Label1.Text = "Error accessing the file."

        End Try
    End Sub

    ''' <summary>
    ''' Shows both panes empty on a black background and lets the reader loop in threadtext run.
    ''' </summary>
    Sub cleartextlabels()
        For i As Integer = 0 To 1 Step 1
            Me.form6label(i).Text = ""
            Me.form6label(i).Visible = True
            Me.form6label(i).BackColor = Color.Black
        Next
        Me.textflag = 1
    End Sub
    ''' <summary>
    ''' Fills the first page: up to 7 lines into pane 0 at y 9, then up to 7 more into pane 1 at y
    ''' 112, below it. Every line after a pane's first is cut to 80 characters, and linecount
    ''' records how many lines each pane got.
    ''' </summary>
    Sub filltextlabels()
        Dim title As String = ""
        ' An empty file leaves both panes with empty text.
        If Me.sreader2.EndOfStream = False Then
            title = Me.sreader2.ReadLine
            Me.linecount(0) = 1
            Do While Me.linecount(0) < 7 And Me.sreader2.EndOfStream = False
                Me.stringtext = sreader2.ReadLine
                If Me.stringtext.Length > 80 Then
                    Me.stringtext = Me.stringtext.Substring(0, 80)
                End If
                title = title + vbNewLine + Me.stringtext
                Me.linecount(0) += 1
            Loop
        End If
        Me.form6label(0).Text = title
        Me.form6label(0).Location = New Point(7, 9)

        title = ""
        If Me.sreader2.EndOfStream = False Then
            title = sreader2.ReadLine
            Me.linecount(1) = 1
            Do While Me.linecount(1) < 7 And Me.sreader2.EndOfStream = False
                Me.stringtext = sreader2.ReadLine
                If Me.stringtext.Length > 80 Then
                    Me.stringtext = Me.stringtext.Substring(0, 80)
                End If
                title = title + vbNewLine + Me.stringtext
                Me.linecount(1) += 1
            Loop
        End If
        Me.form6label(1).Text = title
        Me.form6label(1).Location = New Point(7, 112)

    End Sub
    ''' <summary>
    ''' Fills the first page on the UI thread, then pauses 700 ms before scrolling begins. On each
    ''' pass, pane i Mod 2 scrolls while the other pane is refilled with up to 9 lines and placed at
    ''' y 112 below it; i then goes up by one, so the two panes swap roles. With i = 1, the loop
    ''' waits on pane 1 and refills pane 0.
    ''' </summary>
    Sub threadtext()
        Try
            Me.Invoke(New MethodInvoker(AddressOf Me.filltextlabels))
            Thread.Sleep(700)
            Dim i As Integer = 1
            While Not (Me.sreader2.EndOfStream) And Me.textflag <> 0 And AppState.IsRunning
                Me.timerflag = 1
                Me.textflag = 1
                Me.scrollticks = 0
                ' Waits while the current label scrolls, until it reaches y 0 or scrollticks passes
                ' (lines + 1) x 13 ticks. For 7 lines that is 104 ticks, about 3.1 s at 30 ms per
                ' tick.
                Do While form6label(i Mod 2).Location.Y > 0 And ((linecount(i Mod 2) + 1) * 13) > Me.scrollticks And AppState.ShowPreview
                    Thread.Sleep(5)
                Loop
                Me.textflag = 0
                Me.timerflag = 0
                Me.titletext = ""
                ' If the file has ended, the pane that would be refilled keeps a line count of 0.
                Me.linecount((i + 1) Mod 2) = 0
                If Me.sreader2.EndOfStream = False Then
                    Me.titletext = Me.sreader2.ReadLine
                    Me.linecount((i + 1) Mod 2) = 1

                    Do While Me.linecount((i + 1) Mod 2) < 9 And Me.sreader2.EndOfStream = False
                        Me.stringtext = sreader2.ReadLine
                        If Me.stringtext.Length > 80 Then
                            Me.stringtext = Me.stringtext.Substring(0, 80)
                        End If
                        Me.titletext = Me.titletext + vbNewLine + Me.stringtext
                        Me.linecount((i + 1) Mod 2) += 1
                    Loop

                    ' Invoke runs the lambda to completion before returning, so it reads i before
                    ' the increment that follows it.
                    Me.Invoke(New MethodInvoker(Sub()
                                                    Me.form6label((i + 1) Mod 2).Text = Me.titletext
                                                    Me.form6label((i + 1) Mod 2).Location = New Point(7, 112)
                                                End Sub))
                    i = i + 1
                End If
            End While
        Catch
        Finally
            Me.sreader2.Close()
            ' Closing the StreamReader has already closed this stream, and closing it again does
            ' nothing.
            Me.filestream2.Close()
        End Try
    End Sub
    ''' <summary>
    ''' While timerflag is 1, each 30 ms tick moves both text labels up 1 px and counts the tick in
    ''' scrollticks.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If Me.timerflag = 1 Then
            Me.scrollticks = Me.scrollticks + 1
            ' Both panes move up together at x 7, so the gap between them stays the same while
            ' they scroll.
            Me.labelx = 7
            Me.labely = Me.form6label(0).Location.Y - 1
            Me.form6label(0).Location = New Point(Me.labelx, Me.labely)

            Me.labely = Me.form6label(1).Location.Y - 1
            Me.form6label(1).Location = New Point(Me.labelx, Me.labely)

        End If
    End Sub
    Public Sub musicpreview(ByVal str As String, ByVal extension As String)
        ' Zeroing previewplaying ends the wait loop of any loadmusic thread still playing the previous
        ' song.
        dataentry.previewplaying = 0
        Me.previewback()
        Me.musicback()
        Me.BackgroundImage = My.Resources.music_backdrop
        Try

            ' The comparison ignores case, so "MP3" is also read as mp3; any other extension goes
            ' to wmaentry.wma.
            If String.Compare("mp3", extension, True) = 0 Then
                dataentry.mp3(str, True)
            Else
                wmaentry.wma(str)
            End If
            If Me.pictureexist(str) = False Then
                Me.PictureBox1.Visible = False
            End If

            ' musicback has cleared these labels, so each one ends up holding only its tag value.
            Me.label(0).Text = Me.label(0).Text & dataentry.song
            Me.label(1).Text = Me.label(1).Text & dataentry.album
            Me.label(2).Text = Me.label(2).Text & dataentry.year
            Me.label(3).Text = Me.label(3).Text & dataentry.track
            Me.label(4).Text = Me.label(4).Text & dataentry.band
            Me.label(5).Text = Me.label(5).Text & dataentry.artist
            Me.label(6).Text = Me.label(6).Text
            Me.obj = 0
            ' Playback runs only when the audio preview setting is on; the path is passed as the
            ' Object argument that loadmusic takes.
            If modFlags.GB_AudioPreview Then
                threadmainsong = New Thread(AddressOf Me.loadmusic)
                threadmainsong.Start(str)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Shows cover art and returns True if art is found, checking the image taken from the tags
    ''' first and then folder.jpg in the file's own folder; otherwise it returns False. The FileInfo
    ''' is created outside the Try, so a malformed path throws to the caller, which musicpreview
    ''' catches.
    ''' </summary>
    Public Function pictureexist(ByVal str As String) As Boolean
        Dim files As New FileInfo(str)
        Try
            If Not IsNothing(dataentry.image) Then
                Me.PictureBox1.Visible = True
                Me.PictureBox1.Image = dataentry.image
                Return True
            End If
            If System.IO.File.Exists(files.Directory.FullName & Path.DirectorySeparatorChar & "folder.jpg") Then
                Me.PictureBox1.Visible = True
                ' Bitmap.FromFile keeps folder.jpg locked while the image is in use.
                Me.PictureBox1.Image = Bitmap.FromFile(files.Directory.FullName & Path.DirectorySeparatorChar & "folder.jpg")
                Return True
            End If
        Catch ex As Exception

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Plays the file, then polls every 2 ms until the preview is hidden, the application stops, or
    ''' musicpreview resets previewplaying to 0. It then stops and disposes the player.
    ''' </summary>
    Public Sub loadmusic(ByVal str As Object)
        Dim actualaudio As Microsoft.DirectX.AudioVideoPlayback.Audio = Nothing
        Try
            actualaudio = New Microsoft.DirectX.AudioVideoPlayback.Audio(str)
            actualaudio.Play()

            dataentry.previewplaying = 1
            While AppState.ShowPreview And AppState.IsRunning And dataentry.previewplaying = 1
                Thread.Sleep(2)
            End While
            If Not IsNothing(actualaudio) Then
                If actualaudio.Playing Then
                    actualaudio.Stop()
                End If
                If Not IsNothing(actualaudio) Then
                    actualaudio.Dispose()
                End If
                actualaudio = Nothing
            End If
        Catch
            If Not IsNothing(actualaudio) Then actualaudio.Dispose()
        End Try
        audioflag = 0
        GC.Collect()
    End Sub
    ''' <summary>
    ''' Stacks labels 0 to 8 at x 2 from y 70 in 16 px steps, but does not advance after label 3:
    ''' the labels land at 70, 86, 102, 118, 118, 134, 150, 166 and 182. Label 3 is then moved to
    ''' (85,23), so label 4 takes its slot.
    ''' </summary>
    Sub musicback()
        Dim width As Integer = 2
        Dim height As Integer = 70
        Dim count As Integer = 0
        For count = 0 To 8 Step 1
            Me.label(count).Location = New Point(width, height)
            Me.label(count).Text = ""
            Me.label(count).ForeColor = Color.White
            Me.label(count).Visible = True
            If count <> 3 Then
                height = height + 16
            End If
        Next
        Me.PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage
        Me.label(3).ForeColor = Color.Gray
        Me.label(3).Location = New Point(85, 23)
        Me.label(0).text = ""
        Me.label(1).text = ""
        Me.label(2).text = ""
        Me.label(3).text = ""
        Me.label(4).text = ""
        Me.label(5).text = ""
        Me.label(6).text = ""
    End Sub
    ''' <summary>
    ''' ExtractMovie fills MpegPicker's shared properties, which the labels then read: resolution in
    ''' label 9, frame rate in label 12, codec in label 13 and duration in label 14. Any failure
    ''' leaves whatever labels were already set.
    ''' </summary>
    Public Sub moviepreview(ByVal str As String)
        Try
            Me.previewback()
            Me.moviefixedposition()
            MpegPicker.ExtractMovie(str, Me)
            Me.BackgroundImage = My.Resources.movie_backdrop
            Me.label(9).Text = Me.label(9).Text & MpegPicker.VideoWidth & " x " & MpegPicker.VideoHeight
            Me.label(12).Text = MpegPicker.FrameRate & " Fps "
            Me.label(13).Text = Me.label(13).Text & MpegPicker.Codec
            Me.label(14).Text = MpegPicker.ConvertDuration(MpegPicker.DurationSeconds)
            Me.Invalidate()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Makes labels 9 to 14 visible in white; labels 10 and 11 stay empty at the position they
    ''' already had.
    ''' </summary>
    Sub moviefixedposition()
        Dim count As Integer = 9
        For count = 9 To 14 Step 1
            Me.label(count).Text = ""
            Me.label(count).Visible = True
            Me.label(count).ForeColor = Color.White
        Next
        Me.label(9).Location = New Point(4, 122)
        Me.label(9).Text = ""
        Me.label(12).Location = New Point(105, 106)
        Me.label(13).Location = New Point(4, 106)
        Me.label(13).Text = ""
        Me.label(14).Location = New Point(4, 137)
    End Sub
    ''' <summary>
    ''' Lists subfolder names and then file names, using one count for both lists. Up to 4
    ''' subfolders are listed, and files are listed until the count passes 6. With 10 of each, that
    ''' is 4 folders and 3 files; with 1 subfolder, it is 1 folder and up to 6 files.
    ''' </summary>
    Public Sub folderpreviewshow(ByVal foldername As String)
        Me.previewback()
        Me.BackgroundImage = My.Resources.folder_backdrop
        Me.Label1.Visible = True
        Try
            Me.Label1.Location = New Point(1, 17)
            Me.Label2.Text = ""
            Me.Label1.Text = "Folders:  "
            Dim flag As Integer = 0
            Dim count As Integer = 0
            For Each item As String In Directory.GetDirectories(foldername)
                If flag = 0 Then
                    ' Only the part after the last separator, the entry's own name, is shown;
                    ' later entries are padded with spaces to line up under the first one.
                    Me.Label1.Text = Me.Label1.Text & item.Substring(item.LastIndexOf(Path.DirectorySeparatorChar) + 1) & vbNewLine
                    flag = 1
                Else
                    Me.Label1.Text = Me.Label1.Text & "               " & item.Substring(item.LastIndexOf(Path.DirectorySeparatorChar) + 1) & vbNewLine

                End If
                count += 1
                If count > 3 Then
                    Exit For
                End If
            Next
            flag = 0
            Me.Label1.Text = Me.Label1.Text & vbNewLine & "Files     : "
            For Each fileitem As String In Directory.GetFiles(foldername)
                If flag = 0 Then
                    Me.Label1.Text = Me.Label1.Text & fileitem.Substring(fileitem.LastIndexOf(Path.DirectorySeparatorChar) + 1) & vbNewLine
                    flag = 1
                Else
                    Me.Label1.Text = Me.Label1.Text & "              " & fileitem.Substring(fileitem.LastIndexOf(Path.DirectorySeparatorChar) + 1) & vbNewLine

                End If
                count += 1
                If count > 6 Then
                    Exit For
                End If
            Next
        Catch
            Me.Label1.Text = "Error accessing the folder."
        End Try
    End Sub

    ''' <summary>
    ''' The tool-window style keeps the pop-up out of the taskbar and the Alt+Tab list.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            cp.ExStyle = cp.ExStyle Or &H80      ' &H80 = WS_EX_TOOLWINDOW 
            Return cp
        End Get
    End Property

    Public Sub Form6close()
        ' Clearing Owner first removes the form from Form1's owned forms before it closes.
        Me.Owner = Nothing
        Me.Close()
    End Sub
End Class
