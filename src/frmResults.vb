''' <summary>
''' Panel 1, the configuration menu under the bar: the catalogs kept in the catalog folder and
''' their sizes.
''' </summary>
Public Class frmResults
    Inherits System.Windows.Forms.Form

    Private WithEvents catalogList As New ListBox

    Public Sub New()
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.Manual
        Me.BackColor = Color.Black
        Me.ClientSize = New Size(264, 320)
        catalogList.Location = New Point(4, 4)
        catalogList.Size = New Size(256, 312)
        catalogList.BackColor = Color.Black
        catalogList.ForeColor = Color.Silver
        catalogList.BorderStyle = BorderStyle.None
        Me.Controls.Add(catalogList)
    End Sub

    Private Sub frmResults_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Me.BeginInvoke(New MethodInvoker(AddressOf Me.Hide))
    End Sub

    Private Sub frmResults_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then Exit Sub
        catalogList.Items.Clear()
        Dim folder As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\insight"
        If Not System.IO.Directory.Exists(folder) Then Exit Sub
        For Each fileName As String In System.IO.Directory.GetFiles(folder, "*.dat")
            catalogList.Items.Add(System.IO.Path.GetFileName(fileName) & "   " & (New System.IO.FileInfo(fileName).Length \ 1024) & " KB")
        Next
    End Sub

    ''' <summary>
    ''' The pointer leaving the panel, not into the bar, collapses the bar as leaving the bar does.
    ''' </summary>
    Private Sub frmResults_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MouseLeave, catalogList.MouseLeave
        AppState.MainForm.Form1_MouseLeave(sender, e)
    End Sub

    ''' <summary>
    ''' Empties the list after the catalogs were deleted; the panel is then not reopened on the
    ''' next expand.
    ''' </summary>
    Public Sub ClearResults()
        catalogList.Items.Clear()
        modFlags.GB_ResetResults = 1
    End Sub

    Public Sub Closeall()
        Me.Owner = Nothing
        Me.Close()
    End Sub
End Class
