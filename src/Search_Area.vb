''' <summary>
''' The mail and contact folders that the e-mail search walks, picked in Advanced_Search, and for
''' each of them the index of its header row in the result list (-1 until a search reaches it).
''' Advanced_Search fills both lists together, so Folder_Positions has one slot per folder.
''' </summary>
Public Class Search_Area
    Public Shared Selected_Folders As New ArrayList
    Public Shared Folder_Positions As New ArrayList
End Class
