Option Explicit On

Partial Public Class TabModes

    ' The e-mail screen's folder label; made once, then hidden and shown with the screen's other
    ' controls.
    Private Shared MailFolderLabel As Label

    ''' <summary>
    ''' The e-mail screen: the results rows of the file search, a label that opens the folder
    ''' picker, and Enter in the box at the top (FilterBox) starts the e-mail search on its text. The
    ''' search button SearchTab stays unused here: SwitchMode shows it disabled from mode 8 on.
    ''' </summary>
    Private Shared Function ShowMail(ByRef screen As ResultsScreen) As Integer
        Dim rows As Integer = ShowSearchResults(screen)
        If IsNothing(MailFolderLabel) Then
            MailFolderLabel = New Label
            MailFolderLabel.AutoSize = True
            MailFolderLabel.Text = "Select folders..."
            MailFolderLabel.ForeColor = System.Drawing.Color.White
            MailFolderLabel.BackColor = System.Drawing.Color.Transparent
            MailFolderLabel.Location = New Point(165, 2)
            AddHandler MailFolderLabel.MouseClick, AddressOf Search_GUI.left_lbl_onclick
            AddHandler MailFolderLabel.MouseEnter, AddressOf Search_GUI.mouse_over
            AddHandler MailFolderLabel.MouseLeave, AddressOf Search_GUI.mouse_exit
            AddHandler screen.FilterBox.KeyDown, AddressOf MailQuery_KeyDown
            screen.Controls.Add(MailFolderLabel)
            AddHandler MailFolderLabel.MouseLeave, AddressOf screen.Screen_MouseLeave
        End If
        MailFolderLabel.Visible = True
        MailFolderLabel.Enabled = True
        MailFolderLabel.BringToFront()
        ' The screen starts empty: the rows of the last file search are not mails.
        SearchData.Results.Clear()
        AppState.HasUpdates = True
        screen.StartRows()
        Return rows
    End Function

    Private Shared Sub MailQuery_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        ' As in the bar, empty text starts no search.
        If AppState.Mode = 8 And e.KeyCode = Keys.Enter And Not sender.Text = "" Then
            Search.Start(sender.Text)
        End If
    End Sub
End Class
