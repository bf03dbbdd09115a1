Option Strict On

''' <summary>
''' Module-level scrambler. Its key array ScrambleKey is also read by CatalogReader and CatalogWriter, so BuildKey must run before any of
''' them encode or decode.
''' </summary>
Module CatalogFormat
    Private EncodedValue, KeyIndex, EncodedLength As Integer

    'This buffer holds the encoded data which we write to the output file.
    Private OutputBuffer(8192) As Byte
    'This buffer holds the unencoded bytes of the text.
    Private InputBuffer(4096) As Byte


    'Helper variable which counts the encoded groups.
    Private ChunkCounter As Integer = -1

    'helper variable that keeps track of where we are in our buffers.
    Private BufferPosition As Integer = 0

    'Helper variable used to store the length of the input text
    Private InputLength As Integer = 0

    'Helper variable which tracks how much remains to encode.
    Private CharactersRemaining As Integer = 0

    ''' <summary>
    ''' Nine key values, indexed 0 to 8. The key position wraps back to 0 after 8.
    ''' </summary>
    Public ScrambleKey(8) As Integer
    Public NewLineBytes As Byte() = New Byte(3) {13, 0, 10, 0}

    Public Sub è(ByRef text As String, ByRef output As IO.FileStream)
        ChunkCounter = -1
        'Reset the output and input buffer positions
        BufferPosition = 0
        InputLength = text.Length
        CharactersRemaining = 0
        'Write one byte that contains the starting position in the key

        'and set the logic
        KeyIndex = text.Length Mod 9
        ' The start key position is stored as 190 to 198. For a 20-character text, 20 Mod 9 = 2
        ' gives the byte 192.
        output.WriteByte(CByte(KeyIndex + 190))
        'Encoding ID
        output.WriteByte(CByte(0))

        'Loop that encodes the characters
        Do While BufferPosition < InputLength
            'Calculate how many charaters remain to be encoded
            CharactersRemaining = InputLength - BufferPosition
            If CharactersRemaining > 512 Then
                System.Text.Encoding.Unicode.GetBytes(text, BufferPosition, 512, InputBuffer, 0)
                output.Write(OutputBuffer, 0, EncodedLength)
                BufferPosition += 512
                ChunkCounter += 1
            Else
                ChunkCounter += 1
                System.Text.Encoding.Unicode.GetBytes(text, BufferPosition, text.Length, InputBuffer, 0)
                EncodedLength = EncodeBuffer(System.Text.Encoding.Unicode.GetByteCount(text.Substring(BufferPosition, CharactersRemaining)))
                output.Write(OutputBuffer, 0, EncodedLength)
                BufferPosition += CharactersRemaining
            End If
        Loop
        'Write the magic number that tells us where to stop reading.
        output.Write(NewLineBytes, 0, 4)
    End Sub

    ''' <summary>
    ''' KeyIndex is a field, so the key position carries on from one chunk to the next, as the
    ''' reader expects.
    ''' </summary>
    Public Function EncodeBuffer(ByVal count As Integer) As Integer
        BufferPosition = 0

        Dim i As Integer

        For i = 0 To count - 1

            ' Sums above 255 wrap by subtracting 255, so 200 + 150 = 350 becomes 95.
            EncodedValue = InputBuffer(i) + ScrambleKey(KeyIndex)

            If EncodedValue > 255 Then
                EncodedValue -= 255
            End If

            If EncodedValue = 13 And OutputBuffer(BufferPosition + 1) = 0 Then 'Is this equivalent to 0x0D00?
                OutputBuffer(BufferPosition) = 13
                BufferPosition += 1
                OutputBuffer(BufferPosition) = 0
                BufferPosition += 1
                OutputBuffer(BufferPosition) = 13
                BufferPosition += 1
                OutputBuffer(BufferPosition) = 0
            Else
                OutputBuffer(BufferPosition) = CByte(EncodedValue)
            End If

            BufferPosition += 1
            KeyIndex += 1

            If KeyIndex = 9 Then
                KeyIndex = 0
            End If
        Next i

        ' BufferPosition is reset at the top, so this is the byte count of this chunk only.
        Return BufferPosition

    End Function

    Public Sub BuildKey()
        'This sub will create the encryption key.

        Dim n As Integer 'Not really all that useful but for the fun of it...
        Dim key As String = "SteveJobs"
        'Take the characters in the key and add 100 to them.
        For n = 0 To 8
            ScrambleKey(n) = AscW(key.Chars(n)) + 100
        Next
    End Sub
End Module
