''' <summary>
''' Reads the tags of a WMA (ASF) file into the fields of dataentry.
''' </summary>
Module wmaentry
    Private ReadOnly headerobject As New Guid("75B22630-668E-11CF-A6D9-00AA0062CE6C")
    Private ReadOnly contentobject As New Guid("75B22633-668E-11CF-A6D9-00AA0062CE6C")
    Private ReadOnly extendedobject As New Guid("D2D0A440-E307-11D2-97F0-00A0C95EA850")

    ''' <summary>
    ''' Clears the dataentry fields, then fills them from the title and author of the Content
    ''' Description and from WM/AlbumTitle, WM/Year, WM/TrackNumber, WM/AlbumArtist and
    ''' WM/Picture of the Extended Content Description.
    ''' </summary>
    Public Sub wma(ByVal path As String)
        dataentry.reset()
        Dim picture As System.Drawing.Image = Nothing
        dataentry.store(readtags(path, picture, True), picture)
    End Sub

    ''' <summary>
    ''' The detail line of the media catalog, as dataentry.GetTags gives it for an mp3.
    ''' </summary>
    Public Function GetTags(ByVal path As String) As String
        Return dataentry.detail(readtags(path, Nothing, False))
    End Function

    ''' <summary>
    ''' Values in the order of dataentry.store: song, album, year, track, band, artist.
    ''' </summary>
    Private Function readtags(ByVal path As String, ByRef picture As System.Drawing.Image, ByVal wantpicture As Boolean) As String()
        Dim values() As String = {"", "", "", "", "", ""}
        Try
            Using stream As New System.IO.FileStream(path, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                ' The Header Object: GUID, 64-bit size, object count, two reserved bytes, then the
                ' objects, each a GUID and a 64-bit size (both counted in the size) and its data.
                Dim head(29) As Byte
                stream.Read(head, 0, 30)
                If guidat(head, 0) <> headerobject Then
                    Return values
                End If
                Dim header(CInt(BitConverter.ToInt64(head, 16)) - 31) As Byte
                stream.Read(header, 0, header.Length)
                Dim pos As Integer = 0
                Do While pos + 24 <= header.Length
                    Dim size As Long = BitConverter.ToInt64(header, pos + 16)
                    If size < 24 Or pos + size > header.Length Then
                        Exit Do
                    End If
                    If guidat(header, pos) = contentobject Then
                        ' Lengths in bytes of title, author, copyright, description and rating,
                        ' then the strings in that order.
                        Dim titlelength As Integer = BitConverter.ToUInt16(header, pos + 24)
                        values(0) = utf16(header, pos + 34, titlelength)
                        values(5) = utf16(header, pos + 34 + titlelength, BitConverter.ToUInt16(header, pos + 26))
                    ElseIf guidat(header, pos) = extendedobject Then
                        readextended(header, pos + 24, values, picture, wantpicture)
                    End If
                    pos += CInt(size)
                Loop
            End Using
        Catch
        End Try
        Return values
    End Function

    ''' <summary>
    ''' A count, then for each attribute: name length, name, value type, value length, value.
    ''' Value types: 0 text, 1 bytes, 2 boolean, 3 32-bit, 4 64-bit, 5 16-bit number.
    ''' </summary>
    Private Sub readextended(ByVal header() As Byte, ByVal pos As Integer, ByVal values() As String, ByRef picture As System.Drawing.Image, ByVal wantpicture As Boolean)
        Dim count As Integer = BitConverter.ToUInt16(header, pos)
        pos += 2
        For i As Integer = 1 To count
            Dim namelength As Integer = BitConverter.ToUInt16(header, pos)
            Dim name As String = utf16(header, pos + 2, namelength)
            pos += 2 + namelength
            Dim kind As Integer = BitConverter.ToUInt16(header, pos)
            Dim length As Integer = BitConverter.ToUInt16(header, pos + 2)
            pos += 4
            Dim value As String = ""
            Select Case kind
                Case 0
                    value = utf16(header, pos, length)
                Case 3
                    value = CStr(BitConverter.ToUInt32(header, pos))
                Case 4
                    value = CStr(BitConverter.ToUInt64(header, pos))
                Case 5
                    value = CStr(BitConverter.ToUInt16(header, pos))
            End Select
            Select Case name
                Case "WM/AlbumTitle"
                    values(1) = value
                Case "WM/Year"
                    values(2) = value
                Case "WM/TrackNumber"
                    values(3) = value
                Case "WM/AlbumArtist"
                    values(4) = value
                Case "WM/Picture"
                    ' Picture type, 32-bit data length, MIME type and description (UTF-16, each
                    ' ending in a zero character), then the picture.
                    If kind = 1 And wantpicture And IsNothing(picture) Then
                        Dim start As Integer = pos + 5
                        For k As Integer = 1 To 2
                            Do While header(start) <> 0 Or header(start + 1) <> 0
                                start += 2
                            Loop
                            start += 2
                        Next
                        picture = dataentry.picturefrom(header, start, BitConverter.ToInt32(header, pos + 1))
                    End If
            End Select
            pos += length
        Next
    End Sub

    Private Function guidat(ByVal data() As Byte, ByVal start As Integer) As Guid
        Dim bytes(15) As Byte
        Array.Copy(data, start, bytes, 0, 16)
        Return New Guid(bytes)
    End Function

    ''' <summary>
    ''' UTF-16 little-endian text, cut at the first zero character and trimmed.
    ''' </summary>
    Private Function utf16(ByVal data() As Byte, ByVal start As Integer, ByVal count As Integer) As String
        Dim text As String = System.Text.Encoding.Unicode.GetString(data, start, count)
        If text.IndexOf(Chr(0)) >= 0 Then
            text = text.Substring(0, text.IndexOf(Chr(0)))
        End If
        Return text.Trim
    End Function
End Module
