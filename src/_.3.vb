Module ó
    Public av = 0
    ''' <summary>
    ''' Clears the four search fields and shows them again. ãó is collapsed to zero width but left
    ''' visible.
    ''' </summary>
    Public Sub â(ByRef bar As âã)
        'Este metodo inicializa el search bar
        With bar
            .ãè.Text = ""
            .ãì.Text = ""
            .ãý.Text = ""
            .ãé.Text = ""
            .ãè.Visible = True
            .ãì.Visible = True
            .ãý.Visible = True
            .ãé.Visible = True
            .ãó.Width = 0
            .ãå.Visible = True
            .ãó.Visible = True
        End With
    End Sub
    ''' <summary>
    ''' Switches the panel to the search view. av = 0 records that view, and ã sets it to 1 for the
    ''' other view.
    ''' </summary>
    Public Sub ì(ByRef panel As âì)

        Try

            ' Layout is suspended so the many visibility changes are applied in one pass.
            panel.SuspendLayout()

            av = 0
            panel.BackgroundImage = My.Resources.search_bar
            panel.âå.Visible = True
            panel.âó.Visible = False
            panel.âñ.Visible = False
            panel.âù.BringToFront()
            panel.âé.Visible = True
            panel.âÿ.Visible = True
            panel.âí.Visible = False
            panel.âî.Visible = False

            panel.âù.Visible = True
            panel.ResumeLayout(True)
        Catch
        End Try
    End Sub
    Public Sub ã(ByRef panel As âì)

        Try
            panel.SuspendLayout()
            panel.BackgroundImage = My.Resources.insight_blac
            panel.âå.Visible = False
            panel.âé.Visible = False
            panel.âÿ.Visible = False
            panel.âù.Visible = False
            panel.âó.Visible = True
            panel.âñ.Visible = True
            panel.âí.Visible = True
            panel.âî.Visible = True
            panel.Invalidate()
            av = 1
            panel.ResumeLayout(True)
        Catch
        End Try
    End Sub
    Public aw As Integer = 0
    Public ax As Integer = 0

End Module
