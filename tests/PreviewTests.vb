''' <summary>
''' The preview pop-up (Form6) for each kind of file, and the tag readers behind the music preview.
''' </summary>
Public Class PreviewTests
    ''' <summary>
    ''' One Form6 is shared by every test in the class. Preview creates it on first use.
    ''' </summary>
    Private Shared popup As Form6
    Private ReadOnly dir As String = System.IO.Directory.CreateDirectory(System.IO.Path.GetTempPath() & System.IO.Path.GetRandomFileName()).FullName

    Private Shared Function Preview() As Form6
        If IsNothing(popup) Then
            ' Form6 places itself under the results screen of the default Form1.
            Dim forms As Object = GetType(Form1).Assembly.GetType("My.MyProject").GetProperty("Forms", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)
            Dim bar As Form1 = CType(forms.GetType.GetProperty("Form1").GetValue(forms), Form1)
            If IsNothing(bar.frm_preview) Then bar.frm_preview = New ResultsScreen
            popup = New Form6
        End If
        Return popup
    End Function

    Private Function Put(ByVal name As String, ByVal data() As Byte) As String
        System.IO.File.WriteAllBytes(At(name), data)
        Return At(name)
    End Function

    Private Function At(ByVal name As String) As String
        Return dir & System.IO.Path.DirectorySeparatorChar & name
    End Function

    ''' <summary>
    ''' The byte arrays are joined in argument order.
    ''' </summary>
    Private Shared Function Cat(ByVal ParamArray parts()() As Byte) As Byte()
        Return System.Linq.Enumerable.ToArray(System.Linq.Enumerable.SelectMany(parts, Function(part) part))
    End Function

    ''' <summary>
    ''' Code page 28591 is ISO-8859-1, which gives one byte per character.
    ''' </summary>
    Private Shared Function A(ByVal text As String) As Byte()
        Return System.Text.Encoding.GetEncoding(28591).GetBytes(text)
    End Function

    Private Shared Function W(ByVal text As String) As Byte()
        ' The text is UTF-16LE with a terminating NUL, so "Tune" becomes 10 bytes. N returns that
        ' length as a 2-byte little-endian short.
        Return System.Text.Encoding.Unicode.GetBytes(text & Chr(0))
    End Function

    Private Shared Function N(ByVal text As String) As Byte()
        Return BitConverter.GetBytes(CShort(W(text).Length))
    End Function

    Private Shared Function Png(ByVal width As Integer, ByVal height As Integer) As Byte()
        Dim stream As New System.IO.MemoryStream
        Dim picture As New Bitmap(width, height)
        picture.Save(stream, System.Drawing.Imaging.ImageFormat.Png)
        Return stream.ToArray
    End Function

    ''' <summary>An ID3v2.3 frame, or v2.2 for a 3-letter ID; text in Latin-1.</summary>
    Private Shared Function T(ByVal id As String, ByVal text As String, Optional ByVal data() As Byte = Nothing) As Byte()
        ' By default the data is text-encoding byte 0 followed by the Latin-1 text. Only the
        ' lowest size byte is written, so the data must stay under 256 bytes. For example,
        ' T("TPE1", "Artist") is a 10-byte header plus 7 bytes of data.
        If IsNothing(data) Then data = Cat(New Byte() {0}, A(text))
        If id.Length = 3 Then Return Cat(A(id), New Byte() {0, 0, CByte(data.Length)}, data)
        Return Cat(A(id), New Byte() {0, 0, 0, CByte(data.Length), 0, 0}, data)
    End Function

    Private Shared Function Id3(ByVal version As Byte, ByVal ParamArray frames()() As Byte) As Byte()
        Dim body() As Byte = Cat(Cat(frames), New Byte(15) {})
        ' The tag header is "ID3", version, revision 0, flags 0, then a 4-byte syncsafe size of 7
        ' bits per byte. Only the two lowest bytes are set, so the body must stay under 16384
        ' bytes or CByte throws. Sixteen zero bytes pad the body.
        Return Cat(A("ID3"), New Byte() {version, 0, 0, 0, 0, CByte(body.Length >> 7), CByte(body.Length And 127)}, body)
    End Function

    Private Shared Function AsfObject(ByVal guid As String, ByVal data() As Byte) As Byte()
        ' An ASF object is a 16-byte GUID, then a 64-bit size that covers those 24 header bytes
        ' plus the data.
        Return Cat(New Guid(guid).ToByteArray, BitConverter.GetBytes(CLng(24 + data.Length)), data)
    End Function

    Private Function Shown(ByVal index As Integer) As String
        Return Preview.Controls("wlabel" & index).Text
    End Function

    <Fact>
    Public Sub TextPreviewShowsFirstLinesOrAnError()
        Preview.textpreview(At("missing.txt"))
        Assert.Equal("Error accessing the file.", Preview.Label1.Text)
        Dim lines As New List(Of String)
        ' Each line is "line i" plus 90 x's, so every line is longer than 80 characters and any
        ' cut shows.
        For i As Integer = 1 To 20
            lines.Add("line " & i & New String("x"c, 90))
        Next
        ' The reader thread hands its changes to the pop-up's thread.
        Dim offThread As Boolean = False
        ' InvokeRequired is true inside the handler only if a change arrived off the pop-up's
        ' thread.
        Dim watch As EventHandler = Sub() offThread = offThread Or Preview.InvokeRequired
        AddHandler Preview.Label2.TextChanged, watch
        Preview.textpreview(Put("a.txt", A(String.Join(vbCrLf, lines))))
        BarTests.Pump(Function() Preview.Label2.Text <> "")
        RemoveHandler Preview.Label2.TextChanged, watch
        Assert.False(offThread)
        ' Seven lines to each label; lines after a label's first are cut to 80 characters.
        Assert.Equal(lines(0) & vbCrLf & String.Join(vbCrLf, lines.GetRange(1, 6).ConvertAll(Function(s) s.Substring(0, 80))), Preview.Label1.Text)
        Assert.StartsWith(lines(7) & vbCrLf, Preview.Label2.Text)
        ' The next preview stops the reader while it waits, and its file is closed.
        Preview.textpreview(At("missing.txt"))
        ' FileShare.None makes this open throw while the reader still holds a.txt. Join then waits
        ' for the reader thread to end.
        System.IO.File.Open(At("a.txt"), IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None).Close()
        Preview.textthread.Join()
    End Sub

    <Fact>
    Public Sub ImagePreviewCapsHeightThenWidth()
        Preview.imagepreview(Put("big.png", Png(800, 600)))
        ' 600 × 150 / 800 = 112.5, so the 800 x 600 image keeps its shape at 150 x 112. The 100 x
        ' 50 image stays within the caps and is not resized.
        Assert.Equal(New Size(150, 112), Preview.PictureBox1.Image.Size)
        Preview.imagepreview(Put("small.png", Png(100, 50)))
        Assert.Equal(New Size(100, 50), Preview.PictureBox1.Image.Size)
    End Sub

    <Fact>
    Public Sub ApplicationPreviewShowsNameExtensionAndSizeOrAnError()
        ' The file is 1024 zero bytes, which is expected to show as "1 KB".
        Preview.applicationpreview(Put("tool.exe", New Byte(1023) {}))
        Assert.Equal("tool.exe" & vbCrLf & "Extension:- .exe", Preview.Label1.Text)
        Assert.Contains("Size:- 1 KB", Preview.Label2.Text)
        Assert.NotNull(Preview.PictureBox1.Image)
        ' A program deleted since it was indexed.
        Preview.applicationpreview(At("deleted.exe"))
        Assert.Equal("Error accessing the file.", Preview.Label1.Text)
    End Sub

    <Fact>
    Public Sub MoviePreviewIsBlankWithoutAvifil32()
        Preview.moviepreview(Put("clip.avi", A("RIFF    AVI ")))
        Assert.Equal("", Shown(9) & Shown(12) & Shown(13) & Shown(14))
    End Sub

    <Fact>
    Public Sub FolderPreviewListsFourFoldersAndSevenNames()
        ' Five subfolders and five files are created. The preview shows four folders and three
        ' files, seven names in all.
        For i As Integer = 1 To 5
            System.IO.Directory.CreateDirectory(At("sub" & i))
            Put("f" & i & ".dat", New Byte() {})
        Next
        Preview.folderpreviewshow(dir)
        Dim text As String = Preview.Label1.Text
        Assert.Equal(4, System.Text.RegularExpressions.Regex.Matches(text, "sub\d").Count)
        Assert.Equal(3, System.Text.RegularExpressions.Regex.Matches(text, "f\d\.dat").Count)
        Preview.folderpreviewshow(At("gone"))
        Assert.Equal("Error accessing the folder.", Preview.Label1.Text)
    End Sub

    <Fact>
    Public Sub MusicPreviewShowsId3v23TagsAndCover()
        ' TIT2 uses encoding byte 1 with the FF FE byte-order mark and UTF-16LE text, so the é
        ' tests Unicode reading. APIC holds encoding 0, the MIME type, NUL, picture type 3,
        ' description "c", NUL, then an 8 x 6 PNG.
        Dim path As String = Put("song.mp3", Id3(3,
            T("TIT2", "", Cat(New Byte() {1, &HFF, &HFE}, System.Text.Encoding.Unicode.GetBytes("Song é"))),
            T("TPE1", "Artist"), T("TALB", "Album"), T("TYER", "2009"), T("TRCK", "5"), T("TPE2", "Band"),
            T("APIC", "", Cat(New Byte() {0}, A("image/png"), New Byte() {0, 3}, A("c"), New Byte() {0}, Png(8, 6)))))
        Preview.musicpreview(path, "MP3")
        ' Labels 0 to 5 show title, album, year, track, TPE2 and artist, in that order.
        Assert.Equal({"Song é", "Album", "2009", "5", "Band", "Artist"}, {Shown(0), Shown(1), Shown(2), Shown(3), Shown(4), Shown(5)})
        Assert.Equal(New Size(8, 6), Preview.PictureBox1.Image.Size)
        Assert.Equal("Artist - Album", dataentry.GetTags(path))
    End Sub

    <Fact>
    Public Sub Id3v22FramesAreRead()
        dataentry.mp3(Put("old.mp3", Id3(2, T("TT2", "Old"), T("TP1", "Who"), T("TRK", "7"))), True)
        Assert.Equal({"Old", "Who", "7"}, {dataentry.song, dataentry.artist, dataentry.track})
    End Sub

    <Fact>
    Public Sub Id3v1IsReadWithoutId3v2()
        ' The ID3v1 block is the file's last 128 bytes: "TAG", three 30-byte fields, a 4-byte
        ' year, 28 comment bytes, then a zero byte, track 9 and genre 12. The 200 leading zero
        ' bytes carry no ID3v2 header.
        Dim v1() As Byte = Cat(New Byte(199) {}, A("TAG"), A("V1 Title".PadRight(30, Chr(0))), A("V1 Artist".PadRight(30, Chr(0))),
                               A("V1 Album".PadRight(30, Chr(0))), A("1985"), New Byte(27) {}, New Byte() {0, 9, 12})
        dataentry.mp3(Put("v1.mp3", v1), True)
        Assert.Equal({"V1 Title", "V1 Artist", "V1 Album", "1985", "9"}, {dataentry.song, dataentry.artist, dataentry.album, dataentry.year, dataentry.track})
    End Sub

    <Fact>
    Public Sub WmaPreviewShowsTagsAndFolderJpg()
        Dim content() As Byte = AsfObject("75B22633-668E-11CF-A6D9-00AA0062CE6C", Cat(N("Tune"), N("Singer"), New Byte(5) {}, W("Tune"), W("Singer")))
        Dim extended() As Byte = AsfObject("D2D0A440-E307-11D2-97F0-00A0C95EA850",
            Cat(New Byte() {1, 0}, N("WM/AlbumTitle"), W("WM/AlbumTitle"), New Byte() {0, 0}, N("Plains"), W("Plains")))
        Dim path As String = Put("tune.wma", Cat(New Guid("75B22630-668E-11CF-A6D9-00AA0062CE6C").ToByteArray,
            BitConverter.GetBytes(CLng(30 + content.Length + extended.Length)), New Byte() {2, 0, 0, 0, 1, 2}, content, extended))
        Using cover As New Bitmap(5, 4)
            ' The tune embeds no picture, so the expected 5 x 4 cover is this folder.jpg saved
            ' beside it.
            cover.Save(At("folder.jpg"), System.Drawing.Imaging.ImageFormat.Jpeg)
        End Using
        Preview.musicpreview(path, "wma")
        ' The WM/AlbumTitle value is shown in label 1 and the author in label 5.
        Assert.Equal({"Tune", "Plains", "Singer"}, {Shown(0), Shown(1), Shown(5)})
        Assert.Equal(New Size(5, 4), Preview.PictureBox1.Image.Size)
    End Sub
End Class
