''' <summary>
''' Which panel is open, the dialog flags and the collection of the drives' catalogs.
''' </summary>
Module modIndex
    Public BL_DialogOpen As Integer = 0
    Public BL_AboutOpen As Integer = 0
    ''' <summary>1 while panel 1 (frmResults) is open.</summary>
    Public BL_IndexAddacount As Integer = 0
    ''' <summary>1 while panel 2 (the results screen) is open.</summary>
    Public BL_ThreadCount As Integer = 0
    ''' <summary>1 while panel 3 (the quick launch screen) is open.</summary>
    Public BL_SearchThreadCount As Integer = 0
    ''' <summary>The file indexer, which holds the watchers of the drives with catalogs.</summary>
    Public GB_HashIndex As FileIndexer

    Public Class SearchProcInfo
        Public TargetForm As Form
        Public TargetHeight As Integer
    End Class

    ''' <summary>
    ''' Every drive without catalogs is swept into the indexer; once the sweep is written its
    ''' catalogs exist, so the drive is watched and joins the drive table.
    ''' </summary>
    Public Sub Collect_AllIndexes_toHash()
        Dim drive As System.IO.DriveInfo
        Dim key As String
        Dim newKeys As New ArrayList
        For Each drive In System.IO.DriveInfo.GetDrives()
            key = drive.Name.Substring(0, 1)
            If drive.IsReady AndAlso drive.DriveType = System.IO.DriveType.Fixed AndAlso Not SearchData.Drives.Contains(key) AndAlso Not newKeys.Contains(key) Then
                newKeys.Add(key)
            End If
        Next
        If newKeys.Count = 0 Then Exit Sub
        modFlags.GB_IsIndexing = True
        For Each key In newKeys
            For Each filePath As String In System.IO.Directory.GetFiles(modMain.DriveRoot(key))
                SyncLock GB_HashIndex.PendingFiles
                    GB_HashIndex.PendingFiles.Add(filePath)
                    GB_HashIndex.PendingCount += 1
                End SyncLock
            Next
            GB_HashIndex.QueueFolder(modMain.DriveRoot(key))
        Next
        Dim waitThread As New System.Threading.Thread(AddressOf WatchNewDrives)
        waitThread.Start(newKeys)
    End Sub

    Private Sub WatchNewDrives(ByVal keys As Object)
        Do While GB_HashIndex.ProcessedCount < GB_HashIndex.PendingCount And AppState.IsRunning
            System.Threading.Thread.Sleep(100)
        Loop
        For Each key As String In keys
            GB_HashIndex.WatchDrive(key)
            SearchData.Drives(key) = 0
        Next
        modFlags.GB_IsIndexing = False
    End Sub
End Module
