''' <summary>
''' The catalog folder under Documents, where the indexer appends and the searches read.
''' </summary>
Module modConfig
    Public Sub Load_Config()
        System.IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\insight")
    End Sub
End Module
