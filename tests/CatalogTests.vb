<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The catalogs: what the indexer writes for the files of a folder, and what the search finds in
''' them. Every test starts from an empty catalog folder; the one drive of this host is "/".
''' </summary>
Public Class CatalogTests
    Private ReadOnly dir As String
    Private ReadOnly indexer As FileIndexer

    Public Sub New()
        Dim catalogs As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "/insight"
        If System.IO.Directory.Exists(catalogs) Then System.IO.Directory.Delete(catalogs, True)
        modConfig.Load_Config()
        modMain.Initialize()
        SearchData.Drives("/") = 0
        dir = System.IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "/t" & Guid.NewGuid().ToString("N")).FullName & "/"
        indexer = New FileIndexer()
        indexer.StopIndexing()
        AppState.FilterText = ""
    End Sub

    Private Function Index(ByVal ParamArray names() As String) As String
        For Each name As String In names
            System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(dir & name))
            System.IO.File.WriteAllText(dir & name, "x")
            Assert.True(indexer.ProcessFile(dir & name))
        Next
        Return dir
    End Function

    Private Function Search(ByVal mode As Integer, ByVal query As String, Optional ByVal filter As String = "") As String()
        AppState.Mode = CByte(mode)
        AppState.QueryText = query
        AppState.FilterText = filter
        CatalogSearch.RunSearch()
        Return (From row As SearchResult In SearchData.Results Select row.Title).ToArray()
    End Function

    <Fact>
    Public Sub OverviewShowsTwoRowsAPerCategory()
        Index("zqreport.txt", "zqphoto.png", "zqother.zzz", "zqsecond.txt", "zqfolder/zqthird.txt")
        Dim rows() As String = Search(0, "zq")
        ' Applications, media (with other media), documents, images, misc and folders: two rows each.
        Assert.Equal(12, rows.Length)
        Assert.Equal("No Results Found", rows(0))
        Assert.Equal("No Results Found", rows(2))
        Assert.Equal(2, rows.Skip(4).Take(2).Count(Function(r) r.EndsWith(".txt")))
        Assert.Equal("zqphoto.png", rows(6))
        Assert.Equal("zqother.zzz", rows(8))
        ' The folder catalog lists the folder by its own name.
        Assert.Equal("zqfolder", rows(10))
    End Sub

    <Fact>
    Public Sub QuerySyntaxOfNamesAndFilter()
        Index("music/alpha.txt", "music/beta.txt", "docs/gamma.txt", "docs/adraft.txt")
        Assert.Equal({"alpha.txt", "gamma.txt"}, Search(4, "alp or gam").OrderBy(Function(r) r))
        ' A one-letter name is compared with the first letter only.
        Assert.Equal({"adraft.txt", "alpha.txt"}, Search(4, "a").OrderBy(Function(r) r))
        ' "@text" keeps names in folders holding it, "-text" leaves names holding it out.
        Assert.Equal({"alpha.txt", "beta.txt"}, Search(4, "a or b", "@music").OrderBy(Function(r) r))
        Assert.Equal({"alpha.txt", "beta.txt"}, Search(4, "a or b", "-draft").OrderBy(Function(r) r))
        ' "@x" with one letter compares the drive: here every path starts with "/".
        Assert.Equal(3, Search(4, "a or b", "@/").Length)
    End Sub

    <Fact>
    Public Sub CategoryTabListsEveryMatchEvenOfFilesSinceDeleted()
        For i As Integer = 1 To 20
            Index("note" & i & ".txt")
        Next
        System.IO.File.Delete(dir & "note7.txt")
        Dim rows() As String = Search(4, "note")
        Assert.Equal(20, rows.Length)
        Assert.Equal(19, CatalogSearch.iResultIndex)
        Assert.Equal({"No Results Found"}, Search(4, "nothing"))
    End Sub

    <Fact>
    Public Sub MusicTabListsTheMediaThatStillExist()
        Index("one.mp3", "two.wma", "three.mp3", "other.ogg")
        System.IO.File.Delete(dir & "three.mp3")
        Assert.Equal({"one.mp3", "two.wma"}, Search(10, "mp3 or wma").OrderBy(Function(r) r))
    End Sub

    <Fact>
    Public Sub IndexerWritesEachKindToItsCatalog()
        Index("tool.exe", "keep.tmp", "noext", "song.mp3", "clip.avi", "page.html")
        Assert.Equal({"tool.exe"}, Search(1, "t"))
        ' Applications show their folder when they have no version.
        Assert.Equal(dir, CType(SearchData.Results(0), SearchResult).Detail)
        Assert.Equal({"song.mp3"}, Search(2, "s"))
        Assert.Equal({"clip.avi"}, Search(3, "c"))
        Assert.Equal({"page.html"}, Search(4, "p"))
        ' Temporary files and names without extension are not indexed.
        Assert.Equal({"No Results Found"}, Search(6, "keep or noext"))
    End Sub

    <Fact>
    Public Sub FolderMovedInIsIndexedWhole()
        Dim moved As String = dir & "away/moved"
        System.IO.Directory.CreateDirectory(moved & "/inner")
        System.IO.File.WriteAllText(moved & "/top.txt", "x")
        System.IO.File.WriteAllText(moved & "/inner/deep.txt", "x")
        ' A delete and a create of the same name, as a move between drives gives.
        indexer.OnDeleted(Nothing, New System.IO.FileSystemEventArgs(System.IO.WatcherChangeTypes.Deleted, dir & "elsewhere", "moved"))
        indexer.OnCreated(Nothing, New System.IO.FileSystemEventArgs(System.IO.WatcherChangeTypes.Created, dir & "away", "moved"))
        indexer.CheckCreatedFolder()
        Do While indexer.ProcessedCount < indexer.PendingCount
            indexer.ProcessNextFile()
        Loop
        Assert.Equal({"deep.txt", "top.txt"}, Search(4, "deep or top").OrderBy(Function(r) r))
        ' A created folder that matches no delete is left to the events of its files.
        indexer.OnCreated(Nothing, New System.IO.FileSystemEventArgs(System.IO.WatcherChangeTypes.Created, dir & "away", "inner"))
        indexer.CheckCreatedFolder()
        Assert.Equal(indexer.ProcessedCount, indexer.PendingCount)
    End Sub

    <Fact>
    Public Sub EventsOfWatchersOnSeveralThreadsAreAllQueued()
        System.IO.File.WriteAllText(dir & "event.txt", "x")
        Dim before As Integer = indexer.PendingCount
        Dim raise As System.Threading.ThreadStart = Sub()
                                                        For n As Integer = 1 To 2000
                                                            indexer.OnCreated(Nothing, New System.IO.FileSystemEventArgs(System.IO.WatcherChangeTypes.Created, dir, "event.txt"))
                                                        Next
                                                    End Sub
        Dim threads() As System.Threading.Thread = Enumerable.Range(0, 4).Select(Function(i) New System.Threading.Thread(raise)).ToArray()
        Array.ForEach(threads, Sub(t) t.Start())
        Array.ForEach(threads, Sub(t) t.Join())
        Assert.Equal(before + 8000, indexer.PendingCount)
        Assert.Equal(indexer.PendingCount, indexer.PendingFiles.Count)
        Assert.DoesNotContain(Nothing, indexer.PendingFiles.Cast(Of Object).Skip(indexer.ProcessedCount))
    End Sub

    <Fact>
    Public Sub FileStaysQueuedWhileItsCatalogCannotBeWritten()
        System.IO.File.WriteAllText(dir & "queued.txt", "x")
        indexer.OnCreated(Nothing, New System.IO.FileSystemEventArgs(System.IO.WatcherChangeTypes.Created, dir, "queued.txt"))
        ' The catalog folder is gone for a while when the indexer comes to the file.
        Dim catalogs As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "/insight"
        System.IO.Directory.Move(catalogs, catalogs & ".away")
        indexer.ProcessNextFile()
        System.IO.Directory.Move(catalogs & ".away", catalogs)
        Assert.Equal(indexer.ProcessedCount + 1, indexer.PendingCount)
        indexer.ProcessNextFile()
        Assert.Equal({"queued.txt"}, Search(4, "queued"))
    End Sub

    <Fact>
    Public Sub PatternIsFoundFarIntoALongText()
        Assert.Equal(40000, PatternFinder.Find(New String("x"c, 40000) & "Found", "found"))
    End Sub

    <Fact>
    Public Sub CatalogReaderGivesBackWhatTheWriterWrote()
        Dim path As String = System.IO.Path.GetTempFileName()
        Dim stream As New System.IO.FileStream(path, System.IO.FileMode.Create)
        Dim writer As New CatalogWriter(stream)
        writer.WriteLine("#/docs/")
        writer.WriteLine(New String("é"c, 600) & "::")
        stream.Close()
        stream = New System.IO.FileStream(path, System.IO.FileMode.Open)
        Dim reader As New CatalogReader(stream)
        Assert.False(reader.ReadNext())
        Assert.Equal("#/docs/", reader.CurrentEntry())
        Assert.False(reader.ReadNext())
        Assert.Equal(New String("é"c, 600) & "::", reader.CurrentEntry())
        Assert.True(reader.ReadNext())
        stream.Close()
    End Sub

    <Fact>
    Public Sub NamesAndFoldersKeepTheirCase()
        Index("Docs/Summary_Omega.txt")
        ' The overview lists only files that exist: by the name and folder as written.
        Assert.Contains("Summary_Omega.txt", Search(0, "summary", "@docs"))
        Assert.Contains(dir & "Docs/", From row As SearchResult In SearchData.Results Select row.Folder)
    End Sub

    <Fact>
    Public Sub FolderCatalogListsEachFolderOnce()
        Index("zqdir/a.txt", "b.zzz", "zqdir/c.txt")
        ' Also for the indexer of the program's next start.
        Dim restarted As New FileIndexer()
        restarted.StopIndexing()
        restarted.Watchers(0).Dispose()
        System.IO.File.WriteAllText(dir & "zqdir/d.txt", "x")
        restarted.ProcessFile(dir & "zqdir/d.txt")
        Assert.Equal({"zqdir"}, Search(7, "zqdir"))
    End Sub
End Class
