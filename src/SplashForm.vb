''' <summary>
''' SplashForm class with no members in its body.
''' </summary>
Public Class SplashForm

End Class
