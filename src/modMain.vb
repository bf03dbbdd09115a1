''' <summary>
''' Start-up of the catalog side: the catalog key, the catalog names and the drive table.
''' </summary>
Module modMain

    Public Sub Initialize()
        CatalogFormat.BuildKey()
        CatalogSearch.InitCatalogFiles()
        ' The drive table holds each drive whose general catalog exists, as the indexer watches it.
        Dim drive As System.IO.DriveInfo
        Dim key As String
        SearchData.Drives = New Hashtable
        For Each drive In System.IO.DriveInfo.GetDrives()
            key = drive.Name.Substring(0, 1)
            If drive.IsReady AndAlso Not SearchData.Drives.Contains(key) AndAlso System.IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\insight\" & key & "_gen_catalog.dat") Then
                SearchData.Drives.Add(key, 0)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The root of a drive key: "C" gives "C:\". Where paths have no drive letters the one drive
    ''' "/" stands for all, and its root is the home folder.
    ''' </summary>
    Public Function DriveRoot(ByVal key As String) As String
        If System.IO.Path.VolumeSeparatorChar = System.IO.Path.DirectorySeparatorChar Then Return Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Return key & ":\"
    End Function
End Module
