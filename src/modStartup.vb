''' <summary>
''' Loads the shared graphics before the bar and its screens first draw them.
''' </summary>
Module modStartup
    Public Sub Initialize()
        âÿ.è()
        ä.è()
    End Sub
End Module
