''' <summary>
''' Keeps per-drive catalog files under the user's Personal folder current by watching each ready
''' drive that already has a general catalog and appending entries for files that appear there.
''' Watcher callbacks only record work: created and renamed files go into PendingFiles, while
''' created folders and deleted paths go into two ring buffers of 3999 usable slots. A single worker
''' thread started by the constructor drains that work while the application runs and no search or
''' catalog update is in progress, handling one pending file and one created folder per pass. A
''' created folder is indexed only when its name matches a path deleted just before, as a move
''' within a watched drive reports it, and then its files are written and its subfolders queued.
''' ProcessFile filters and splits each path, and WriteCatalogEntry appends it under a "#folder"
''' header to the catalog chosen by its extension.
''' </summary>
Public Class FileIndexer
    ''' <summary>
    ''' Holds up to 17 watchers (indices 0 to 16), and WatcherCount is the next free slot, so adding
    ''' an eighteenth throws IndexOutOfRangeException.
    ''' </summary>
    Public Watchers(16) As System.IO.FileSystemWatcher
    Dim watchedPaths(16) As String
    Public WatcherCount As Integer
    Public DriveTable As New Hashtable
    Dim workerThread As System.Threading.Thread
    Dim spareList As New ArrayList
    ''' <summary>
    ''' Append-only queue of full paths, filled by the watcher threads under a lock on this list.
    ''' PendingCount counts the adds and ProcessedCount marks the head; processed slots are set to
    ''' Nothing rather than removed, so both counts keep matching list indices.
    ''' </summary>
    Public PendingFiles As New ArrayList

    ''' <summary>
    ''' Ring buffers: OnDeleted writes DeletedPaths at DeletedHead, OnCreated writes CreatedFolders
    ''' and the matching CreatedFolderStarts at CreatedFolderHead, and CheckCreatedFolder reads from
    ''' CreatedFolderTail. Every index wraps with Mod 3999, so only slots 0 to 3998 are ever used.
    ''' </summary>
    Public DeletedPaths(4000), CreatedFolders(4000) As String, CreatedFolderStarts(4000) As Integer
    Public PendingCount As Integer = 0
    Public ProcessedCount As Integer = 0
    Public CreatedFolderHead As Integer = 0
    Public DeletedHead As Integer = 0
    Public CreatedFolderTail As Integer = 0

    Public ResumeIndex As Integer = -1
    Private Enum FileCategory As Integer
        doc = 0
        docx = 0
        ppt = 0
        pptx = 0
        xls = 0
        xlsx = 0
        pdf = 1
        rtf = 1
        xml = 1
        html = 1
        txt = 1
        exe = 2
        mp3 = 3
        wma = 4
        ogg = 5
        m4a = 5
        aac = 5
        mp2 = 5
        avi = 5
        mkv = 5
        mp4 = 5
        divx = 5
        mov = 5
        wmv = 5
        jpg = 6
        tiff = 7
        png = 7
        psd = 7
        bmp = 7
        gif = 7
        manifest = 8
    End Enum
    Private runState As Integer
    Private lastEntry As String
    Private documentCount As Integer
    Private stopRequested As Integer = 0
    Private appCount As Integer
    Private mediaCount As Integer
    Private imageCount As Integer
    Private otherMediaCount As Integer
    Private generalCount As Integer
    Private errorCount As Integer

    ''' <summary>
    ''' Last folder header written to each catalog kind, compared case-insensitively, so consecutive
    ''' files of one folder share a single "#folder" line. These start empty, so the first entry of
    ''' each kind after startup always gets a header.
    ''' </summary>
    Private lastGeneralFolder As String = ""
    Private lastDocumentFolder As String = ""
    Private lastAppFolder As String = ""
    Private lastMediaFolder As String = ""
    Private lastOtherMediaFolder As String = ""
    Private lastImageFolder As String = ""
    ''' <summary>The entries of the folder catalogs, so that each folder is listed once.</summary>
    Private listedFolders As New Hashtable(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' Root of every catalog file, each named from a drive key followed by
    ''' "_&lt;kind&gt;_catalog.dat".
    ''' </summary>
    Private catalogFolder As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal) & "\insight\"
    Private localAppDataFolder As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData)
    Private appDataFolder As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
    ''' <summary>
    ''' GetFolderPath returns an empty string when a special folder does not exist, which
    ''' IsIndexable guards against for this one and for Recent, Cookies and History by testing their
    ''' length.
    ''' </summary>
    Private internetCacheFolder As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.InternetCache)
    Private recentFolder As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Recent)
    Private commonAppDataFolder As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)
    Private cookiesFolder As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Cookies)
    Private historyFolder As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.History)

    ''' <summary>
    ''' Only drives in SearchData.Drives that are ready and already have a general catalog get their
    ''' folder catalog loaded and a watcher; the worker thread is started after all of them.
    ''' </summary>
    Public Sub New()
        Dim entry As DictionaryEntry
        For Each entry In SearchData.Drives
            Dim drive As New System.IO.DriveInfo(CStr(entry.Key))
            Dim driveName As String = drive.Name
            If drive.IsReady = True Then
                ' The general catalog's presence is the gate here, and the path built is the same
                ' as catalogFolder plus the drive key.
                If System.IO.File.Exists(System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal) & "\insight\" + CStr(entry.Key) & "_gen_catalog.dat") And drive.IsReady Then
                    If System.IO.File.Exists(catalogFolder & CStr(entry.Key) & "_folder_catalog.dat") Then
                        Dim folderStream As New System.IO.FileStream(catalogFolder & CStr(entry.Key) & "_folder_catalog.dat", IO.FileMode.Open)
                        Dim folderReader As New CatalogReader(folderStream)
                        ' Reads until ReadNext returns True, storing each entry as a key; the
                        ' case-insensitive table then makes WriteCatalogEntry skip folders already
                        ' in the file, whatever their case.
                        Do While Not folderReader.ReadNext()
                            listedFolders(folderReader.CurrentEntry()) = 0
                        Loop
                        folderStream.Close()
                    End If
                    ' Each watcher covers its whole drive, every file name and all subdirectories,
                    ' and all watchers share the three handlers, whose events arrive on other
                    ' threads.
                    Watchers(WatcherCount) = New System.IO.FileSystemWatcher(modMain.DriveRoot(CStr(entry.Key)), "*")
                    Watchers(WatcherCount).EnableRaisingEvents = True
                    Watchers(WatcherCount).IncludeSubdirectories = True
                    AddHandler Watchers(WatcherCount).Renamed, AddressOf OnRenamed
                    AddHandler Watchers(WatcherCount).Created, AddressOf OnCreated
                    AddHandler Watchers(WatcherCount).Deleted, AddressOf OnDeleted
                    WatcherCount += 1
                End If
            End If
        Next
        ' Started last, so the watchers and listedFolders are set up before the first pass.
        workerThread = New System.Threading.Thread(AddressOf WorkLoop)
        workerThread.Start()
    End Sub
    ''' <summary>
    ''' Runs on workerThread until StopIndexing sets stopRequested or AppState.IsRunning turns
    ''' False. Each pass handles at most one pending file and one created folder, with short sleeps
    ''' so the thread does not spin.
    ''' </summary>
    Public Sub WorkLoop()
        Do While stopRequested = 0 And AppState.IsRunning
            If IsNothing(AppState.MainForm) Then
                System.Threading.Thread.Sleep(10)
            Else
                ' While a search or catalog update runs, no catalog file is appended to; the loop
                ' only sets IndexerPaused and waits.
                If AppState.IsSearching Or AppState.IsUpdatingCatalogs Then
                    AppState.IndexerPaused = True
                    System.Threading.Thread.Sleep(10)
                Else
                    ProcessNextFile()
                    System.Threading.Thread.Sleep(3)
                    CheckCreatedFolder()
                    System.Threading.Thread.Sleep(3)
                End If
            End If
        Loop
        workerThread.Abort()
    End Sub
    ''' <summary>
    ''' Takes the folder at CreatedFolderTail and compares its last name segment,
    ''' case-insensitively, with the last segment of each deleted path from its recorded start up to
    ''' DeletedHead. The DeletedHead &gt; 0 test means nothing is checked until a delete has been
    ''' recorded, nor while the head sits at slot 0 after a wrap.
    ''' </summary>
    Public Sub CheckCreatedFolder()
        If Not CreatedFolderTail = CreatedFolderHead And DeletedHead > 0 Then
            Dim folderPath As String = CreatedFolders(CreatedFolderTail)
            Dim searchStart As Integer = CreatedFolderStarts(CreatedFolderTail)

            Dim nameStart As Integer
            ' Scans back to the last separator: for "D:\music\live" it stops at 8, so nameStart
            ' becomes 9 and folderName is "live".
            For nameStart = folderPath.Length - 1 To 1 Step -1
                If folderPath(nameStart) = System.IO.Path.DirectorySeparatorChar Then Exit For
            Next
            nameStart += 1
            Dim folderName As String = folderPath.Substring(nameStart)
            Dim index, deletedNameStart As Integer
            Dim matched As Integer = 0
            index = searchStart
            ' Walks forward with wrap-around: for a start of 3997 and DeletedHead 2 it visits
            ' slots 3997, 3998, 0 and 1.
            Do While index <> DeletedHead
                Dim deletedPath As String = DeletedPaths(index)
                For deletedNameStart = deletedPath.Length - 1 To 1 Step -1
                    If deletedPath(deletedNameStart) = System.IO.Path.DirectorySeparatorChar Then Exit For
                Next
                deletedNameStart += 1
                Dim deletedName As String = deletedPath.Substring(deletedNameStart)
                If String.Compare(folderName, deletedName, True) = 0 Then
                    matched = 1
                End If
                index += 1
                index = index Mod 3999
            Loop
            ' Files directly in the folder are written now through ProcessFile, whose result is
            ' not checked, because QueueFolder queues only the files of its subfolders.
            If matched = 1 And System.IO.Directory.Exists(folderPath) Then
                Try
                    Dim filePath As String
                    For Each filePath In System.IO.Directory.GetFiles(folderPath)
                        ProcessFile(filePath)
                    Next
                    QueueFolder(folderPath)
                Catch

                Finally
                    ' Also after an exception, which leaves the folder with what was queued of it,
                    ' so it is not queued again on every pass.
                    CreatedFolderTail += 1
                    CreatedFolderTail = CreatedFolderTail Mod 3999
                End Try
            Else
                ' With no matching delete, or a folder no longer there, the entry is dropped and
                ' none of its files are queued from here.
                CreatedFolderTail += 1
                CreatedFolderTail = CreatedFolderTail Mod 3999
            End If
        End If

    End Sub
    ''' <summary>
    ''' Entries are handled strictly in queue order: a False result or an exception leaves
    ''' ProcessedCount unchanged, so the same path is tried again on the next pass.
    ''' </summary>
    Public Sub ProcessNextFile()
        If ProcessedCount = PendingCount Then
            Exit Sub
        End If
        Try

            If ProcessFile(PendingFiles(ProcessedCount)) Then
                ' Clearing the slot frees the path string while keeping list indices equal to the
                ' counts.
                PendingFiles(ProcessedCount) = Nothing
                ProcessedCount = ProcessedCount + 1
            End If
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' Splits the path into drive letter, folder with its trailing separator, and file name. It
    ''' returns True for anything to drop from the queue and False only when the write fails. For
    ''' "C:\docs\report.final.pdf" the drive is "C", the folder "C:\docs\", the name
    ''' "report.final.pdf" and, from the last dot at 12, the extension "pdf".
    ''' </summary>
    Public Function ProcessFile(ByRef filePath As String) As Boolean
        Dim drive As String

        drive = filePath.Substring(0, 1)

        Dim folder As String
        Dim separatorIndex As Integer = 0
        Dim dotIndex As Integer = 0

        separatorIndex = filePath.Length - 1
        ' The scan has no lower bound, so the path must contain a separator.
        Do Until filePath(separatorIndex) = System.IO.Path.DirectorySeparatorChar
            separatorIndex -= 1
        Loop
        folder = filePath.Substring(0, separatorIndex + 1)
        Dim fileName As String = filePath.Substring(separatorIndex + 1)
        dotIndex = fileName.LastIndexOf(".")

        ' A name without a dot, or whose only dot is its first character such as ".profile", is
        ' not catalogued but still returns True.
        If dotIndex > 0 Then
            Dim extension As String = fileName.Substring(dotIndex + 1)
            Try
                If IsIndexable(drive, folder, extension) = True Then
                    Return WriteCatalogEntry(drive, folder, extension, fileName)
                End If
            Catch
                ' Returns False when the entry could not be written or an exception escapes
                ' here, which keeps the file at the head of the queue.
                Return False
            End Try
        End If
        Return True

    End Function
    ''' <summary>
    ''' Adds the folder to the folder catalog if it is new, then appends one line to the catalog of
    ''' the extension's kind, opening each file in Append mode per entry. If any step throws, it
    ''' closes the open stream and returns False, which ProcessFile passes back so the file is
    ''' retried.
    ''' </summary>
    Public Function WriteCatalogEntry(ByRef drive As String, ByRef folder As String, ByRef extension As String, ByRef fileName As String) As Boolean
        Dim stream As System.IO.FileStream = Nothing
        Try
            ' Each new folder is also listed once by itself, without its last separator, in the
            ' folder catalog that the folder search reads.
            Dim folderEntry As String = "#" & folder.Substring(0, folder.Length - 1)
            ' For folder "C:\docs\" the key is "#C:\docs". It goes into listedFolders only after
            ' the write, so a failed write is tried again with the next file from that folder.
            If Not listedFolders.Contains(folderEntry) Then
                stream = New System.IO.FileStream(catalogFolder & drive & "_folder_catalog.dat", IO.FileMode.Append)
                Dim folderWriter As New CatalogWriter(stream)
                folderWriter.WriteLine(folderEntry)
                stream.Close()
                listedFolders(folderEntry) = 0
            End If
            ' Enum.IsDefined matches names exactly, so only lower-case extensions reach the kinds
            ' below, and "PDF" or "Jpg" fall through to the general catalog. Several names share
            ' one value, so comparing the parsed value with doc also catches docx, ppt, pptx, xls
            ' and xlsx.
            If System.Enum.IsDefined(GetType(FileCategory), extension) Then
                Dim category As Object = System.Enum.Parse(GetType(FileCategory), extension)
                ' Value 0, the Office formats, goes to the document catalog with the result of
                ' DocumentInfo.GetProperties after "::".
                If category = FileCategory.doc Then
                    stream = New System.IO.FileStream(catalogFolder & drive & "_document_catalog.dat", IO.FileMode.Append)
                    Dim officeWriter As New CatalogWriter(stream)
                    If String.Compare(lastDocumentFolder, folder, True) <> 0 Then
                        officeWriter.WriteLine("#" & folder)
                        lastDocumentFolder = folder
                    End If
                    officeWriter.WriteLine(fileName & "::" & DocumentInfo.GetProperties(folder & fileName))
                    officeWriter = Nothing
                ElseIf category = FileCategory.pdf Then
                    stream = New System.IO.FileStream(catalogFolder & drive & "_document_catalog.dat", IO.FileMode.Append)
                    Dim textWriter As New CatalogWriter(stream)
                    If String.Compare(lastDocumentFolder, folder, True) <> 0 Then
                        textWriter.WriteLine("#" & folder)
                        lastDocumentFolder = folder
                    End If
                    textWriter.WriteLine(fileName & "::")
                    textWriter = Nothing
                ElseIf category = FileCategory.exe Then
                    stream = New System.IO.FileStream(catalogFolder & drive & "_application_catalog.dat", IO.FileMode.Append)
                    Dim appWriter As New CatalogWriter(stream)
                    If String.Compare(lastAppFolder, folder, True) <> 0 Then
                        appWriter.WriteLine("#" & folder)
                        lastAppFolder = folder
                    End If
                    appWriter.WriteLine(fileName & "::" & AppInfo.GetVersion(folder & fileName))
                    appWriter = Nothing
                ElseIf category = FileCategory.mp3 Then
                    stream = New System.IO.FileStream(catalogFolder & drive & "_media_catalog.dat", IO.FileMode.Append)
                    Dim mp3Writer As New CatalogWriter(stream)
                    If String.Compare(lastMediaFolder, folder, True) <> 0 Then
                        mp3Writer.WriteLine("#" & folder)
                        lastMediaFolder = folder
                    End If
                    mp3Writer.WriteLine(fileName & "::" & dataentry.GetTags(folder & fileName))
                    mp3Writer = Nothing

                ElseIf category = FileCategory.wma Then
                    stream = New System.IO.FileStream(catalogFolder & drive & "_media_catalog.dat", IO.FileMode.Append)
                    Dim wmaWriter As New CatalogWriter(stream)
                    If String.Compare(lastMediaFolder, folder, True) <> 0 Then
                        wmaWriter.WriteLine("#" & folder)
                        lastMediaFolder = folder
                    End If
                    wmaWriter.WriteLine(fileName & "::" & wmaentry.GetTags(folder & fileName))
                    wmaWriter = Nothing
                ElseIf category = FileCategory.ogg Then
                    stream = New System.IO.FileStream(catalogFolder & drive & "_omedia_catalog.dat", IO.FileMode.Append)
                    Dim otherMediaWriter As New CatalogWriter(stream)
                    If String.Compare(lastOtherMediaFolder, folder, True) <> 0 Then
                        otherMediaWriter.WriteLine("#" & folder)
                        lastOtherMediaFolder = folder
                    End If
                    otherMediaWriter.WriteLine(fileName & "::")
                    otherMediaWriter = Nothing
                ElseIf category = FileCategory.jpg Then
                    stream = New System.IO.FileStream(catalogFolder & drive & "_image_catalog.dat", IO.FileMode.Append)
                    Dim photoWriter As New CatalogWriter(stream)
                    If String.Compare(lastImageFolder, folder, True) <> 0 Then
                        photoWriter.WriteLine("#" & folder)
                        lastImageFolder = folder
                    End If
                    photoWriter.WriteLine(fileName & "::" & ImageInfo.GetDetails(folder & fileName))
                ElseIf category = FileCategory.tiff Then
                    stream = New System.IO.FileStream(catalogFolder & drive & "_image_catalog.dat", IO.FileMode.Append)
                    Dim imageWriter As New CatalogWriter(stream)
                    If String.Compare(lastImageFolder, folder, True) <> 0 Then
                        imageWriter.WriteLine("#" & folder)
                        lastImageFolder = folder
                    End If
                    imageWriter.WriteLine(fileName & "::")
                    imageWriter = Nothing
                End If


            Else
                ' Any extension not named in FileCategory, including one that differs only in
                ' case, goes to the general catalog with an empty field after "::".
                stream = New System.IO.FileStream(catalogFolder & drive & "_gen_catalog.dat", IO.FileMode.Append)
                Dim generalWriter As New CatalogWriter(stream)
                If String.Compare(lastGeneralFolder, folder, True) <> 0 Then
                    generalWriter.WriteLine("#" & folder)
                    lastGeneralFolder = folder
                End If
                generalWriter.WriteLine(fileName & "::")
                generalWriter = Nothing
            End If
            ' Closes the stream of the kind catalog; the folder catalog stream was already closed
            ' right after its write.
            stream.Close()
        Catch ex As Exception
            If IsNothing(stream) <> True Then
                stream.Close()
            End If
            Return False
        End Try
        Return True
    End Function
    Public Function IsIndexable(ByRef drive As String, ByRef folder As String, ByRef extension As String) As Boolean

        If String.Compare(extension, "tmp", True) = 0 Then
            Return False
        ElseIf String.Compare(extension, "log", True) = 0 Then
            Return False
        Else
            If folder.Length >= localAppDataFolder.Length Then
                If String.Compare(folder.Substring(0, localAppDataFolder.Length), localAppDataFolder, True) = 0 Then
                    Return False
                End If
            End If
            If folder.Length >= appDataFolder.Length Then
                If String.Compare(folder.Substring(0, appDataFolder.Length), appDataFolder, True) = 0 Then
                    Return False
                End If
            End If
            ' The length check keeps an empty special-folder path, which would prefix every
            ' folder, from rejecting everything.
            If folder.Length >= internetCacheFolder.Length And internetCacheFolder.Length > 0 Then
                If String.Compare(folder.Substring(0, internetCacheFolder.Length), internetCacheFolder, True) = 0 Then
                    Return False
                End If
            End If
            If folder.Length >= recentFolder.Length And recentFolder.Length > 0 Then
                If String.Compare(folder.Substring(0, recentFolder.Length), recentFolder, True) = 0 Then
                    Return False
                End If
            End If
            If folder.Length >= commonAppDataFolder.Length Then
                If String.Compare(folder.Substring(0, commonAppDataFolder.Length), commonAppDataFolder, True) = 0 Then
                    Return False
                End If
            End If
            If folder.Length >= cookiesFolder.Length And cookiesFolder.Length > 0 Then
                If String.Compare(folder.Substring(0, cookiesFolder.Length), cookiesFolder, True) = 0 Then
                    Return False
                End If
            End If
            If folder.Length >= historyFolder.Length And historyFolder.Length > 0 Then
                If String.Compare(folder.Substring(0, historyFolder.Length), historyFolder, True) = 0 Then
                    Return False
                End If
            End If
            Return True
        End If
    End Function
    ''' <summary>
    ''' Files are queued for ProcessNextFile. Folders go into the created-folder ring instead, with
    ''' a search start one slot behind DeletedHead, so the delete recorded just before this create
    ''' is compared first: DeletedHead 7 gives start 6, and DeletedHead 0 is clamped to 0. A path
    ''' gone before the check is ignored.
    ''' </summary>
    Public Sub OnCreated(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs)
        If System.IO.File.Exists(e.FullPath) Then
            ' Each watcher raises its events on a thread of its own.
            SyncLock PendingFiles
                PendingFiles.Add(New String(e.FullPath))
                PendingCount += 1
            End SyncLock
        ElseIf System.IO.Directory.Exists(e.FullPath) Then
            CreatedFolders(CreatedFolderHead) = e.FullPath
            Dim searchStart As Integer = DeletedHead - 1
            If searchStart < 0 Then searchStart = 0
            CreatedFolderStarts(CreatedFolderHead) = searchStart
            CreatedFolderHead += 1
            CreatedFolderHead = CreatedFolderHead Mod 3999
        End If
    End Sub
    ''' <summary>
    ''' Queues the new name whatever it now names, without the existence test that OnCreated makes,
    ''' and ProcessFile then catalogs it by that name.
    ''' </summary>
    Public Sub OnRenamed(ByVal sender As Object, ByVal e As System.IO.RenamedEventArgs)
        SyncLock PendingFiles
            PendingFiles.Add(New String(e.FullPath))
            PendingCount += 1
        End SyncLock
    End Sub
    ''' <summary>
    ''' Records every deleted path, file or folder, only so that CheckCreatedFolder can match names
    ''' against it.
    ''' </summary>
    Public Sub OnDeleted(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs)
        DeletedPaths(DeletedHead) = e.FullPath
        DeletedHead += 1
        DeletedHead = DeletedHead Mod 3999

    End Sub
    ''' <summary>
    ''' Only sets the flag, which WorkLoop sees at the top of its next pass.
    ''' </summary>
    Public Sub StopIndexing()
        stopRequested = 1
    End Sub
    ''' <summary>
    ''' Queues depth first the files of every subfolder below folderPath, but not those directly in
    ''' it, and a subfolder's own files come after all of its descendants'. A subfolder whose
    ''' listing throws is skipped with its files, while a GetFiles failure ends the whole walk,
    ''' which CheckCreatedFolder catches. The "$" test looks at index 3, the first character after a
    ''' root such as "C:\", and applies only to subfolders that have subfolders of their own.
    ''' </summary>
    Public Sub QueueFolder(ByVal folderPath As String)
        For Each subFolder In System.IO.Directory.GetDirectories(folderPath)
            Try
                If System.IO.Directory.GetDirectories(subFolder).Length <> 0 Then
                    If (subFolder(3) <> "$") Then
                        QueueFolder(subFolder)
                    Else
                        Continue For
                    End If
                End If
            Catch
                Continue For
            End Try
            Dim filePath As String
            For Each filePath In System.IO.Directory.GetFiles(subFolder)
                SyncLock PendingFiles
                    PendingFiles.Add(New String(filePath))
                    PendingCount += 1
                End SyncLock

            Next
        Next
    End Sub
    ''' <summary>
    ''' Adds a watcher for one more drive in the next free slot, set up like those in the
    ''' constructor; it does not read that drive's folder catalog into listedFolders.
    ''' </summary>
    Public Sub WatchDrive(ByVal driveLetter As String)
        Watchers(WatcherCount) = New System.IO.FileSystemWatcher(modMain.DriveRoot(driveLetter), "*")
        Watchers(WatcherCount).EnableRaisingEvents = True
        Watchers(WatcherCount).IncludeSubdirectories = True
        AddHandler Watchers(WatcherCount).Renamed, AddressOf OnRenamed
        AddHandler Watchers(WatcherCount).Created, AddressOf OnCreated
        AddHandler Watchers(WatcherCount).Deleted, AddressOf OnDeleted
        WatcherCount += 1
    End Sub

    Public Structure QueueEntry
        Dim Index As Integer
        Dim Path As String
        Dim Done As Boolean
    End Structure


End Class
