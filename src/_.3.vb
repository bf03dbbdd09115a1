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
    Public Sub ì(ByRef panel As Form2)

        Try

            ' Layout is suspended so the many visibility changes are applied in one pass.
            panel.SuspendLayout()

            av = 0
            panel.BackgroundImage = My.Resources.search_bar
            panel.PictureBox1.Visible = True
            panel.Label1.Visible = False
            panel.Label2.Visible = False
            panel.TextBox1.BringToFront()
            panel.PictureBox2.Visible = True
            panel.PictureBox3.Visible = True
            panel.PictureBox5.Visible = False
            panel.PictureBox6.Visible = False

            panel.TextBox1.Visible = True
            panel.ResumeLayout(True)
        Catch
        End Try
    End Sub
    Public Sub ã(ByRef panel As Form2)

        Try
            panel.SuspendLayout()
            panel.BackgroundImage = My.Resources.insight_blac
            panel.PictureBox1.Visible = False
            panel.PictureBox2.Visible = False
            panel.PictureBox3.Visible = False
            panel.TextBox1.Visible = False
            panel.Label1.Visible = True
            panel.Label2.Visible = True
            panel.PictureBox5.Visible = True
            panel.PictureBox6.Visible = True
            panel.Invalidate()
            av = 1
            panel.ResumeLayout(True)
        Catch
        End Try
    End Sub
    Public aw As Integer = 0
    Public ax As Integer = 0

End Module
