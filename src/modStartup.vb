''' <summary>
''' Loads the shared graphics before the bar and its screens first draw them.
''' </summary>
Module modStartup
    Public Sub Initialize()
        ClockGraphics.LoadDigits()
        SharedIcons.LoadIcons()
    End Sub
End Module
