Option Strict On
Option Explicit On

''' <summary>
''' Writes each document as a two-byte header, the scrambled UTF-16 bytes and the end marker 231 0
''' 231 0, which CatalogReader reads back. It uses CatalogFormat.ScrambleKey, so CatalogFormat.BuildKey must run first.
''' </summary>
Public Class CatalogWriter
    'Used as the output file
    Private _outputstream As IO.FileStream
    Private OutBufferCounter As Integer
    Private documentLength As Integer
    Private InputLengthRemaining As Integer
    Private keyIndex As Integer
    Private _Encode_out_buffer(8192) As Byte
    Private _Encode_in_buffer(8192) As Byte
    Private EndByteString As Byte() = {231, 0, 231, 0}
    Private Temp_Holder As Object
    Private EncodedByte As Integer

    Public Sub New(ByRef outputFile As IO.FileStream)
        MyBase.New()
        'The output file receives the encoded documents.
        Me._outputstream = outputFile
    End Sub

    Public Sub WriteLine(ByRef Document As String)
        'function to encode the string - passed by ref to avoid using more stack

        'Localy declared variables

        Dim LocalCharacterPosition As Integer  ' to keep track of current pos in input buffer


        'Initialize counted values
        OutBufferCounter = -1
        LocalCharacterPosition = 0
        ' An empty document skips the loop below and produces six bytes: the header and the end
        ' marker.
        documentLength = Document.Length
        InputLengthRemaining = 0


        'The starting position in the key depends on the document length.
        keyIndex = Document.Length Mod 9

        'Write the starting key position which we will use when decoding the
        'file.
        _outputstream.WriteByte(CByte(keyIndex + 190))

        'We **don't** yet implment defferent encoders. So for now this can be set to 0
        _outputstream.WriteByte(CByte(0))

        'Loop that encodes the characters
        Do While LocalCharacterPosition < documentLength

            'Calculate how many chars remain to be encoded
            InputLengthRemaining = documentLength - LocalCharacterPosition

            ' A chunk of 512 characters is 1024 UTF-16 bytes. Even at three bytes out per byte in,
            ' the 3072 bytes fit the output buffer.
            If InputLengthRemaining > 512 Then
                System.Text.Encoding.Unicode.GetBytes(Document, LocalCharacterPosition, 512, _Encode_in_buffer, 0)

                Temp_Holder = EncodeChunk(System.Text.Encoding.Unicode.GetByteCount(Document.Substring(LocalCharacterPosition, 512)))
                _outputstream.Write(_Encode_out_buffer, 0, CInt(Temp_Holder))

                LocalCharacterPosition += 512   ' 2 bytes make one char (UNICODE)
                OutBufferCounter += 1

            Else
                OutBufferCounter += 1

                System.Text.Encoding.Unicode.GetBytes(Document, LocalCharacterPosition, InputLengthRemaining, _Encode_in_buffer, 0)

                Temp_Holder = EncodeChunk(System.Text.Encoding.Unicode.GetByteCount(Document.Substring(LocalCharacterPosition, InputLengthRemaining)))
                _outputstream.Write(_Encode_out_buffer, 0, CInt(Temp_Holder))

                LocalCharacterPosition += InputLengthRemaining

            End If

        Loop

        'Write the magic number that tells us where to stop reading.
        _outputstream.Write(EndByteString, 0, 4)

    End Sub

    'Function that performs the charater level encoding.
    Public Function EncodeChunk(ByVal byteCount As Integer) As Integer

        ' keyIndex is a field, so the key position continues across chunks, as the reader's
        ' does.
        Dim OutputStreamPosition As Integer = 0

        Dim Index As Integer
        For Index = 0 To byteCount - 1

            'the decoding sequence goes from 0 to 8 inclusive. This is a total
            'of 9 characters that the encoded can check in 9 increments.

            'This cycles through the key array.
            EncodedByte = _Encode_in_buffer(Index) + CatalogFormat.ScrambleKey(keyIndex)

            ' For example, 200 + 150 = 350 wraps to 95. The reader subtracts and then adds 255
            ' back.
            If EncodedByte > 255 Then
                EncodedByte = EncodedByte - 255
            End If

            ' When this branch is taken the 231 is written as 231, 0, 10. The reader skips two
            ' bytes after any 231 that does not start the end marker, so this must stay three
            ' bytes.
            If EncodedByte = 231 And _Encode_in_buffer(Index + 1) = 0 Then   'bogus magic number in input
                _Encode_out_buffer(OutputStreamPosition) = 231
                OutputStreamPosition += 1
                _Encode_out_buffer(OutputStreamPosition) = 0
                OutputStreamPosition += 1
                _Encode_out_buffer(OutputStreamPosition) = 10
            Else
                _Encode_out_buffer(OutputStreamPosition) = CByte(EncodedByte)
            End If

            OutputStreamPosition += 1

            keyIndex += 1
            If keyIndex = 9 Then
                keyIndex = 0
            End If

        Next

        'The output position keeps track of how many bytes are in the
        '_Encode_out_buffer.
        Return OutputStreamPosition

    End Function

End Class
