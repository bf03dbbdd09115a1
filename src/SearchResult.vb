''' <summary>
''' One row of the result list SearchData.Results: a found file, folder, mail or contact, a header or a spacer.
''' </summary>
Public Class SearchResult
    ''' <summary>Name or title.</summary>
    Public Title As String = ""
    ''' <summary>Folder, ending with its separator.</summary>
    Public Folder As String = ""
    ''' <summary>Detail line.</summary>
    Public Detail As String = ""
    ''' <summary>Id or key.</summary>
    Public Key As String = ""
    ''' <summary>Row kind: 0/3 application, 1/4 file, 5 folder, 6 contact, 7 mail, 13/14 mail and contact headers, 19 spacer.</summary>
    Public ItemType As Integer
    ''' <summary>Checked.</summary>
    Public IsSelected As Boolean = False
    Public Sender As String = ""
End Class
