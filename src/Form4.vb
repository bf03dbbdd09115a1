' Declares a Windows Forms window that adds no members or behavior of its own here.
Imports System.threading
Public Class Form4
    Inherits System.Windows.Forms.Form
End Class
