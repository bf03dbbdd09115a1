''' <summary>
''' Which panel is open, the dialog flags and the collection of the drives' catalogs.
''' </summary>
Module modIndex
    Public BL_DialogOpen As Integer = 0
    Public BL_AboutOpen As Integer = 0
    ''' <summary>1 while panel 1 (frmResults) is open.</summary>
    Public BL_ResultsPanelOpen As Integer = 0
    ''' <summary>1 while panel 2 (the results screen) is open.</summary>
    Public BL_ResultsScreenOpen As Integer = 0
    ''' <summary>1 while panel 3 (the quick launch screen) is open.</summary>
    Public BL_QuickLaunchOpen As Integer = 0
    ''' <summary>The file indexer, which holds the watchers of the drives with catalogs.</summary>
    Public GB_Indexer As FileIndexer

    Public Class AnimationTarget
        Public TargetForm As Form
        Public TargetHeight As Integer
    End Class

    ''' <summary>
    ''' Every drive without catalogs is swept into the indexer; once the sweep is written its
    ''' catalogs exist, so the drive is watched and joins the drive table.
    ''' </summary>
    Public Sub IndexNewDrives()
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
                SyncLock GB_Indexer.PendingFiles
                    GB_Indexer.PendingFiles.Add(filePath)
                    GB_Indexer.PendingCount += 1
                End SyncLock
            Next
            GB_Indexer.QueueFolder(modMain.DriveRoot(key))
        Next
        Dim waitThread As New System.Threading.Thread(AddressOf WatchNewDrives)
        waitThread.Start(newKeys)
    End Sub

    Private Sub WatchNewDrives(ByVal keys As Object)
        Do While GB_Indexer.ProcessedCount < GB_Indexer.PendingCount And AppState.IsRunning
            System.Threading.Thread.Sleep(100)
        Loop
        For Each key As String In keys
            GB_Indexer.WatchDrive(key)
            SearchData.Drives(key) = 0
        Next
        modFlags.GB_IsIndexing = False
    End Sub
End Module
