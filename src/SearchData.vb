Imports System.Collections.Specialized
Imports System.Drawing
Imports Microsoft.DirectX.AudioVideoPlayback

Module SearchData
    Public TrackAudio As Audio

    Public IndexFileDrives As Hashtable
    Public Drives As Hashtable

    Public Class ï
        Public è As Object
        Public â As Size
        Public ì As Integer
        Public ã As Integer
        Public ý As String
    End Class

    Public é As ìý
    Public bd As Integer = 0
    Public õ As Integer
    Public ñ As Integer
    Public Class ú
        Public è As String
        Public â As Integer
    End Class
    Public be As StringCollection
    Public ì As Integer = 0
    Public ResultsScreenShown As Integer = 0
    Public QuickLaunchShown As Integer = 0
    Public æ As Integer = 0

    Public SeenPaths As New Hashtable
    Public Results As New ArrayList
    Public ê As New ArrayList
    Public NoResultRows As New ArrayList
    Public ä As New ArrayList
    Public ó As New ArrayList
    Public ö As Integer = 0


    ''' <summary>
    ''' Rebuilds IndexFileDrives with each ready drive that is not a CD drive, does not start with A, and has an
    ''' index file at Documents\insight\&lt;letter&gt;.dat. For "C:\" it looks for C.dat. Values are
    ''' always 0.
    ''' </summary>
    Public Sub è()
        IndexFileDrives = New Hashtable

        Dim driveName As String
        Dim currentDrive As System.IO.DriveInfo

        Dim myDrives As System.IO.DriveInfo() = System.IO.DriveInfo.GetDrives()
        For Each currentDrive In myDrives

            driveName = currentDrive.ToString()

            If driveName.ToString.Substring(0, 1).ToLower <> "a" Then

                If currentDrive.IsReady AndAlso Not currentDrive.DriveType = IO.DriveType.CDRom Then

                    If System.IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\insight\" & driveName.Substring(0, driveName.Length - 2) & ".dat") Then

                        IndexFileDrives.Add(driveName, 0)

                    End If
                End If

            End If

        Next

    End Sub


    ''' <summary>
    ''' Keeps characters at zero-based positions 1, 3, 6, 10 and so on, each gap one wider, nine in
    ''' all, and overwrites AppState.ç with them. The source must be longer than 45 characters.
    ''' </summary>
    Public Sub â()
        Dim result = ""
        Dim index = 1
        Dim offset = 0

        For index = 1 To 9

            result = result & Global.AppState.ç(index + offset)

            offset = index + offset

        Next
        Global.AppState.ç = result
    End Sub

End Module
