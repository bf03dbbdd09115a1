''' <summary>
''' The About window of the tray menu; one at a time (BL_AboutOpen), hidden rather than closed so
''' it can be shown again.
''' </summary>
Public Class frmAbout
    Inherits System.Windows.Forms.Form

    Private closing As Boolean = False
    Private about As New Label

    Public Sub New()
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(300, 120)
        about.Location = New Point(12, 12)
        about.AutoSize = True
        Me.Controls.Add(about)
    End Sub

    ''' <summary>
    ''' Shows the window under the title of the menu item that opens it, with the program's name
    ''' as its tray icon gives it.
    ''' </summary>
    Public Sub ShowAbout(ByVal title As String, ByVal program As String)
        Me.Text = title
        about.Text = program & vbNewLine & "Version " & Application.ProductVersion & vbNewLine & vbNewLine & "Searches the catalogs of your files, your e-mail" & vbNewLine & "and contacts, and the encyclopedia."
        Me.Show()
    End Sub

    Private Sub frmAbout_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then modIndex.BL_AboutOpen = 1 Else modIndex.BL_AboutOpen = 0
    End Sub

    Private Sub frmAbout_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If Not closing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

    Public Sub Closeall()
        closing = True
        Me.Owner = Nothing
        Me.Close()
    End Sub
End Class
