''' <summary>
''' Sets up the search fields bar and switches a Form2 panel between a search view and a clock view
''' by changing which controls are visible and swapping the background image. ClockViewShown is the
''' shared state between the two views: ShowSearchView sets it to 0 and ShowClockView sets it to 1,
''' so other code can read which view is up.
''' </summary>
Module BarView
    Public ClockViewShown = 0
    ''' <summary>
    ''' Empties and shows all four search fields, and sets ãó's width to 0 before making ãó and ãå
    ''' visible.
    ''' </summary>
    Public Sub â(ByRef bar As SearchFieldsBar)
        'Este metodo inicializa el search bar
        With bar
            .SearchField1.Text = ""
            .SearchField2.Text = ""
            .SearchField3.Text = ""
            .SearchField4.Text = ""
            .SearchField1.Visible = True
            .SearchField2.Visible = True
            .SearchField3.Visible = True
            .SearchField4.Visible = True
            .ãó.Width = 0
            .ãå.Visible = True
            .ãó.Visible = True
        End With
    End Sub
    ''' <summary>
    ''' Switches the panel to the search view. ClockViewShown = 0 records that view, and ShowClockView sets it to 1 for the
    ''' other view.
    ''' </summary>
    Public Sub ShowSearchView(ByRef panel As Form2)

        Try

            ' Layout is suspended while the controls change and resumed with a forced layout pass,
            ' so the panel is laid out once rather than after each change.
            panel.SuspendLayout()

            ClockViewShown = 0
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
    Public Sub ShowClockView(ByRef panel As Form2)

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
            ' Invalidate repaints the panel so the new background image shows.
            panel.Invalidate()
            ClockViewShown = 1
            panel.ResumeLayout(True)
        Catch
        End Try
    End Sub
    Public aw As Integer = 0
    Public ax As Integer = 0

End Module
