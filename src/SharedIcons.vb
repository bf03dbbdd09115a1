' Holds eight shared bitmaps made from the application's embedded resources, one for each icon
' kind. Each field stays Nothing until LoadIcons runs, so it must be called before any code reads
' them, and calling it again replaces every field with new bitmaps.
Imports System.Drawing

Public Class SharedIcons

    Public Shared ApplicationIcon As Bitmap
    Public Shared MediaIcon As Bitmap
    Public Shared DocumentsIcon As Bitmap
    Public Shared ImagesIcon As Bitmap
    Public Shared MiscIcon As Bitmap
    Public Shared FolderIcon As Bitmap
    Public Shared MailIcon As Bitmap
    Public Shared BuddyIcon As Bitmap
    Public Shared Sub LoadIcons()
        ApplicationIcon = New Bitmap(My.Resources.application_16x16)
        MediaIcon = New Bitmap(My.Resources.media_16x16)
        DocumentsIcon = New Bitmap(My.Resources.documents_16x16)
        ImagesIcon = New Bitmap(My.Resources.images_16x16)
        MiscIcon = New Bitmap(My.Resources.misc_16x16)
        FolderIcon = New Bitmap(My.Resources.folder_16x16)
        MailIcon = New Bitmap(My.Resources.mail_icon)
        BuddyIcon = New Bitmap(My.Resources.buddy_icon)
    End Sub

End Class
