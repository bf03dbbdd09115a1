''' <summary>
''' The encyclopedia screen of the results screen (mode 11): a search box and button, and the
''' labels and thumbnail that misc fills in. It fills the results screen below the mode tabs.
''' Result(0) is the title, Result(1) the line under it, Result(2) the text beside the thumbnail
''' (or the list of meanings, or the "no match" text), Result(4) the text below the thumbnail and
''' Result(3) the credit line under the text.
''' </summary>
Public Class Aera
    Inherits System.Windows.Forms.UserControl

    Public Result(4) As Label
    Public Searchimagearray(11) As Image
    Public WithEvents searchbox As New TextBox
    Public thumbnail As New ScreenPicture
    Public errormessage As New ScreenLabel
    Private WithEvents searchpicture As New ScreenPicture

    Public Sub New()
        Me.Size = New Size(264, 600)
        Me.BackColor = Color.Black

        searchbox.Location = New Point(6, 29)
        searchbox.Size = New Size(184, 20)

        searchpicture.Location = New Point(195, 26)
        searchpicture.Size = New Size(62, 26)
        searchpicture.Image = My.Resources.wiki_search_button
        searchpicture.Cursor = Cursors.Hand

        Searchimagearray(0) = My.Resources.frame_01
        Searchimagearray(1) = My.Resources.frame_02
        Searchimagearray(2) = My.Resources.frame_03
        Searchimagearray(3) = My.Resources.frame_04
        Searchimagearray(4) = My.Resources.frame_05
        Searchimagearray(5) = My.Resources.frame_06
        Searchimagearray(6) = My.Resources.frame_07
        Searchimagearray(7) = My.Resources.frame_08
        Searchimagearray(8) = My.Resources.frame_09
        Searchimagearray(9) = My.Resources.frame_10
        Searchimagearray(10) = My.Resources.frame_11
        Searchimagearray(11) = My.Resources.frame_12

        For i As Integer = 0 To 4
            Result(i) = New ScreenLabel
            Result(i).AutoSize = True
            If i > 1 Then Result(i).MaximumSize = New Size(264, 0)
            Result(i).ForeColor = Color.Gainsboro
            ' misc rounds the thumbnail height to whole lines of 14 pixels: Arial 9.75 without
            ' compatible text rendering has lines of 14 pixels under Mono.
            Result(i).UseCompatibleTextRendering = False
            Result(i).Font = New Font("Arial", 9.75)
            Result(i).Visible = False
        Next
        Result(0).Location = New Point(0, 62)
        Result(0).ForeColor = Color.White
        Result(1).AutoSize = False
        Result(1).BackColor = Color.DimGray
        Result(1).Location = New Point(0, 94)
        Result(1).Size = New Size(264, 1)
        Result(3).ForeColor = Color.Gray
        Result(3).Font = New Font("Arial", 8.25)
        Result(3).Text = "Text from the online encyclopedia, under a free licence."

        thumbnail.Location = New Point(0, 103)
        thumbnail.Size = New Size(0, 0)
        thumbnail.SizeMode = PictureBoxSizeMode.StretchImage

        errormessage.AutoSize = True
        errormessage.MaximumSize = New Size(264, 0)
        errormessage.Location = New Point(0, 103)
        errormessage.ForeColor = Color.Gainsboro
        errormessage.Text = "Unable to connect to the encyclopedia. Check your Internet connection and try again."
        errormessage.Visible = False

        Me.Controls.Add(searchbox)
        Me.Controls.Add(searchpicture)
        Me.Controls.Add(thumbnail)
        Me.Controls.Add(errormessage)
        Me.Controls.AddRange(Result)
        ' Result(4) starts one pixel above the bottom of the thumbnail, or with no thumbnail on the
        ' line of an empty Result(2), which Mono keeps at least one pixel wide: it is drawn on top.
        Result(4).BringToFront()
    End Sub

    ''' <summary>
    ''' misc shows the hidden labels from its own thread, so their windows are made here, on the
    ''' thread of the screen, which draws them (see ScreenLabel).
    ''' </summary>
    Protected Overrides Sub OnHandleCreated(ByVal e As System.EventArgs)
        MyBase.OnHandleCreated(e)
        For Each ctl As Control In Me.Controls
            Dim hwnd As IntPtr = ctl.Handle
        Next
    End Sub

    Public Function searchbutton() As PictureBox
        Return searchpicture
    End Function

    Private Sub searchpicture_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles searchpicture.Click
        misc.startlookup()
    End Sub

    Private Sub searchbox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles searchbox.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            misc.startlookup()
        End If
    End Sub

    ''' <summary>
    ''' misc changes these labels from its own thread. On Windows each change is sent to the thread
    ''' that owns the window; here it is handed to that thread by Invoke, so that the label is
    ''' measured and drawn on one thread only. misc reads the new size right after each change.
    ''' </summary>
    Public Class ScreenLabel
        Inherits Label

        Public Overrides Property Text() As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                If InvokeRequired Then
                    Invoke(New Action(Sub() Me.Text = value))
                Else
                    MyBase.Text = value
                End If
            End Set
        End Property

        Public Overrides Property Font() As Font
            Get
                Return MyBase.Font
            End Get
            Set(ByVal value As Font)
                If InvokeRequired Then
                    Invoke(New Action(Sub() Me.Font = value))
                Else
                    MyBase.Font = value
                End If
            End Set
        End Property

        Public Overrides Property MaximumSize() As Size
            Get
                Return MyBase.MaximumSize
            End Get
            Set(ByVal value As Size)
                If InvokeRequired Then
                    Invoke(New Action(Sub() Me.MaximumSize = value))
                Else
                    MyBase.MaximumSize = value
                End If
            End Set
        End Property

        Protected Overrides Sub SetBoundsCore(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal specified As BoundsSpecified)
            If InvokeRequired Then
                Invoke(New Action(Sub() SetBoundsCore(x, y, width, height, specified)))
            Else
                MyBase.SetBoundsCore(x, y, width, height, specified)
            End If
        End Sub

        Protected Overrides Sub SetVisibleCore(ByVal value As Boolean)
            If InvokeRequired Then
                Invoke(New Action(Sub() SetVisibleCore(value)))
            Else
                MyBase.SetVisibleCore(value)
            End If
        End Sub

        ''' <summary>
        ''' Host mend: Mono measures an AutoSize label on one line and then cuts it to MaximumSize.
        ''' Measured within the maximum width, the text wraps and the label grows downwards up to
        ''' the maximum height, as on Windows.
        ''' </summary>
        Public Overrides Function GetPreferredSize(ByVal proposedSize As Size) As Size
            If MaximumSize.Width > 0 And (proposedSize.Width <= 1 Or proposedSize.Width > MaximumSize.Width) Then
                proposedSize.Width = MaximumSize.Width
            End If
            Return MyBase.GetPreferredSize(proposedSize)
        End Function
    End Class

    ''' <summary>
    ''' The search button and the thumbnail, moved and resized by misc from its own thread: the
    ''' change is handed to the thread of the screen, as for ScreenLabel.
    ''' </summary>
    Public Class ScreenPicture
        Inherits PictureBox

        Protected Overrides Sub SetBoundsCore(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal specified As BoundsSpecified)
            If InvokeRequired Then
                Invoke(New Action(Sub() SetBoundsCore(x, y, width, height, specified)))
            Else
                MyBase.SetBoundsCore(x, y, width, height, specified)
            End If
        End Sub
    End Class
End Class
