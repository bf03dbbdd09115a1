''' <summary>
''' One row of the result list ù.í: a found file, folder, mail or contact, a header or a spacer.
''' </summary>
Public Class âë
    ''' <summary>Name or title.</summary>
    Public è As String = ""
    ''' <summary>Folder, ending with its separator.</summary>
    Public â As String = ""
    ''' <summary>Detail line.</summary>
    Public ì As String = ""
    ''' <summary>Id or key.</summary>
    Public ã As String = ""
    ''' <summary>Row kind: 0/3 application, 1/4 file, 5 folder, 6 contact, 7 mail, 13/14 mail and contact headers, 19 spacer.</summary>
    Public ý As Integer
    ''' <summary>Checked.</summary>
    Public ò As Boolean = False
    Public Sender As String = ""
End Class
