''' <summary>
''' The type of ù.é, a field that nothing in the program reads or sets; it has no members.
''' </summary>
Public Class ìý
End Class
