' Loads the ten digit bitmaps from resources into ClockDigits and sets a label to an English month
' name. The two routines share no state, and ClockDigits holds Nothing in every slot until
' LoadDigits has run.
Option Strict On

Module ClockGraphics
    ''' <summary>
    ''' Indexed by digit, so ClockDigits(d) holds the image for digit d.
    ''' </summary>
    Public ClockDigits(9) As Bitmap

    ''' <summary>
    ''' An exception from any resource load ends the Try and is discarded, so the digits after the
    ''' failing one stay Nothing.
    ''' </summary>
    Public Sub LoadDigits()
        'Date/Time Graphics
        Try
            ClockDigits(0) = New Bitmap(My.Resources._0)
            ClockDigits(1) = New Bitmap(My.Resources._1)
            ClockDigits(2) = New Bitmap(My.Resources._2)
            ClockDigits(3) = New Bitmap(My.Resources._3)
            ClockDigits(4) = New Bitmap(My.Resources._4)
            ClockDigits(5) = New Bitmap(My.Resources._5)
            ClockDigits(6) = New Bitmap(My.Resources._6)
            ClockDigits(7) = New Bitmap(My.Resources._7)
            ClockDigits(8) = New Bitmap(My.Resources._8)
            ClockDigits(9) = New Bitmap(My.Resources._9)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Only months 1 to 12 set the text; any other value, including 0 or 13, leaves the label as it
    ''' was. The leading spaces differ by month and are part of the text shown.
    ''' </summary>
    Public Sub SetMonthLabel(ByRef monthLabel As Label, ByRef month As Integer)
        If month = 1 Then
            monthLabel.Text = "  January"
        ElseIf month = 2 Then
            monthLabel.Text = " February"
        ElseIf month = 3 Then
            monthLabel.Text = "   March"
        ElseIf month = 4 Then
            monthLabel.Text = "    April"
        ElseIf month = 5 Then
            monthLabel.Text = "    May"
        ElseIf month = 6 Then
            monthLabel.Text = "    June"
        ElseIf month = 7 Then
            monthLabel.Text = "    July"
        ElseIf month = 8 Then
            monthLabel.Text = "  August"
        ElseIf month = 9 Then
            monthLabel.Text = "September"
        ElseIf month = 10 Then
            monthLabel.Text = " October"
        ElseIf month = 11 Then
            monthLabel.Text = "November"
        ElseIf month = 12 Then
            monthLabel.Text = "December"
        End If
    End Sub
End Module
