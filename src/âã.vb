''' <summary>
''' The search bar of four search fields that ó.â clears and shows. Nothing in the program opens
''' it, so it holds only those fields.
''' </summary>
Public Class âã
    Inherits System.Windows.Forms.Form
    Public ãè As New TextBox
    Public ãì As New TextBox
    Public ãý As New TextBox
    Public ãé As New TextBox
    Public ãó As New Panel
    Public ãå As New Label
End Class
