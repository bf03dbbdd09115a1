''' <summary>
''' The type of SearchData.é, a field that nothing in the program reads or sets; it has no members.
''' </summary>
Public Class ìý
End Class
