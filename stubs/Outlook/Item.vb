' A stand-in for Outlook's mail and contact items (Outlook is a host program that is not rebuilt
' here). A mail is a text file of header lines From:, Subject:, Date: (received time), a blank line,
' then the body; a contact is a text file of "Key: value" lines whose keys are the property names
' (FullName:, CompanyName:, Email1Address:, ...), a distribution list one with a DLName: line.
' Display opens a plain window with the item's fields, standing in for Outlook's item window.

Public Class MailItem
    Private ReadOnly _fields As Dictionary(Of String, String)

    Friend Sub New(ByVal file As String, ByVal id As String)
        Dim text As String = ""
        _fields = ItemFile.Read(file, True, text)
        Body = text
        EntryID = id
    End Sub

    Public ReadOnly Property EntryID As String
    Public ReadOnly Property Body As String

    Public ReadOnly Property SenderEmailAddress As String
        Get
            Return ItemFile.Value(_fields, "From")
        End Get
    End Property

    Public ReadOnly Property Subject As String
        Get
            Return ItemFile.Value(_fields, "Subject")
        End Get
    End Property

    Public ReadOnly Property ReceivedTime As Date
        Get
            Return Date.Parse(ItemFile.Value(_fields, "Date"), Globalization.CultureInfo.InvariantCulture)
        End Get
    End Property

    Public Sub Display()
        ItemFile.Show(Subject, _fields, Body)
    End Sub
End Class

Public Class ContactItem
    Private ReadOnly _fields As Dictionary(Of String, String)

    Friend Sub New(ByVal file As String, ByVal id As String)
        _fields = ItemFile.Read(file, False, Nothing)
        EntryID = id
        FullName = ItemFile.Value(_fields, "FullName")
        CompanyName = ItemFile.Value(_fields, "CompanyName")
        JobTitle = ItemFile.Value(_fields, "JobTitle")
        Email1Address = ItemFile.Value(_fields, "Email1Address")
        Email2Address = ItemFile.Value(_fields, "Email2Address")
        Email3Address = ItemFile.Value(_fields, "Email3Address")
        WebPage = ItemFile.Value(_fields, "WebPage")
        HomeAddress = ItemFile.Value(_fields, "HomeAddress")
        BusinessAddress = ItemFile.Value(_fields, "BusinessAddress")
        NickName = ItemFile.Value(_fields, "NickName")
        HomeTelephoneNumber = ItemFile.Value(_fields, "HomeTelephoneNumber")
        BusinessTelephoneNumber = ItemFile.Value(_fields, "BusinessTelephoneNumber")
    End Sub

    Public ReadOnly Property EntryID As String
    Public ReadOnly Property FullName As String
    Public ReadOnly Property CompanyName As String
    Public ReadOnly Property JobTitle As String
    Public ReadOnly Property Email1Address As String
    Public ReadOnly Property Email2Address As String
    Public ReadOnly Property Email3Address As String
    Public ReadOnly Property WebPage As String
    Public ReadOnly Property HomeAddress As String
    Public ReadOnly Property BusinessAddress As String
    Public ReadOnly Property NickName As String
    Public ReadOnly Property HomeTelephoneNumber As String
    Public ReadOnly Property BusinessTelephoneNumber As String

    Public Sub Display()
        ItemFile.Show(FullName, _fields, Nothing)
    End Sub
End Class

Public Class DistListItem
    Friend Sub New(ByVal fields As Dictionary(Of String, String))
        DLName = ItemFile.Value(fields, "DLName")
    End Sub

    Public ReadOnly Property DLName As String
End Class

Friend Module ItemFile
    ''' <summary>
    ''' Reads the "Key: value" lines, in file order. With wantsBody (a mail) they stop at the first
    ''' blank line and the rest of the file is returned in body.
    ''' </summary>
    Function Read(ByVal file As String, ByVal wantsBody As Boolean, ByRef body As String) As Dictionary(Of String, String)
        Dim lines As String() = IO.File.ReadAllLines(file)
        Dim fields As New Dictionary(Of String, String)
        Dim i As Integer = 0
        Do While i < lines.Length
            If lines(i).Trim() = "" Then
                If wantsBody Then Exit Do
            ElseIf lines(i).IndexOf(":") > 0 Then
                Dim at As Integer = lines(i).IndexOf(":")
                fields(lines(i).Substring(0, at).Trim()) = lines(i).Substring(at + 1).Trim()
            End If
            i += 1
        Loop
        If wantsBody Then
            Dim rest As New List(Of String)
            For j As Integer = i + 1 To lines.Length - 1
                rest.Add(lines(j))
            Next
            body = String.Join(Environment.NewLine, rest).TrimEnd()
        End If
        Return fields
    End Function

    Function Value(ByVal fields As Dictionary(Of String, String), ByVal key As String) As String
        If fields.ContainsKey(key) Then Return fields(key)
        Return ""
    End Function

    Sub Show(ByVal title As String, ByVal fields As Dictionary(Of String, String), ByVal body As String)
        Dim text As New Text.StringBuilder
        For Each f As KeyValuePair(Of String, String) In fields
            text.AppendLine(f.Key & ": " & f.Value)
        Next
        If body IsNot Nothing Then text.AppendLine().Append(body)
        Dim box As New System.Windows.Forms.TextBox
        box.Multiline = True
        box.ReadOnly = True
        box.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        box.Dock = System.Windows.Forms.DockStyle.Fill
        box.Text = text.ToString()
        Dim window As New System.Windows.Forms.Form
        window.Text = title
        ' A tool window: Mono draws its title bar itself, so the title shows without a window manager.
        window.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        window.ClientSize = New System.Drawing.Size(420, 300)
        window.Controls.Add(box)
        window.Show()
        box.Select(0, 0)
    End Sub
End Module
