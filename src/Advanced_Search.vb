''' <summary>
''' Lists the folders of the Outlook store; OK makes the checked ones the folders the e-mail search
''' walks (Search_Area.Selected_Folders), each with a fresh slot in Search_Area.Folder_Positions.
''' </summary>
Public Class Advanced_Search
    ' The folders in list order, so item i of CheckedListBox1 is Folders(i).
    Private Folders As New ArrayList

    Private Sub Advanced_Search_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The pointer leaves the bar and its screen to reach this window; they stay open meanwhile.
        modIndex.BL_DialogOpen = 1
        Dim session As Microsoft.Office.Interop.Outlook.NameSpace = New Microsoft.Office.Interop.Outlook.Application().GetNamespace("MAPI")
        For Each store As Microsoft.Office.Interop.Outlook.MAPIFolder In session.Folders
            For Each folder As Microsoft.Office.Interop.Outlook.MAPIFolder In store.Folders
                Folders.Add(folder)
                CheckedListBox1.Items.Add(folder.Name)
            Next
        Next
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Search_Area.Selected_Folders.Clear()
        Search_Area.Folder_Positions.Clear()
        For Each i As Integer In CheckedListBox1.CheckedIndices
            Search_Area.Selected_Folders.Add(Folders(i))
            Search_Area.Folder_Positions.Add(-1)
        Next
        Me.Close()
    End Sub

    Private Sub Advanced_Search_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        modIndex.BL_DialogOpen = 0
    End Sub
End Class
