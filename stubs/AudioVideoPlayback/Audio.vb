' Stand-in for Microsoft.DirectX.AudioVideoPlayback (Managed DirectX), which no package registry
' serves. It makes no sound: Audio keeps the state of a player (playing or stopped, a position that
' grows with the clock while playing) and works out the length of an mp3 from its frame headers.
Namespace Microsoft.DirectX.AudioVideoPlayback
    Public Class Audio
        Implements System.IDisposable

        ''' <summary>
        ''' Bit rates in kbit/s by bit rate index: MPEG-1 layers I, II and III, MPEG-2 layer I,
        ''' MPEG-2 layers II and III. MPEG-2.5 uses the MPEG-2 rows.
        ''' </summary>
        Private Shared ReadOnly bitrates()() As Integer = {
            New Integer() {0, 32, 64, 96, 128, 160, 192, 224, 256, 288, 320, 352, 384, 416, 448},
            New Integer() {0, 32, 48, 56, 64, 80, 96, 112, 128, 160, 192, 224, 256, 320, 384},
            New Integer() {0, 32, 40, 48, 56, 64, 80, 96, 112, 128, 160, 192, 224, 256, 320},
            New Integer() {0, 32, 48, 56, 64, 80, 96, 112, 128, 144, 160, 176, 192, 224, 256},
            New Integer() {0, 8, 16, 24, 32, 40, 48, 56, 64, 80, 96, 112, 128, 144, 160}}

        ''' <summary>
        ''' Runs while playing; the position is where it last started or was set, plus its time.
        ''' </summary>
        Private ReadOnly clock As New System.Diagnostics.Stopwatch
        Private position As Double
        Private ReadOnly length As Double

        ''' <summary>
        ''' Opens the file stopped at position 0.
        ''' </summary>
        Public Sub New(ByVal fileName As String)
            If Not System.IO.File.Exists(fileName) Then
                Throw New System.IO.FileNotFoundException("Could not find the file.", fileName)
            End If
            If String.Compare(System.IO.Path.GetExtension(fileName), ".mp3", True) = 0 Then
                length = mp3length(fileName)
            End If
        End Sub

        Public Sub Play()
            clock.Start()
        End Sub

        ''' <summary>
        ''' Stops and goes back to the start.
        ''' </summary>
        Public Sub [Stop]()
            clock.Reset()
            position = 0
        End Sub

        ''' <summary>
        ''' True from Play until Stop, or until the position reaches a known Duration.
        ''' </summary>
        Public ReadOnly Property Playing As Boolean
            Get
                Return clock.IsRunning And (length = 0 Or position + clock.Elapsed.TotalSeconds < length)
            End Get
        End Property

        ''' <summary>
        ''' Seconds from the start, at most Duration when Duration is known.
        ''' </summary>
        Public Property CurrentPosition As Double
            Get
                Dim seconds As Double = position + clock.Elapsed.TotalSeconds
                If length > 0 And seconds > length Then
                    seconds = length
                End If
                Return seconds
            End Get
            Set(ByVal value As Double)
                position = value
                If clock.IsRunning Then
                    clock.Restart()
                Else
                    clock.Reset()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Length in seconds of an mp3 file, 0 for other files.
        ''' </summary>
        Public ReadOnly Property Duration As Double
            Get
                Return length
            End Get
        End Property

        Public Sub Dispose() Implements System.IDisposable.Dispose
            [Stop]()
        End Sub

        ''' <summary>
        ''' Frame count times samples per frame over the sample rate when the first frame holds a
        ''' Xing or Info header, otherwise (constant bit rate) the audio bytes over the first
        ''' frame's bit rate. 0 when no frame header lies in the first 64 KB after the ID3v2 tag.
        ''' </summary>
        Private Shared Function mp3length(ByVal fileName As String) As Double
            Using stream As New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite)
                Dim head(9) As Byte
                Dim audiostart As Long = 0
                Dim audioend As Long = stream.Length
                stream.Read(head, 0, 10)
                If head(0) = &H49 And head(1) = &H44 And head(2) = &H33 Then
                    ' ID3v2: 10-byte header, a syncsafe size, and a 10-byte footer when flag &H10 is set.
                    audiostart = 10 + ((head(6) And &H7F) << 21 Or (head(7) And &H7F) << 14 Or (head(8) And &H7F) << 7 Or (head(9) And &H7F))
                    If (head(5) And &H10) <> 0 Then
                        audiostart += 10
                    End If
                End If
                If stream.Length >= 128 Then
                    stream.Seek(-128, System.IO.SeekOrigin.End)
                    stream.Read(head, 0, 3)
                    If head(0) = &H54 And head(1) = &H41 And head(2) = &H47 Then
                        audioend -= 128
                    End If
                End If
                If audiostart >= audioend Then
                    Return 0
                End If
                Dim data(CInt(Math.Min(audioend - audiostart, 65536)) - 1) As Byte
                stream.Seek(audiostart, System.IO.SeekOrigin.Begin)
                stream.Read(data, 0, data.Length)

                For i As Integer = 0 To data.Length - 4
                    If data(i) = &HFF AndAlso (data(i + 1) And &HE0) = &HE0 Then
                        Dim version As Integer = (data(i + 1) >> 3) And 3   ' 3 MPEG-1, 2 MPEG-2, 0 MPEG-2.5
                        Dim layer As Integer = (data(i + 1) >> 1) And 3     ' 3 layer I, 2 layer II, 1 layer III
                        Dim rateindex As Integer = data(i + 2) >> 4
                        Dim frequencyindex As Integer = (data(i + 2) >> 2) And 3
                        If version <> 1 And layer <> 0 And rateindex <> 0 And rateindex <> 15 And frequencyindex <> 3 Then
                            Dim samplerate As Integer = New Integer() {44100, 48000, 32000}(frequencyindex)
                            Dim samples As Integer = 1152
                            Dim table As Integer
                            Dim sideinfo As Integer
                            Dim mono As Boolean = (data(i + 3) >> 6) = 3
                            If version = 3 Then
                                table = 3 - layer
                                sideinfo = If(mono, 17, 32)
                            Else
                                samplerate = samplerate \ If(version = 2, 2, 4)
                                table = If(layer = 3, 3, 4)
                                sideinfo = If(mono, 9, 17)
                                If layer = 1 Then samples = 576
                            End If
                            If layer = 3 Then samples = 384

                            ' "Xing" or "Info" after the side information, 32-bit flags, then the
                            ' frame count when flag 1 is set.
                            Dim xing As Integer = i + 4 + sideinfo
                            If xing + 12 <= data.Length Then
                                Dim mark As String = System.Text.Encoding.ASCII.GetString(data, xing, 4)
                                If (mark = "Xing" Or mark = "Info") And (data(xing + 7) And 1) <> 0 Then
                                    Dim frames As Long = CLng(data(xing + 8)) << 24 Or CLng(data(xing + 9)) << 16 Or CLng(data(xing + 10)) << 8 Or data(xing + 11)
                                    Return frames * samples / samplerate
                                End If
                            End If
                            Return (audioend - audiostart - i) * 8 / (bitrates(table)(rateindex) * 1000)
                        End If
                    End If
                Next
            End Using
            Return 0
        End Function
    End Class
End Namespace
