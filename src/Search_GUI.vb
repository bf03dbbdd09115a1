''' <summary>
''' Label event handlers: hovering turns the sender's text dark gray and leaving turns it white,
''' both through late binding, and a click shows the advanced search form.
''' </summary>
Module Search_GUI

    Public Sub mouse_over(ByVal sender As Object, ByVal e As EventArgs)
        sender.forecolor = Drawing.Color.DarkGray
    End Sub

    Public Sub mouse_exit(ByVal sender As Object, ByVal e As EventArgs)
        sender.forecolor = Drawing.Color.White
    End Sub

    Public Sub left_lbl_onclick(ByVal sender As Object, ByVal e As Windows.Forms.MouseEventArgs)
        Dim _advanced As New Search_Area
        My.Forms.Advanced_Search.Show()
    End Sub
End Module
