''' <summary>
''' The e-mail search on a store that each test writes: folders picked in Advanced_Search,
''' Search.Start listing headers, contacts and mails, the mailbox index and opening a row.
''' </summary>
Public Class MailTests
    Implements IDisposable
    Private ReadOnly store As String = IO.Directory.CreateDirectory(IO.Path.GetTempPath() & IO.Path.GetRandomFileName()).FullName
    ' The index file is named after the folder, so each test has its own.
    Private ReadOnly inbox As String = "Inbox" & IO.Path.GetRandomFileName().Substring(0, 8)

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this constructor runs before every test.
    ''' OUTLOOK_STORE is set to the fresh store before any test calls Pick, and the dialog then
    ''' lists only this store's folders.
    ''' </summary>
    Public Sub New()
        CatalogFormat.BuildKey()
        modConfig.Load_Config()
        Environment.SetEnvironmentVariable("OUTLOOK_STORE", store)
        Put("Contacts/.contacts", "")
        Put("Contacts/anna.txt", "FullName: Anna Berg", "CompanyName: Budget Office", "Email1Address: anna@example.org")
        Put("Contacts/dave.txt", "FullName: Dave Stone", "Email1Address: dave@example.org")
        ' The three inbox mails have distinct dates. In the expected rows, Draft (10 March) comes
        ' before Budget meeting (1 March), so matches are listed newest first. Mail 2 never
        ' contains "budget".
        Mail("1", "2024-03-01 09:15:00", "Budget meeting", "Moved to Friday.")
        Mail("2", "2024-03-05 18:40:00", "Holiday photos", "From the lake.")
        Mail("3", "2024-03-10 11:00:00", "Draft", "The budget draft.")
        ' Sent is a third folder. The dialog therefore lists three items even when a test checks
        ' only two.
        Put("Sent/1.txt", "From: me@example.org", "Subject: Budget", "Date: 2024-03-02 08:00:00")
    End Sub

    <Fact>
    Public Sub PickedFoldersAreTheOnesSearched()
        ' Pick checks only the named items, and Selected_Folders keeps them in list order:
        ' Contacts first, then the inbox.
        Dim dialog As Advanced_Search = Pick("Contacts", inbox)
        Assert.Equal(3, dialog.CheckedListBox1.Items.Count)
        Assert.Equal(2, Search_Area.Selected_Folders.Count)
        Assert.Equal("Contacts", Search_Area.Selected_Folders(0).Name)
        Assert.Equal(inbox, Search_Area.Selected_Folders(1).Name)
    End Sub

    <Fact>
    Public Sub QueryListsMatchesUnderHeadersWithCounts()
        Pick("Contacts", inbox)
        ' Anna matches only through her CompanyName, and Draft only through its body, so both
        ' contact fields and mail bodies are searched. Each folder gets a header row with its
        ' count and a closing "19" row.
        Assert.Equal({"14 Contacts Found 1 results", "6 Anna Berg anna@example.org", "19", _
                      "13 " & inbox & " Found 2 results", "7 Draft", "7 Budget meeting", "19"}, Rows("budget"))
    End Sub

    <Fact>
    Public Sub LaterSearchReadsTheIndexAndAddsNewerMail()
        Pick(inbox)
        ' This first search writes the inbox's index. The search below relies on it.
        Rows("budget")
        ' Mail 4 is dated after every indexed mail. The expected rows put it first, ahead of the
        ' indexed ones.
        Mail("4", "2024-03-12 14:30:00", "Budget approved", "Approved.")
        ' Mail 1 is gone from the store: the second search can find it only in the index.
        IO.File.Delete(IO.Path.Combine(store, inbox & "/1.txt"))
        Assert.Equal({"13 " & inbox & " Found 3 results", "7 Budget approved", "7 Draft", "7 Budget meeting", "19"}, Rows("budget"))
        ' The index is keyed by folder name, "_" and EntryID. After the second search it counts
        ' the three mails.
        Assert.Equal(3, Search._get_item_count(inbox & "_" & Search_Area.Selected_Folders(0).EntryID))
    End Sub

    <Fact>
    Public Sub NoMatchShowsNoResultsFound()
        Pick("Contacts", inbox)
        ' With no match, each header reads "No Results Found" and the closing "19" row still
        ' follows it.
        Assert.Equal({"14 Contacts No Results Found", "19", "13 " & inbox & " No Results Found", "19"}, Rows("zebra"))
    End Sub

    <Fact>
    Public Sub OnlyMailAndContactFoldersGetRows()
        Put("Calendar/.calendar", "")
        Pick("Calendar", inbox)
        Assert.Equal({"13 " & inbox & " Found 2 results", "7 Draft", "7 Budget meeting", "19"}, Rows("budget"))
        ' Folder_Positions holds -1 for the Calendar, which got no rows, and 0 for the inbox,
        ' whose header is the first row.
        Assert.Equal({-1, 0}, Search_Area.Folder_Positions.Cast(Of Integer)())
    End Sub

    <Fact>
    Public Sub ContactsMatchTheSecondAddressAndPassOverDistributionLists()
        ' The distribution list has "Budget" in its name yet gets no row. Ella matches through
        ' Email2Address, but her row still shows Email1Address.
        Put("Contacts/budget-team.txt", "DLName: Budget team")
        Put("Contacts/ella.txt", "FullName: Ella Park", "Email1Address: ella@work.example", "Email2Address: ella@budget.example")
        Pick("Contacts")
        Assert.Equal({"14 Contacts Found 2 results", "6 Anna Berg anna@example.org", "6 Ella Park ella@work.example", "19"}, Rows("budget"))
    End Sub

    <Fact>
    Public Sub SameNamedFoldersOfTwoStoresKeepTheirOwnIndex()
        Put("Second/" & inbox & "/1.txt", "From: bo@example.org", "Subject: Budget report", "Date: 2024-03-20 10:00:00", "", "Figures.")
        Pick(inbox)
        Dim first As Object = Search_Area.Selected_Folders(0)
        ' The second store holds a folder with the inbox's name, and the index file is named after
        ' the folder. This test checks that the two folders' results stay apart.
        Environment.SetEnvironmentVariable("OUTLOOK_STORE", IO.Path.Combine(store, "Second"))
        Pick(inbox)
        ' The first store's folder is put back in front with position -1, so one search covers
        ' both folders.
        Search_Area.Selected_Folders.Insert(0, first)
        Search_Area.Folder_Positions.Add(-1)
        Dim expected() As String = {"13 " & inbox & " Found 2 results", "7 Draft", "7 Budget meeting", "19", "13 " & inbox & " Found 1 results", "7 Budget report", "19"}
        ' The second search reads both indexes.
        Assert.Equal(expected, Rows("budget"))
        ' The second search reads both indexes and must give the same rows as the first.
        Assert.Equal(expected, Rows("budget"))
    End Sub

    <Fact>
    Public Sub OpeningAMailRowShowsThatMail()
        Pick(inbox)
        Rows("meeting")
        ' Results(0) is the inbox header, so Results(1) is the Budget meeting row.
        Search._open(7, SearchData.Results(1))
        Dim window As Form = Nothing
        For Each f As Form In Application.OpenForms
            If f.Text = "Budget meeting" Then window = f
        Next
        Assert.EndsWith("Moved to Friday.", window.Controls(0).Text)
        ' The window is closed so it does not linger into the other tests.
        window.Close()
    End Sub

    <Fact>
    Public Sub DatesCompareFromTheYearDownAndEqualIsNotNewer()
        ' An upper bound of 13 gives 14 bytes for each date.
        Dim newer(13), older(13) As Byte
        Search._date_conversion(newer, #3/10/2024#)
        Search._date_conversion(older, #3/9/2024 11:59:59 PM#)
        Assert.Equal(New Byte() {2, 0, 2, 4, 0, 3, 1, 0, 0, 0, 0, 0, 0, 0}, newer)
        ' _compare_dates returns 1 only when the first date is strictly later. One second earlier
        ' or an equal date both give 0.
        Assert.Equal(1, Search._compare_dates(newer, older))
        Assert.Equal(0, Search._compare_dates(older, newer))
        Assert.Equal(0, Search._compare_dates(newer, newer))
    End Sub

    <Fact>
    Public Sub HeaderKeepsCountAndLastDate()
        ' The index file is written directly here, so the header writers are tested without a
        ' search. The calls run empty header, then count and date, then mailbox date.
        Dim file As New IO.FileStream(Index(), IO.FileMode.Create)
        Search._set_empty_header(file)
        Search._set_header(file, 1234, Now)
        Search._set_parent_mailbox_header(file, #3/12/2024 2:30:00 PM#)
        file.Close()
        Dim last(13) As Byte
        Search._get_last_item(last, inbox)
        Assert.Equal(1234, Search._get_item_count(inbox))
        ' The last date read back is the one given to _set_parent_mailbox_header, not the Now
        ' passed to _set_header.
        Assert.Equal(New Byte() {2, 0, 2, 4, 0, 3, 1, 2, 1, 4, 3, 0, 0, 0}, last)
    End Sub

    ''' <summary>Runs the search as the e-mail screen does; each row as "kind title detail".</summary>
    Private Function Rows(ByVal query As String) As String()
        ' Start returns while the search runs. The loop polls IsSearching every 50 ms for at most
        ' 10 seconds, and after that the results are read as they stand.
        Search.Start(query)
        Dim started As Date = Now
        Do While AppState.IsSearching And Now < started.AddSeconds(10)
            Threading.Thread.Sleep(50)
        Loop
        Dim list As New List(Of String)
        For Each r As SearchResult In SearchData.Results
            ' A mail's detail is its sender and date in the local format, so only its title is kept.
            list.Add((r.ItemType & " " & r.Title.Trim() & " " & If(r.ItemType = 19 Or r.ItemType = 7, "", r.Detail.Trim())).Trim())
        Next
        Return list.ToArray()
    End Function

    Private Function Pick(ByVal ParamArray names() As String) As Advanced_Search
        Dim dialog As New Advanced_Search
        dialog.Show()
        For i As Integer = 0 To dialog.CheckedListBox1.Items.Count - 1
            ' Every item is set, checked or not, by exact name, so nothing from the dialog's
            ' default state stays checked. Button1 then hands the choice to Search_Area.
            dialog.CheckedListBox1.SetItemChecked(i, Array.IndexOf(names, dialog.CheckedListBox1.Items(i)) >= 0)
        Next
        dialog.Button1.PerformClick()
        Return dialog
    End Function

    Private Sub Mail(ByVal name As String, ByVal received As String, ByVal subject As String, ByVal body As String)
        ' A mail file has header lines, a blank line, then the body.
        Put(inbox & "/" & name & ".txt", "From: anna@example.org", "Subject: " & subject, "Date: " & received, "", body)
    End Sub

    Private Sub Put(ByVal name As String, ByVal ParamArray lines() As String)
        ' The parent folders are created first, so nested names such as "Second/<inbox>/1.txt"
        ' work.
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(IO.Path.Combine(store, name)))
        IO.File.WriteAllLines(IO.Path.Combine(store, name), lines)
    End Sub

    Private Function Index() As String
        ' The index lives under the Personal folder, outside the store, so deleting the store does
        ' not remove it.
        Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "insight", "mailbox_" & inbox & ".dat")
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        IO.Directory.Delete(store, True)
        ' The prefix match also removes index files named with a suffix after the folder name,
        ' such as the EntryID-keyed one.
        For Each file As String In IO.Directory.GetFiles(IO.Path.GetDirectoryName(Index()), "mailbox_" & inbox & "*")
            IO.File.Delete(file)
        Next
    End Sub
End Class
