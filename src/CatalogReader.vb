Option Strict On
Option Explicit On

''' <summary>
''' Reads back documents written by CatalogWriter, one per call to ReadNext, and holds each text in EntryText. It uses the key
''' in CatalogFormat.ScrambleKey, so CatalogFormat.BuildKey must have run first.
''' </summary>
Public Class CatalogReader
    'This buffer holds the encoded data which we read from the input file.
    Private encodedBuffer(8192) As Byte
    'This buffer holds the decoded bytes which are turned into characters.
    Private decodedBytes(8192) As Byte

    Private Reader_index As Integer = -1

    Private EndDocFlagBit_1 As Integer = 0

    Private OutputPosition As Integer = 0

    Private charactersRemaingToDecode As Integer = 0

    'The value of the byte currently being decoded.
    Private Current As Integer

    'How many bytes of the input file we have processed so far.
    Private position As Integer = 0

    'Current position in the key array.
    Private keyIndex As Integer

    'How many bytes are in the input buffer.
    Private bufferEnd As Integer

    Private InputIndex As Integer = 0

    'Current position in the input buffer.
    Private bufferIndex As Integer = 0

    'Where the next document starts in the input buffer. 0 means the buffer must be refilled.
    Private nextDocumentStart As Integer = 0

    'The decoded text of the current document.
    Public EntryText As System.Text.StringBuilder

    'When this field is 1 we keep decoding, 0 means that the end of the document
    'was found and -1 means that a 231 was found at the end of the buffer.
    Private EncodingState As Integer

    Private UnindexedChars As Integer

    Private OutputArraycount As Integer = 0

    'How many bytes were read from the file the last time the buffer was filled.
    Private bytesRead As Integer

    'This stream holds the encoded documents which we are going to read.
    Private InputStream As System.IO.FileStream

    'Helper variable used to store the length of the input file
    Private fileLength As Integer

    Private TotalCount As Integer


    'Constructor used to initialize an instance of the decoder.
    Public Sub New(ByRef inputFile As System.IO.FileStream)
        MyBase.New()
        'The InputStream is the item that actually holds our documents.
        Me.InputStream = inputFile

        'Initialize the fileLength which we use to track how many bytes are in the 
        'input file.
        Me.fileLength = CInt(InputStream.Length)
        'We have not processed any characters yet so we start at the first one.

        bufferIndex = 0
        nextDocumentStart = 0
        ' State 0 with both positions at 0 tells the first call to ReadNext to read the header straight
        ' from the stream.
        EncodingState = 0

        'How many bytes we have processed so far.
        position = CInt(InputStream.Position)

        EntryText = New System.Text.StringBuilder
        EntryText.Length = 0

    End Sub

    'Returns the current document's text
    Public Function CurrentEntry() As String
        Return EntryText.ToString
    End Function

    ''' <summary>
    ''' Decodes the next document. Returns False when its end marker was found and True when the
    ''' file ran out first, which includes having nothing left to read.
    ''' </summary>
    Public Function ReadNext() As Boolean

        EncodingState = 1
        EntryText.Length = 0
        TotalCount = 0
        If (bufferIndex = 0 And nextDocumentStart = 0 And Me.position < fileLength) Then
            ' start of the file, the first byte holds the key position
            keyIndex = Me.InputStream.ReadByte() - 190
            Me.InputStream.ReadByte()   'discard second byte
            position += 2
        Else
            ' A later document starts right after the previous end marker, which is already in the
            ' buffer, so its header is read from there.
            keyIndex = encodedBuffer(bufferIndex) - 190
            bufferIndex += 2
            If nextDocumentStart <> 0 Then
                nextDocumentStart += 2
            End If
        End If

        Do While Not (EncodingState = 0) And (Me.position < fileLength)
            DecodeNextBlock()
        Loop
        If EncodingState = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Function DecodeNextBlock() As Integer
        'This method will read the next encoded bytes from the input file,
        'decode them and append them to the text.

        OutputArraycount = 0

        Const BufferCapacity As Integer = 4096

        ' Here we Actually read the data from our input file into our read buffer.
        If (nextDocumentStart = 0) Then

            ' Reads the lesser of the bytes left in the file and the room after bufferIndex.
            ' With 2 carried bytes, at most 4094 are read.
            If (fileLength - position > BufferCapacity - bufferIndex) Then
                bufferEnd = BufferCapacity - bufferIndex   'max number that can be read
            Else
                bufferEnd = fileLength - position      'rem bytes in file
            End If

            Me.InputStream.Read(encodedBuffer, bufferIndex, bufferEnd)
            bytesRead = bufferEnd
            ' From here on, bufferEnd is the end index of valid data, carried bytes included.
            bufferEnd = bufferEnd + bufferIndex
            bufferIndex = 0   ' start next array at start.
        Else
            If EncodingState = 1 Then
                nextDocumentStart = bufferIndex
            End If
        End If


        Do While (bufferIndex < bufferEnd)
            ' A full four-byte end marker is only checked when it fits before index 4096. A 231 in
            ' the last three slots is treated as a marker that may be split.
            If encodedBuffer(bufferIndex) = 231 And (BufferCapacity - bufferIndex > 3) Then  'magic number beginning
                If encodedBuffer(bufferIndex + 1) = 0 And encodedBuffer(bufferIndex + 2) = 231 And encodedBuffer(bufferIndex + 3) = 0 Then     'end of document 
                    EncodingState = 0 ' stop reading flag
                    GoTo 11
                End If
            Else
                If (encodedBuffer(bufferIndex)) = 231 Then
                    EncodingState = -1 ' magic number may be split over the buffer end
                    GoTo 11
                End If
            End If

            ' Reverses the writer's step: 95 - 150 = -55, and adding 255 gives 200 back.
            Current = encodedBuffer(bufferIndex) - CatalogFormat.ScrambleKey(keyIndex)

            'If this value is less than 0 we add 255 to correct for it.

            If Current < 0 Then
                Current += 255
            End If

            decodedBytes(OutputArraycount) = CByte(Current)
            ' The writer follows an escaped 231 with two filler bytes, and they are skipped here.
            If encodedBuffer(bufferIndex) = 231 Then bufferIndex += 2
            OutputArraycount += 1
            ' The key position runs on across reads, matching the writer.
            keyIndex += 1
            If keyIndex = 9 Then keyIndex = 0
            bufferIndex += 1
        Loop

11:     EntryText.Append(System.Text.Encoding.Unicode.GetChars(decodedBytes, 0, OutputArraycount))

        If EncodingState = 0 Then
            ' A nonzero nextDocumentStart lets the next document start from the buffer
            ' without a new read.
            bufferIndex += 4     ' skip the end of document bytes
            nextDocumentStart = bufferIndex
        ElseIf EncodingState = -1 Then
            'Move the magic number to the buffer start
            encodedBuffer(0) = 231
            encodedBuffer(1) = 0
            EncodingState = 1        ' restart state
            nextDocumentStart = 0
            bufferIndex = 2        ' read on after the magic number
            position = position + bytesRead
        End If
        ' Everything read has been used, so the next call refills from the stream.
        If (bufferIndex >= bufferEnd) Then   ' out of chars
            bufferIndex = 0
            nextDocumentStart = 0
            position = position + bytesRead
        End If
        Return 0

    End Function

    ''' <summary>
    ''' Only the reference is dropped. The stream is not closed here and stays with the caller that
    ''' opened it.
    ''' </summary>
    Public Sub ã()

        Me.InputStream = Nothing
    End Sub
    Public Function BytesConsumed() As Integer

        ' The stream position minus the bytes read but not yet consumed gives how far decoding has
        ' gone.
        TotalCount = CInt(TotalCount + (Me.InputStream.Position - bufferEnd + bufferIndex))
        Return TotalCount
    End Function
End Class
