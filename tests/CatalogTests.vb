''' <summary>
''' The catalog format: what ìì writes, ìâ reads back, and CatalogSearch finds in it.
''' </summary>
Public Class CatalogTests
    <Fact>
    Public Sub ReaderGivesBackWhatTheWriterWrote()
        âû.ì()
        Dim path As String = System.IO.Path.GetTempFileName()
        Dim stream As New System.IO.FileStream(path, System.IO.FileMode.Create)
        Dim writer As New ìì(stream)
        writer.è("#/docs/")
        writer.è("report.txt::")
        stream.Close()
        stream = New System.IO.FileStream(path, System.IO.FileMode.Open)
        Dim reader As New ìâ(stream)
        Assert.False(reader.â())
        Assert.Equal("#/docs/", reader.è())
        Assert.False(reader.â())
        Assert.Equal("report.txt::", reader.è())
        Assert.True(reader.â())
        stream.Close()
    End Sub
End Class
