''' <summary>
''' Title and author of an Office Open XML file (docx, xlsx, pptx) for the document catalog, from
''' docProps/core.xml in the file's zip package. Other files, the binary doc, xls and ppt among
''' them, give "".
''' </summary>
Public Class DocumentInfo
    Public Shared Function GetProperties(ByVal path As String) As String
        Try
            Using package As System.IO.Compression.ZipArchive = System.IO.Compression.ZipFile.OpenRead(path)
                Dim entry As System.IO.Compression.ZipArchiveEntry = package.GetEntry("docProps/core.xml")
                If IsNothing(entry) Then
                    Return ""
                End If
                Dim core As New System.Xml.XmlDocument
                Using stream As System.IO.Stream = entry.Open()
                    core.Load(stream)
                End Using
                Dim names As New System.Xml.XmlNamespaceManager(core.NameTable)
                names.AddNamespace("dc", "http://purl.org/dc/elements/1.1/")
                Dim title As String = ""
                Dim creator As String = ""
                If Not IsNothing(core.SelectSingleNode("//dc:title", names)) Then
                    title = core.SelectSingleNode("//dc:title", names).InnerText.Trim
                End If
                If Not IsNothing(core.SelectSingleNode("//dc:creator", names)) Then
                    creator = core.SelectSingleNode("//dc:creator", names).InnerText.Trim
                End If
                If title <> "" And creator <> "" Then
                    title = title & " - " & creator
                Else
                    title = title & creator
                End If
                ' One catalog line per file.
                Return title.Replace(vbCr, " ").Replace(vbLf, " ")
            End Using
        Catch
            Return ""
        End Try
    End Function
End Class

''' <summary>
''' Description and file version from a program's version resource, e.g. "Notepad 5.1.2600.0".
''' </summary>
Public Class AppInfo
    Public Shared Function GetVersion(ByVal path As String) As String
        Try
            Dim info As FileVersionInfo = FileVersionInfo.GetVersionInfo(path)
            Return (info.FileDescription & " " & info.FileVersion).Trim
        Catch
            Return ""
        End Try
    End Function
End Class

''' <summary>
''' Size of a photo, then the camera model and the date taken from its EXIF data when present,
''' e.g. "640 x 480, Canon EOS 300D, 2005-07-14".
''' </summary>
Public Class ImageInfo
    Public Shared Function GetDetails(ByVal path As String) As String
        Try
            Using picture As System.Drawing.Image = System.Drawing.Image.FromFile(path)
                Dim text As String = picture.Width & " x " & picture.Height
                ' &H110 is the camera model and &H9003 the date taken, "yyyy:MM:dd HH:mm:ss".
                For Each id As Integer In New Integer() {&H110, &H9003}
                    If Array.IndexOf(picture.PropertyIdList, id) >= 0 Then
                        Dim value As String = System.Text.Encoding.ASCII.GetString(picture.GetPropertyItem(id).Value)
                        If value.IndexOf(Chr(0)) >= 0 Then
                            value = value.Substring(0, value.IndexOf(Chr(0)))
                        End If
                        If id = &H9003 And value.Length >= 10 Then
                            value = value.Substring(0, 10).Replace(":", "-")
                        End If
                        If value.Trim <> "" Then
                            text = text & ", " & value.Trim
                        End If
                    End If
                Next
                Return text
            End Using
        Catch
            Return ""
        End Try
    End Function
End Class
