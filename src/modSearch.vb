''' <summary>
''' Grows and shrinks the panels under the bar.
''' </summary>
Module modSearch
    Public SearchProc As modIndex.AnimationTarget
    Public AnimatedPanel As modIndex.AnimationTarget
    ''' <summary>1 while a panel is being animated.</summary>
    Public Animating As Integer = 0

    ''' <summary>
    ''' AnimatedPanel's panel grows to TargetHeight when grow is True (ShowSearchPanel);
    ''' otherwise (Collapse) it shrinks from where it stands and hides, also while it is still
    ''' growing, and the bar goes back to its clock view when the pointer has left it. A growing
    ''' panel stops as soon as a later animation has started (Form1.thrAnimate is then that one),
    ''' also one whose thread ran first, and then leaves the panel to it.
    ''' </summary>
    Public Sub AnimateForm(ByVal grow As Object)
        Dim target As Form = AnimatedPanel.TargetForm
        Dim height As Integer = AnimatedPanel.TargetHeight
        Dim size As Integer
        Animating = 1
        Try
            If Not grow Then
                For size = target.Height To 0 Step -height \ 8
                    SetHeight(target, size)
                Next
                target.Invoke(New MethodInvoker(AddressOf target.Hide))
                If target Is AppState.MainForm.frm_results Then modIndex.BL_ResultsPanelOpen = 0
                If target Is AppState.MainForm.frm_preview Then modIndex.BL_ResultsScreenOpen = 0
                If target Is AppState.MainForm.frm_properties Then modIndex.BL_QuickLaunchOpen = 0
                If modWait.ML_Collapsed = 1 Then AppState.MainForm.Invoke(New MethodInvoker(AddressOf CollapseBar))
            Else
                Dim opening As System.Threading.Thread = System.Threading.Thread.CurrentThread
                If opening Is AppState.MainForm.thrAnimate AndAlso SetHeight(target, 0, opening) Then
                    target.Invoke(New MethodInvoker(Sub() If opening Is AppState.MainForm.thrAnimate Then target.Show()))
                    For size = 0 To height Step height \ 8
                        If Not SetHeight(target, size, opening) Then Exit Try
                    Next
                    SetHeight(target, height, opening)
                End If
            End If
        Catch
        End Try
        Animating = 0
    End Sub

    Private Sub CollapseBar()
        BarView.ShowClockView(AppState.MainForm.frm_search)
    End Sub

    ''' <summary>
    ''' Sets the height on the panel's thread; for an opening only while it is the latest
    ''' animation, and False once it is not.
    ''' </summary>
    Private Function SetHeight(ByVal target As Form, ByVal height As Integer, Optional ByVal opening As System.Threading.Thread = Nothing) As Boolean
        Dim current As Boolean
        target.Invoke(New MethodInvoker(Sub()
                                            current = opening Is Nothing OrElse opening Is AppState.MainForm.thrAnimate
                                            If current Then target.Height = height
                                        End Sub))
        System.Threading.Thread.Sleep(10)
        Return current
    End Function
End Module
