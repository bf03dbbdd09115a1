''' <summary>
''' Panel 3, the quick launch screen: the applications of the catalogs, each started by a click.
''' Its tab QuickLaunchTab leaves it for the results screen.
''' </summary>
Public Class frmProperties
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The panel's only tab; clicking it goes back to the results screen.
    ''' </summary>
    Public WithEvents QuickLaunchTab As New PictureBox
    ''' <summary>The tab that is lit.</summary>
    Public HighlightedTab As PictureBox
    ''' <summary>
    ''' Fifteen click targets. Each one's Tag holds the path that Launcher_Click starts, or Nothing
    ''' when the row is empty.
    ''' </summary>
    Private launchers(14) As Label

    Public Sub New()
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.Manual
        Me.BackColor = Color.Black
        Me.ClientSize = New Size(264, 567)
        ' Starts fully transparent, so the form is not seen before the Load handler hides it.
        Me.Opacity = 0
        QuickLaunchTab.Location = New Point(140, 2)
        QuickLaunchTab.Size = New Size(32, 32)
        QuickLaunchTab.SizeMode = PictureBoxSizeMode.StretchImage
        QuickLaunchTab.Cursor = Cursors.Hand
        Me.Controls.Add(QuickLaunchTab)
        For i As Integer = 0 To 14
            launchers(i) = New Label
            launchers(i).Location = New Point(10, 50 + 32 * i)
            launchers(i).Size = New Size(244, 28)
            launchers(i).ForeColor = Color.Snow
            launchers(i).Cursor = Cursors.Hand
            AddHandler launchers(i).Click, AddressOf Launcher_Click
            Me.Controls.Add(launchers(i))
        Next
    End Sub

    Private Sub frmProperties_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' The hide is queued until Load has finished, because the form is still being shown while
        ' Load runs.
        Me.BeginInvoke(New MethodInvoker(AddressOf Me.Hide))
    End Sub

    ''' <summary>
    ''' Lists the applications of the drives' application catalogs, and shows the screen over the
    ''' results screen.
    ''' </summary>
    Public Sub ShowQuickLaunch()
        ' index counts over all drives, so the list stops at fifteen rows in total, not fifteen
        ' per drive.
        Dim index As Integer = 0
        Dim folder As String = ""
        Dim name As String = ""
        Dim detail As String = ""
        For Each pItem As DictionaryEntry In SearchData.Drives
            Try
                Dim stream As New System.IO.FileStream(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\insight\" & pItem.Key & "_application_catalog.dat", System.IO.FileMode.Open)
                Dim reader As New CatalogReader(stream)
                ' Reading goes on only while ReadNext returns False and a row is still free.
                Do While index < 15 AndAlso Not reader.ReadNext()
                    Dim entry As String = reader.CurrentEntry()
                    ' A "#" entry sets the folder for the application entries after it. The folder
                    ' is not reset between drives.
                    If entry.StartsWith("#") Then
                        folder = entry.Substring(1)
                    Else
                        CatalogSearch.SplitEntry(entry, name, detail)
                        launchers(index).Text = name & vbNewLine & detail
                        ' Folder and name are joined as they are, with no separator added.
                        launchers(index).Tag = folder & name
                        index += 1
                    End If
                Loop
                stream.Close()
            Catch
            End Try
        Next
        ' Rows left from a longer earlier list are blanked, so their clicks do nothing.
        For i As Integer = index To 14
            launchers(i).Text = ""
            launchers(i).Tag = Nothing
        Next
        ' Copies the results screen's bounds so this panel covers it exactly.
        Me.Location = AppState.MainForm.frm_preview.Location
        Me.Size = AppState.MainForm.frm_preview.Size
        Me.Show()
        Me.BringToFront()
    End Sub

    Private Sub Launcher_Click(ByVal sender As Object, ByVal e As EventArgs)
        If IsNothing(sender.Tag) Then Exit Sub
        Try
            ' A start that fails, for example a missing file, is ignored.
            Process.Start(CStr(sender.Tag))
        Catch
        End Try
    End Sub

    Private Sub QuickLaunchTab_Click(ByVal sender As Object, ByVal e As EventArgs) Handles QuickLaunchTab.Click
        TabModes.SwitchMode(0)
        Me.Hide()
    End Sub

    Public Sub Closeall()
        Me.Owner = Nothing
        Me.Close()
    End Sub
End Class
