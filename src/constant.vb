''' <summary>
''' State of the encyclopedia look-up in misc.
''' </summary>
Public Class constant
    ' True while misc reads a page; the search button animates while it is set.
    Public Shared isreading As Boolean
End Class
