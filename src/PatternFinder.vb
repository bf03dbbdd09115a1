''' <summary>
''' Finds the first occurrence of a pattern in a lowercased text by comparing their UTF-32 bytes. A
''' skip table keyed on the first byte of each four-byte unit decides how far to jump, and the byte
''' offset is turned back into an index. All working fields are Shared and are reset or overwritten
''' on each call.
''' </summary>
Public Class PatternFinder
    Private Shared MatchStart As Integer
    Private Shared TextIndex As Integer
    Private Shared PatternIndex As Integer
    Private Shared SearchCount As Integer
    'Last position of each byte value in the pattern.
    Private Shared LastOccurrence(255) As Short
    ''' <summary>
    ''' GetBytes writes no byte order mark, so each character takes exactly four bytes. A surrogate
    ''' pair becomes one unit, so the result counts code points.
    ''' </summary>
    Private Shared Encoder As New System.Text.UTF32Encoding

    'Returns the character index of the pattern in the text, or -1 when it is not found.
    Public Shared Function Find(ByRef text As String, ByRef pattern As String) As Integer
        Dim textBytes As Byte()
        Dim position As Integer
        Dim patternBytes As Byte()
        Dim found As Integer
        Dim i As Integer
        Dim j As Integer

        For i = 0 To 255
            LastOccurrence(i) = -1
        Next

        ' Text is ByRef, so the caller's variable is replaced by its lowercase copy; the pattern
        ' is not lowered.
        text = text.ToLower()
        textBytes = Encoder.GetBytes(text)
        patternBytes = Encoder.GetBytes(pattern)
        If patternBytes.Length = 0 Then Return 0

        ' Stores byte offsets, always multiples of 4, and a later unit overwrites an earlier one.
        ' For "ab" the bytes are 97 0 0 0 98 0 0 0, so entry 97 gets 0 and entry 98 gets 4.
        For j = 0 To patternBytes.Length - 1 Step 4
            If LastOccurrence(patternBytes(j)) < j Then
                LastOccurrence(patternBytes(j)) = CShort(j)
            End If
        Next

        position = patternBytes.Length - 4
        Do While position < textBytes.Length
            ' A byte absent from the pattern cannot lie inside a match covering this position, so
            ' the scan jumps a whole pattern length.
            If LastOccurrence(textBytes(position)) = -1 Then
                position += patternBytes.Length
            Else
                MatchStart = position - LastOccurrence(textBytes(position))
                found = 0
                TextIndex = MatchStart
                PatternIndex = 0
                Do While textBytes(TextIndex) = patternBytes(PatternIndex)
                    TextIndex += 1
                    PatternIndex += 1
                    If PatternIndex = patternBytes.Length Then
                        position = TextIndex - patternBytes.Length
                        found = 1
                        Exit Do
                    End If
                    If TextIndex = textBytes.Length Then
                        Exit Do
                    End If
                Loop
                If found = 1 Then
                    ' Shifting right by 2 divides by four bytes per unit; byte offset 8 gives
                    ' index 2.
                    Return position >> 2
                End If
                position += 4
            End If
        Loop

        Return -1
    End Function
End Class
