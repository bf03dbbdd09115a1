Imports System.Drawing

Public Class ä

    Public Shared au As Bitmap
    Public Shared â As Bitmap
    Public Shared ì As Bitmap
    Public Shared ã As Bitmap
    Public Shared ý As Bitmap
    Public Shared ò As Bitmap
    Public Shared å As Bitmap
    Public Shared æ As Bitmap
    ''' <summary>
    ''' Loads the eight shared icons from resources. Call this before any of them is read, since
    ''' they stay Nothing until then.
    ''' </summary>
    Public Shared Sub è()
        au = New Bitmap(My.Resources.application_16x16)
        â = New Bitmap(My.Resources.media_16x16)
        ì = New Bitmap(My.Resources.documents_16x16)
        ã = New Bitmap(My.Resources.images_16x16)
        ý = New Bitmap(My.Resources.misc_16x16)
        ò = New Bitmap(My.Resources.folder_16x16)
        å = New Bitmap(My.Resources.mail_icon)
        æ = New Bitmap(My.Resources.buddy_icon)
    End Sub

End Class
