''' <summary>
''' Tags of the song being previewed or played. mp3 reads the ID3 tag of an mp3 file and
''' wmaentry.wma reads a WMA file into the same fields. A text field is "" when the tag lacks it.
''' </summary>
Module dataentry
    ''' <summary>
    ''' ID3 frame ID to caption, filled by Form6.New.
    ''' </summary>
    Public tagtable As Hashtable
    ''' <summary>
    ''' 1 while Form6.loadmusic plays a preview; setting it to 0 ends that preview.
    ''' </summary>
    Public previewplaying As Integer
    Public song As String = ""
    Public album As String = ""
    Public year As String = ""
    Public track As String = ""
    Public band As String = ""
    Public artist As String = ""
    ''' <summary>
    ''' The cover picture from the tag, Nothing when the tag has none.
    ''' </summary>
    Public image As System.Drawing.Image
    ''' <summary>
    ''' Player volume from 0 (silent) to 6000 (full); the volume bar is drawn in proportion. The
    ''' player starts at full volume.
    ''' </summary>
    Public volume As Integer = 6000

    ''' <summary>
    ''' Reads the ID3v2 tag at the start of the file, or the ID3v1 tag at its end when there is no
    ''' ID3v2 tag. With reset the fields are cleared first; without it a value missing from the
    ''' tag keeps the field's old value.
    ''' </summary>
    Public Sub mp3(ByVal path As String, ByVal reset As Boolean)
        If reset Then
            dataentry.reset()
        End If
        Dim picture As System.Drawing.Image = Nothing
        store(readtags(path, picture, True), picture)
    End Sub

    Public Sub reset()
        song = ""
        album = ""
        year = ""
        track = ""
        band = ""
        artist = ""
        image = Nothing
    End Sub

    ''' <summary>
    ''' The detail line of the media catalog, e.g. "Artist - Album". The fields are left alone.
    ''' </summary>
    Public Function GetTags(ByVal path As String) As String
        Return detail(readtags(path, Nothing, False))
    End Function

    ''' <summary>
    ''' values holds song, album, year, track, band and artist, in that order; empty values are
    ''' skipped.
    ''' </summary>
    Friend Sub store(ByVal values() As String, ByVal picture As System.Drawing.Image)
        If values(0) <> "" Then song = values(0)
        If values(1) <> "" Then album = values(1)
        If values(2) <> "" Then year = values(2)
        If values(3) <> "" Then track = values(3)
        If values(4) <> "" Then band = values(4)
        If values(5) <> "" Then artist = values(5)
        If Not IsNothing(picture) Then image = picture
    End Sub

    ''' <summary>
    ''' Artist (or band when there is no artist) and album, joined by " - " when both exist.
    ''' </summary>
    Friend Function detail(ByVal values() As String) As String
        Dim who As String = values(5)
        If who = "" Then who = values(4)
        If who <> "" And values(1) <> "" Then
            Return who & " - " & values(1)
        End If
        Return who & values(1)
    End Function

    ''' <summary>
    ''' A copy of the picture in count bytes from start, so the bytes can go; Nothing when they are
    ''' no picture.
    ''' </summary>
    Friend Function picturefrom(ByVal data() As Byte, ByVal start As Integer, ByVal count As Integer) As System.Drawing.Image
        Try
            Using stream As New System.IO.MemoryStream(data, start, count)
                Using picture As System.Drawing.Image = System.Drawing.Image.FromStream(stream)
                    Return New System.Drawing.Bitmap(picture)
                End Using
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    Private Function readtags(ByVal path As String, ByRef picture As System.Drawing.Image, ByVal wantpicture As Boolean) As String()
        Dim values() As String = {"", "", "", "", "", ""}
        Try
            Using stream As New System.IO.FileStream(path, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                Dim head(9) As Byte
                stream.Read(head, 0, 10)
                If head(0) = &H49 And head(1) = &H44 And head(2) = &H33 Then
                    ' "ID3", major version, revision, flags, then the size of the rest of the tag.
                    Dim tag(syncsafe(head, 6) - 1) As Byte
                    stream.Read(tag, 0, tag.Length)
                    readv2(head(3), head(5), tag, values, picture, wantpicture)
                ElseIf stream.Length >= 128 Then
                    ' ID3v1: "TAG", title 30, artist 30, album 30, year 4, comment 30, genre 1.
                    Dim v1(127) As Byte
                    stream.Seek(-128, IO.SeekOrigin.End)
                    stream.Read(v1, 0, 128)
                    If v1(0) = &H54 And v1(1) = &H41 And v1(2) = &H47 Then
                        values(0) = decode(v1, 3, 30, 0)
                        values(5) = decode(v1, 33, 30, 0)
                        values(1) = decode(v1, 63, 30, 0)
                        values(2) = decode(v1, 93, 4, 0)
                        ' ID3v1.1 keeps the track in the last comment byte, after a zero byte.
                        If v1(125) = 0 And v1(126) <> 0 Then
                            values(3) = CStr(v1(126))
                        End If
                    End If
                End If
            End Using
        Catch
        End Try
        Return values
    End Function

    ''' <summary>
    ''' Walks the frames of an ID3v2.2 (three-letter IDs, 6-byte frame headers), v2.3 or v2.4
    ''' (four-letter IDs, 10-byte frame headers, syncsafe sizes in v2.4) tag.
    ''' </summary>
    Private Sub readv2(ByVal version As Integer, ByVal flags As Integer, ByVal tag() As Byte, ByVal values() As String, ByRef picture As System.Drawing.Image, ByVal wantpicture As Boolean)
        ' Flag &H80: unsynchronised, the whole tag in v2.2 and v2.3, every frame in v2.4.
        If (flags And &H80) <> 0 And version < 4 Then
            tag = unsync(tag, 0, tag.Length)
        End If
        Dim pos As Integer = 0
        ' Flag &H40: an extended header, sized without its size field in v2.3, with it in v2.4.
        If (flags And &H40) <> 0 And version = 3 Then
            pos = bigendian(tag, 0, 4) + 4
        ElseIf (flags And &H40) <> 0 And version = 4 Then
            pos = syncsafe(tag, 0)
        End If
        Dim headlength As Integer = 10
        If version = 2 Then headlength = 6
        ' A zero byte where an ID should start is padding.
        Do While pos + headlength <= tag.Length AndAlso tag(pos) <> 0
            Dim id As String
            Dim size As Integer
            Dim frameflags As Integer = 0
            If version = 2 Then
                id = System.Text.Encoding.ASCII.GetString(tag, pos, 3)
                size = bigendian(tag, pos + 3, 3)
            Else
                id = System.Text.Encoding.ASCII.GetString(tag, pos, 4)
                If version = 3 Then
                    size = bigendian(tag, pos + 4, 4)
                Else
                    size = syncsafe(tag, pos + 4)
                End If
                frameflags = tag(pos + 9)
            End If
            Dim start As Integer = pos + headlength
            If size <= 0 Or start + size > tag.Length Then
                Exit Do
            End If
            pos = start + size

            ' Compressed or encrypted frames are skipped. A group byte (v2.3 &H20, v2.4 &H40) and
            ' the v2.4 data length (&H01) come before the data.
            Dim skip As Integer = 0
            If version = 3 Then
                If (frameflags And &HC0) <> 0 Then Continue Do
                If (frameflags And &H20) <> 0 Then skip = 1
            ElseIf version = 4 Then
                If (frameflags And &HC) <> 0 Then Continue Do
                If (frameflags And &H40) <> 0 Then skip += 1
                If (frameflags And &H1) <> 0 Then skip += 4
            End If
            If skip >= size Then Continue Do
            Dim data() As Byte
            If version = 4 And ((frameflags And &H2) <> 0 Or (flags And &H80) <> 0) Then
                data = unsync(tag, start + skip, size - skip)
            Else
                data = New Byte(size - skip - 1) {}
                Array.Copy(tag, start + skip, data, 0, data.Length)
            End If

            Select Case id
                Case "TIT2", "TT2"
                    values(0) = decode(data, 1, data.Length - 1, data(0))
                Case "TALB", "TAL"
                    values(1) = decode(data, 1, data.Length - 1, data(0))
                Case "TYER", "TYE", "TDRC"
                    values(2) = decode(data, 1, data.Length - 1, data(0))
                Case "TRCK", "TRK"
                    values(3) = decode(data, 1, data.Length - 1, data(0))
                Case "TPE2", "TP2"
                    values(4) = decode(data, 1, data.Length - 1, data(0))
                Case "TPE1", "TP1"
                    values(5) = decode(data, 1, data.Length - 1, data(0))
                Case "APIC", "PIC"
                    If wantpicture And IsNothing(picture) Then
                        picture = readpicture(data, id = "PIC")
                    End If
            End Select
        Loop
    End Sub

    ''' <summary>
    ''' APIC: encoding, MIME type ending in a zero byte, picture type, description, picture. PIC
    ''' (v2.2) has a three-letter image format in place of the MIME type.
    ''' </summary>
    Private Function readpicture(ByVal data() As Byte, ByVal v22 As Boolean) As System.Drawing.Image
        Try
            Dim pos As Integer
            If v22 Then
                pos = 4
            Else
                pos = Array.IndexOf(data, CByte(0), 1) + 1
            End If
            pos += 1
            ' The description ends in one zero byte, or in two at an even offset for UTF-16.
            If data(0) = 1 Or data(0) = 2 Then
                Do While data(pos) <> 0 Or data(pos + 1) <> 0
                    pos += 2
                Loop
                pos += 2
            Else
                Do While data(pos) <> 0
                    pos += 1
                Loop
                pos += 1
            End If
            Return picturefrom(data, pos, data.Length - pos)
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Text in ID3 encoding 0 (ISO-8859-1), 1 (UTF-16 with byte order mark), 2 (UTF-16 big-endian)
    ''' or 3 (UTF-8), cut at the first zero character and trimmed.
    ''' </summary>
    Private Function decode(ByVal data() As Byte, ByVal start As Integer, ByVal count As Integer, ByVal encoding As Integer) As String
        Dim text As String
        If count <= 0 Then
            Return ""
        End If
        Select Case encoding
            Case 1
                If count >= 2 AndAlso data(start) = &HFE AndAlso data(start + 1) = &HFF Then
                    text = System.Text.Encoding.BigEndianUnicode.GetString(data, start + 2, count - 2)
                ElseIf count >= 2 AndAlso data(start) = &HFF AndAlso data(start + 1) = &HFE Then
                    text = System.Text.Encoding.Unicode.GetString(data, start + 2, count - 2)
                Else
                    text = System.Text.Encoding.Unicode.GetString(data, start, count)
                End If
            Case 2
                text = System.Text.Encoding.BigEndianUnicode.GetString(data, start, count)
            Case 3
                text = System.Text.Encoding.UTF8.GetString(data, start, count)
            Case Else
                text = System.Text.Encoding.GetEncoding(28591).GetString(data, start, count)
        End Select
        If text.IndexOf(Chr(0)) >= 0 Then
            text = text.Substring(0, text.IndexOf(Chr(0)))
        End If
        Return text.Trim
    End Function

    ''' <summary>
    ''' Undoes unsynchronisation: the zero byte written after each &HFF is dropped.
    ''' </summary>
    Private Function unsync(ByVal data() As Byte, ByVal start As Integer, ByVal count As Integer) As Byte()
        Dim result As New System.IO.MemoryStream(count)
        For i As Integer = start To start + count - 1
            If data(i) = 0 AndAlso i > start AndAlso data(i - 1) = &HFF Then
                Continue For
            End If
            result.WriteByte(data(i))
        Next
        Return result.ToArray
    End Function

    ''' <summary>
    ''' Four bytes of seven bits each, e.g. 00 00 02 01 is 257.
    ''' </summary>
    Private Function syncsafe(ByVal data() As Byte, ByVal start As Integer) As Integer
        Return (CInt(data(start) And &H7F) << 21) Or (CInt(data(start + 1) And &H7F) << 14) Or (CInt(data(start + 2) And &H7F) << 7) Or CInt(data(start + 3) And &H7F)
    End Function

    Private Function bigendian(ByVal data() As Byte, ByVal start As Integer, ByVal count As Integer) As Integer
        Dim value As Integer = 0
        For i As Integer = start To start + count - 1
            value = (value << 8) Or data(i)
        Next
        Return value
    End Function
End Module
