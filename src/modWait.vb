''' <summary>
''' Expand and collapse toggles of the bar, set and cleared by Form1 and Form2 alike.
''' </summary>
Module modWait
    Public ML_Collapsed As Integer = 0
    Public ML_Expanded As Integer = 0
    Public ML_Wait_IsRunning As Integer = 0
End Module
