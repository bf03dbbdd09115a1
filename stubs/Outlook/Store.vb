' A stand-in for Outlook (a host program that is not rebuilt here): the session, its folders and
' their items, read from a store folder on disk. The store is the folder named by the environment
' variable OUTLOOK_STORE (default ~/OutlookStore); each subfolder is one MAPI folder, a folder that
' holds a file named .contacts is a contact folder, one with a file named .calendar a calendar, every
' other one a mail folder.

Public Enum OlItemType
    olMailItem = 0
    olAppointmentItem = 1
    olContactItem = 2
End Enum

Public Class Application
    Public Function GetNamespace(ByVal Type As String) As [NameSpace]
        Return New [NameSpace]
    End Function
End Class

Public Class [NameSpace]
    Private ReadOnly _store As String

    Public Sub New()
        _store = Environment.GetEnvironmentVariable("OUTLOOK_STORE")
        If String.IsNullOrEmpty(_store) Then
            _store = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "OutlookStore")
        End If
        _store = IO.Path.GetFullPath(_store).TrimEnd(IO.Path.DirectorySeparatorChar)
    End Sub

    ''' <summary>The top folder of each store: here the one store folder.</summary>
    Public ReadOnly Property Folders As List(Of MAPIFolder)
        Get
            Return New List(Of MAPIFolder) From {New MAPIFolder(_store, _store)}
        End Get
    End Property

    ''' <summary>EntryIDItem is the item's file name relative to the store, EntryIDStore the store folder.</summary>
    Public Function GetItemFromID(ByVal EntryIDItem As String, ByVal EntryIDStore As Object) As Object
        Return MAPIFolder.OpenItem(CStr(EntryIDStore), IO.Path.Combine(CStr(EntryIDStore), EntryIDItem))
    End Function
End Class

Public Class MAPIFolder
    Private ReadOnly _path As String

    Friend Sub New(ByVal path As String, ByVal store As String)
        _path = path
        StoreID = store
    End Sub

    Public ReadOnly Property StoreID As String

    ''' <summary>A hex string, as in Outlook: here a digest of the folder's path, so it differs between stores.</summary>
    Public ReadOnly Property EntryID As String
        Get
            Return BitConverter.ToString(Security.Cryptography.MD5.Create().ComputeHash(Text.Encoding.UTF8.GetBytes(_path))).Replace("-", "")
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Return IO.Path.GetFileName(_path)
        End Get
    End Property

    Public ReadOnly Property DefaultItemType As OlItemType
        Get
            Return KindOf(_path)
        End Get
    End Property

    Public ReadOnly Property Folders As List(Of MAPIFolder)
        Get
            Dim dirs As String() = IO.Directory.GetDirectories(_path)
            Array.Sort(dirs, StringComparer.Ordinal)
            Dim list As New List(Of MAPIFolder)
            For Each d As String In dirs
                list.Add(New MAPIFolder(d, StoreID))
            Next
            Return list
        End Get
    End Property

    ''' <summary>Each call reads the folder anew, as each call in Outlook gives a new collection.</summary>
    Public ReadOnly Property Items As Items
        Get
            Return New Items(_path, StoreID)
        End Get
    End Property

    Friend Shared Function KindOf(ByVal folder As String) As OlItemType
        If IO.File.Exists(IO.Path.Combine(folder, ".contacts")) Then Return OlItemType.olContactItem
        If IO.File.Exists(IO.Path.Combine(folder, ".calendar")) Then Return OlItemType.olAppointmentItem
        Return OlItemType.olMailItem
    End Function

    Friend Shared Function OpenItem(ByVal store As String, ByVal file As String) As Object
        Dim entryId As String = file.Substring(store.Length + 1)
        If KindOf(IO.Path.GetDirectoryName(file)) = OlItemType.olContactItem Then
            Dim fields As Dictionary(Of String, String) = ItemFile.Read(file, False, Nothing)
            If fields.ContainsKey("DLName") Then Return New DistListItem(fields)
            Return New ContactItem(file, entryId)
        End If
        Return New MailItem(file, entryId)
    End Function
End Class

''' <summary>
''' The items of one folder. Mails are in the order Outlook keeps them, received time ascending, so
''' Item(Count) is the newest; contacts are in file name order. Item is 1-based.
''' </summary>
Public Class Items
    Private ReadOnly _list As New List(Of Object)
    Private _next As Integer

    Friend Sub New(ByVal folder As String, ByVal store As String)
        Dim files As String() = IO.Directory.GetFiles(folder)
        Array.Sort(files, StringComparer.Ordinal)
        For Each f As String In files
            If Not IO.Path.GetFileName(f).StartsWith(".") Then _list.Add(MAPIFolder.OpenItem(store, f))
        Next
        If MAPIFolder.KindOf(folder) = OlItemType.olMailItem Then
            _list = System.Linq.Enumerable.ToList(System.Linq.Enumerable.OrderBy(_list, Function(m) CType(m, MailItem).ReceivedTime))
        End If
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return _list.Count
        End Get
    End Property

    Public Function Item(ByVal Index As Object) As Object
        Return _list(CInt(Index) - 1)
    End Function

    Public Function GetFirst() As Object
        _next = 0
        Return GetNext()
    End Function

    Public Function GetNext() As Object
        If _next >= _list.Count Then Return Nothing
        _next += 1
        Return _list(_next - 1)
    End Function
End Class
