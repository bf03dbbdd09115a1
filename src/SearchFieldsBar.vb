''' <summary>
''' The search bar of four search fields that BarView.â clears and shows. Nothing in the program opens
''' it, so it holds only those fields.
''' </summary>
Public Class SearchFieldsBar
    Inherits System.Windows.Forms.Form
    Public SearchField1 As New TextBox
    Public SearchField2 As New TextBox
    Public SearchField3 As New TextBox
    Public SearchField4 As New TextBox
    Public ãó As New Panel
    Public ãå As New Label
End Class
