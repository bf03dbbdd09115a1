' Runs a search over the selected Outlook folders on a background thread and fills the shared
' results list as it goes. For each mail or contact folder the list gets a header row, the
' matching items and a separator row. Start resets the shared state, stores the query and launches
' Run_Search. Run_Search sends each folder by its default item type to Search_Contacts or
' Search_Mails, then writes the match count into that folder's header. Mail folders go through an
' index file in the user's documents folder: items newer than the stored date are read from
' Outlook, older ones from the index, and the index is rebuilt through a temp file. Every added
' row is followed by raising CatalogSearch.iResultIndex.
Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' Shared state for one search at a time. Results rows are appended in order, and
''' CatalogSearch.iResultIndex is raised after every Add so it always holds the index of the last row.
''' </summary>
Public Class Search
    ''' <summary>
    ''' Matches in the current folder, reset per folder; Search_Mails puts this count into Status.
    ''' </summary>
    Private Shared _thread_matches As Integer
    Private Shared _search_query As String
    Private Shared _search_thread As Threading.Thread
    Public Shared Status As String
    Private Shared _item_list_1 As New System.Collections.ArrayList
    Private Shared _item_list_2 As New System.Collections.ArrayList
    Private Shared _item_list_3 As New System.Collections.ArrayList
    ''' <summary>
    ''' Results index of the header row of the folder being searched; Run_Search fills in that row's
    ''' detail once the folder is done.
    ''' </summary>
    Private Shared _header_index As Integer = 0
    ''' <summary>
    ''' Matches in the current folder, reset to 0 per folder; a 0 after the folder search selects
    ''' the "No Results Found" header text.
    ''' </summary>
    Private Shared _match_count As Integer = -1
    Private Shared _small_font As New Font("Lucida Console", 6.5, FontStyle.Regular)
    Private Shared _header_font As New Font("Arial", 7.75, FontStyle.Bold)
    Private Shared _measure_label As New Label

    Public Shared Sub Start(ByVal _query As String)
        ' Only one search runs at a time: a call made while IsSearching is set is ignored, and
        ' Run_Search clears the flag when it ends.
        If AppState.IsSearching Then Exit Sub
        AppState.IsSearching = True
        ' iResultIndex starts at -1, so the first added row gets index 0.
        CatalogSearch.iResultIndex = -1
        For _i As Integer = 0 To Search_Area.Folder_Positions.Count - 1
            Search_Area.Folder_Positions(_i) = -1
        Next
        SearchData.Results.Clear()
        _search_query = _query
        ' The search runs off the calling thread; it adds rows to SearchData.Results and sets
        ' Status and AppState.HasUpdates while it runs.
        _search_thread = New System.Threading.Thread(AddressOf Run_Search)
        _search_thread.Start()
    End Sub

    Public Shared Sub Run_Search()
        SearchData.Results.Clear()
        Status = "Initiating Search."
        ' The query is lowercased once here, and each item's search text is lowercased before it
        ' is matched.
        _search_query = _search_query.ToLower
        Dim z As Integer = 0
        For Each mb As Outlook.MAPIFolder In Search_Area.Selected_Folders
            _match_count = 0
            _thread_matches = 0
            Dim a As New SearchResult
            ' The folder name is padded with leading spaces to 208 pixels in the header font.
            a.Title = Pad_Left(mb.Name, 208, _header_font)
            _header_index = CatalogSearch.iResultIndex

            If mb.DefaultItemType = Outlook.OlItemType.olMailItem Then
                SearchData.Results.Add(a)
                CatalogSearch.iResultIndex += 1
                ' The header row is the one just added, so its index is the new iResultIndex.
                ' Search_Mails reads the same value again before it adds any row.
                _header_index = CatalogSearch.iResultIndex
                ' Header rows use type 13 for mail and 14 for contacts; _open acts only on types 6
                ' and 7, so clicking a header opens nothing.
                a.ItemType = 13
                Search_Mails(mb)
            ElseIf mb.DefaultItemType = Outlook.OlItemType.olContactItem Then
                SearchData.Results.Add(a)
                CatalogSearch.iResultIndex += 1
                _header_index = CatalogSearch.iResultIndex
                a.ItemType = 14
                Search_Contacts(mb)
            Else
                ' Any other folder, such as a calendar, is not searched and gets no rows.
                z += 1
                Continue For
            End If

            ' The header row is fetched back by its stored index to set its detail, then a type 19
            ' separator row closes the folder's block. With 3 matches the block is the header
            ' ("Found 3 results"), three item rows and the separator.
            If _match_count = 0 Then
                a = SearchData.Results(_header_index)
                a.Detail = Pad_Left(("No Results Found"), 219, _small_font)
                a = New SearchResult
                a.Title = "  "
                a.Detail = "__________________________________________"
                a.ItemType = 19
                SearchData.Results.Add(a)
                CatalogSearch.iResultIndex += 1
                AppState.HasUpdates = True
            Else
                a = SearchData.Results(_header_index)
                a.Detail = Pad_Left(("Found " & _match_count & " results"), 219, _small_font)
                a = New SearchResult
                a.Title = "  "
                a.Detail = "__________________________________________"
                a.ItemType = 19
                SearchData.Results.Add(a)
                CatalogSearch.iResultIndex += 1
                AppState.HasUpdates = True
            End If
            ' One entry per selected folder, in selection order. Folder_Positions must have at
            ' least as many slots as there are selected folders; slots not reached, and those of
            ' folders that are not searched, keep the -1 set by Start.
            Search_Area.Folder_Positions(z) = _header_index
            z += 1
        Next

        ' Clearing the flag here lets the next Start call run.
        Status = ""
        AppState.IsSearching = False
    End Sub

    ''' <summary>
    ''' Walks the folder with GetFirst and GetNext and adds a type 6 row for each contact whose
    ''' joined fields contain the query.
    ''' </summary>
    Public Shared Sub Search_Contacts(ByVal _mb As Outlook.MAPIFolder)
        Dim _items As Outlook.Items = _mb.Items
        Dim _c As Object = _items.GetFirst()

        Do While Not _c Is Nothing
            ' Only contacts are searched; a distribution list in the folder is passed over.
            If Not TypeOf _c Is Outlook.ContactItem Then
                _c = _items.GetNext()
                Continue Do
            End If
            ' The fields are joined with no separator after a leading space, so PatternFinder.Find
            ' searches one run-on string. _c is late bound, so each property is read by name at
            ' run time.
            Dim _fields As String = " "
            _fields += _c.FullName
            _fields += _c.CompanyName
            _fields += _c.JobTitle
            _fields += _c.Email1Address
            _fields += _c.Email2Address
            _fields += _c.Email3Address
            _fields += _c.WebPage
            _fields += _c.HomeAddress
            _fields += _c.BusinessAddress
            _fields += _c.NickName
            _fields += _c.HomeTelephoneNumber
            _fields += _c.BusinessTelephoneNumber
            If PatternFinder.Find(_fields, _search_query) <> -1 Then
                Dim _res As New SearchResult
                _res.Title = _c.FullName
                _res.Detail = _c.Email1Address
                ' The key joins the entry id and store id with "////"; _open splits it there to
                ' reopen the item.
                _res.Key = _c.EntryID & "////" & _mb.StoreID
                _res.ItemType = 6 ''In case, folder default item type is contact folder.
                _res.IsSelected = False
                SearchData.Results.Add(_res)
                CatalogSearch.iResultIndex += 1
                AppState.HasUpdates = True
                _match_count += 1
            End If
            _c = _items.GetNext()
        Loop
    End Sub

    ''' <summary>
    ''' Searches a mail folder in two passes: Outlook items newer than the index's stored date, then
    ''' the records already in the index. Both passes are copied into a temp index that replaces the
    ''' old one. An empty folder returns at once and leaves the index untouched.
    ''' </summary>
    Public Shared Sub Search_Mails(ByVal _mb As Outlook.MAPIFolder)
        Dim _stored_count As Object
        Dim _temp_date As String
        Dim _items As Outlook.Items = _mb.Items

        ''Find the total number of items in current folder
        Dim _total_item As Integer = _items.Count
        If _total_item = 0 Then
            Exit Sub
        End If

        ' Folders of two stores can share a name, so the index is named after the folder and its
        ' entry id. An index named after the folder alone, as kept before, goes to the first folder
        ' of that name that is searched.
        Dim _mailbox_name As String = _mb.Name & "_" & _mb.EntryID
        Dim _index As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\insight\mailbox_" & _mailbox_name & ".dat"
        Dim _old_index As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\insight\mailbox_" & _mb.Name & ".dat"
        ' A name-only index is taken over by this folder only when the folder has no index of its
        ' own yet.
        If IO.File.Exists(_old_index) And Not IO.File.Exists(_index) Then
            IO.File.Move(_old_index, _index)
        End If
        ''insight\mailbox_....dat existerar inte => skapa en tom fil....
        If Not IO.File.Exists(_index) Then
            Dim _fs As New IO.FileStream(_index, IO.FileMode.Create, IO.FileAccess.Write)
            _set_empty_header(_fs)
            _fs.Close()
        End If

        _stored_count = _get_item_count(_mailbox_name)
        Dim _last_item_in_mb As Byte() = New Byte(13) {}
        ' Reads the 14 stored date digits; the scan below stops at the first item whose date is
        ' not later than this.
        _get_last_item(_last_item_in_mb, _mailbox_name)
        ''Open the file stream 
        Dim _fp As New IO.FileStream(_index, IO.FileMode.Open, IO.FileAccess.Read)
        ' The new index is built in a separate file so the old one can be read while the new one
        ' is written.
        Dim _temp_fp As New IO.FileStream(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\insight\mailbox_" & _mailbox_name & "_temp.dat", IO.FileMode.Create, IO.FileAccess.ReadWrite)
        Try
            Dim _writer As CatalogWriter
            _set_empty_header(_temp_fp)
            _writer = New CatalogWriter(_temp_fp)
            ' Both streams skip the 20-byte header; the temp file's header is filled in after all
            ' records are written.
            _temp_fp.Seek(20, IO.SeekOrigin.Begin)
            _fp.Seek(20, IO.SeekOrigin.Begin)

            Dim _date_buffer As Byte() = New Byte(13) {}
            Status = "Scanning through the Mailbox for new Items."
            _header_index = CatalogSearch.iResultIndex
            AppState.HasUpdates = True
            ' Outlook item indexes are 1-based, and the scan runs from the highest index down to 1
            ' until it meets an item already stored.
            For _i As Integer = _total_item To 1 Step -1

                ''Read a value from OL to memory
                Try
                    ' _total_item - _i counts the items already passed, so the first item shows
                    ' 0/N.
                    Status = "Scanning new items in " & _mb.Name & ". " & _total_item - _i & "/" & _total_item
                    Dim _sender As String = _items.Item(_i).SenderEmailAddress
                    Dim _subject As String = _items.Item(_i).Subject
                    Dim _body As String = _items.Item(_i).Body
                    Dim _received_time As Date = _items.Item(_i).ReceivedTime

                    Dim _sender_date As String = _format(_sender, _received_time.ToShortDateString)
                    _date_conversion(_date_buffer, _received_time)

                    ''We have already added the item earlier.
                    ''So we terminate the search algorithm.
                    If _compare_dates(_date_buffer, _last_item_in_mb) = 0 Then
                        Exit For
                    End If

                    Dim _body_search As String = _body
                    ' Newlines become the literal text "\n\" so the body is written without line
                    ' breaks; stored bodies keep that form when read back.
                    If _body_search.Contains(Environment.NewLine) Then
                        _body_search = _body_search.Replace(Environment.NewLine, "\n\")
                    End If
                    ' Search text for a new item is the sender, subject, body and short date,
                    ' lowercased to match the lowercased query.
                    Dim _total_body As String = _sender & " " & _subject & " " & _body_search & _received_time.ToShortDateString()
                    _total_body = _total_body.ToLower()
                    ' Each item becomes six records in this order; the read-back loop below reads
                    ' them in the same order.
                    _writer.WriteLine(_sender_date)
                    _writer.WriteLine(_sender)
                    _writer.WriteLine(_subject)
                    _writer.WriteLine(_body_search)
                    _writer.WriteLine(_items.Item(_i).EntryID.ToString())
                    _writer.WriteLine(_mb.StoreID.ToString())

                    If PatternFinder.Find(_total_body, _search_query) <> -1 Then
                        Dim _res As New SearchResult
                        _res.Title = _subject
                        _res.Detail = _sender_date
                        _res.ItemType = 7
                        _res.Sender = _sender
                        _res.Key = _items.Item(_i).EntryID & "////" & _mb.StoreID
                        _res.IsSelected = False
                        SearchData.Results.Add(_res)
                        _thread_matches += 1

                        _temp_date = _received_time.ToShortDateString
                        CatalogSearch.iResultIndex += 1
                        AppState.HasUpdates = True
                        _match_count += 1
                    End If
                Catch
                    '' Decoding errors.
                End Try

            Next

            Dim test As New Stopwatch
            test.Start()

            Status = "Found " & _thread_matches & " results."
            ''Break the mailbox.dat, read it and then check if it matches the query.
            ''If matches then add it else just skip!!.
            _fp.Seek(20, IO.SeekOrigin.Begin)

            ' The old records are written after the new ones, so in the temp file the items added
            ' since the last search come first.
            Dim _old_reader As New CatalogReader(_fp)
            ' The loop runs while ReadNext returns False. Each pass takes one entry here and five
            ' more inside, the same six fields in the order they were written.
            Do While Not _old_reader.ReadNext()
                ''Extract the values from the file.
                Try
                    Dim _sender_date As String = _old_reader.CurrentEntry()
                    _old_reader.ReadNext()
                    Dim _sender As String = _old_reader.CurrentEntry()
                    _old_reader.ReadNext()
                    Dim _subject As String = _old_reader.CurrentEntry()
                    _old_reader.ReadNext()
                    Dim _body As String = _old_reader.CurrentEntry()
                    _old_reader.ReadNext()
                    Dim _entry_id As String = _old_reader.CurrentEntry()
                    _old_reader.ReadNext()
                    Dim _store_id As String = _old_reader.CurrentEntry()
                    _writer.WriteLine(_sender_date)
                    _writer.WriteLine(_sender)
                    _writer.WriteLine(_subject)
                    _writer.WriteLine(_body)
                    _writer.WriteLine(_entry_id)
                    _writer.WriteLine(_store_id)

                    ' Stored records are matched on sender, subject and body only; the date is not
                    ' part of this text.
                    Dim _temp_body_text As String = _sender & " " & _subject & " " & _body
                    _temp_body_text = _temp_body_text.ToLower()

                    If PatternFinder.Find(_temp_body_text, _search_query) > -1 Then
                        _match_count += 1
                        _thread_matches += 1
                        Dim _res As New SearchResult
                        _res.Title = _subject
                        _res.Detail = _sender_date
                        _res.Key = _entry_id & "////" & _store_id
                        _res.Sender = _sender
                        _res.IsSelected = False
                        _res.ItemType = 7
                        SearchData.Results.Add(_res)
                        CatalogSearch.iResultIndex += 1
                        Status = "Found " & _thread_matches & " results."
                        AppState.HasUpdates = True
                    End If
                Catch
                    ''Decoding error.
                    ''Just ignore this.

                End Try
            Loop

            ' The count written is the folder size taken at the start. Its 5-digit field keeps
            ' only the low five digits, so 123456 items are stored as 23456.
            Dim _first_search_date As Date = _items.Item(_items.Count).ReceivedTime
            _set_header(_temp_fp, _total_item, _first_search_date)
            ' The stored date is that of item _total_item, the first item the scan looked at; the
            ' next search stops at the first item not later than it.
            Dim _last_search_date As Date = _items.Item(_total_item).ReceivedTime
            _set_parent_mailbox_header(_temp_fp, _last_search_date)
        Finally
            ' Both streams are closed, also after a failure, before the old file is deleted and the
            ' temp file is renamed over it.
            _fp.Close()
            _temp_fp.Close()
        End Try

        ' Reached only when the Try block finishes; an exception leaves the old index in place and
        ' the temp file on disk.
        IO.File.Delete(_index)
        Dim file_info_obj As New System.IO.FileInfo(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\insight\mailbox_" & _mailbox_name & "_temp.dat")
        file_info_obj.MoveTo(_index)

    End Sub

    ''' <summary>
    ''' Adds leading spaces until one more would make the text wider than _width pixels in _font, so
    ''' the text ends near the right edge. Text that is already too wide gets a single leading
    ''' space.
    ''' </summary>
    Public Shared Function Pad_Left(ByVal _text As String, ByVal _width As Integer, ByVal _font As Font) As String
        _text = " " & _text
        Dim _i As Integer = -1
        Do While (TextRenderer.MeasureText(" " & _text, _font).Width <= _width)
            _text = " " & _text
        Loop
        Return _text
    End Function

    ''' <summary>
    ''' Builds the one-line detail: the sender, padding spaces, then the short date after five
    ''' spaces, fitted to 218 pixels in the small font. _i stays -1 only when the sender leaves no
    ''' room even for one space; such a sender is cut character by character and ends in "...".
    ''' </summary>
    Public Shared Function _format(ByVal _sender As String, ByVal _date As String) As String
        _date = "     " & _date
        Dim _i As Integer = -1
        Do While (TextRenderer.MeasureText(_sender & " " & _date, _small_font).Width <= 218)
            _sender += " "
            _i += 1
        Loop

        If _i < 0 Then
            Dim _temp_formated_str As String = ""
            _i = 0
            Do While (TextRenderer.MeasureText(_temp_formated_str & _sender.Chars(_i) & "..." & _date, _small_font).Width < 218)
                _temp_formated_str += _sender.Chars(_i)
                _i += 1
            Loop
            _sender = _temp_formated_str & "..."
        End If

        Return _sender & _date
    End Function


    ''' <summary>
    ''' Writes the 20-byte header of an empty index: zero count digits, zero date digits and 13 in
    ''' the last byte, which no other writer here changes.
    ''' </summary>
    Public Shared Sub _set_empty_header(ByRef _fp As IO.FileStream)
        Dim _array_header As Byte() = New Byte() {0, 0, 0, 0, 0, 0, 0, 0, _
                                                  0, 0, 0, 0, 0, 0, 0, 0, _
                                                  0, 0, 0, 13}
        _fp.Seek(0, IO.SeekOrigin.Begin)
        _fp.Write(_array_header, 0, 20)

    End Sub

    ''' <summary>
    ''' Compares two 14-digit dates digit by digit from the year down. It returns 1 only if _b1 is
    ''' later, and 0 if it is earlier or equal. When all digits match up to the minute, seconds 30
    ''' against 29 give 1, and 29 against 30 give 0.
    ''' </summary>
    Public Shared Function _compare_dates(ByRef _b1 As Byte(), ByRef _b2 As Byte()) As Object
        Dim _i As Integer
        For _i = 0 To 13
            If _b1(_i) > _b2(_i) Then

                Return 1
            ElseIf _b1(_i) < _b2(_i) Then
                Return 0
            End If
        Next

        Return 0
    End Function

    ''' <summary>
    ''' Writes the date digits to header bytes 5 to 18, where _get_last_item reads them.
    ''' </summary>
    Public Shared Sub _set_parent_mailbox_header(ByRef _fp As IO.FileStream, ByRef _date As DateTime)
        Dim _date_array As Byte() = New Byte(13) {}
        _date_conversion(_date_array, _date)
        _fp.Seek(5, IO.SeekOrigin.Begin)
        _fp.Write(_date_array, 0, 14)
    End Sub

    ''' <summary>
    ''' Stores a date as 14 bytes of one decimal digit each, in the order year, month, day, hour,
    ''' minute, second, each field filled from its last digit back. A time of 09:05:07 gives bytes 8
    ''' to 13 as 0,9,0,5,0,7.
    ''' </summary>
    Public Shared Sub _date_conversion(ByRef _dt As Byte(), ByVal _date As DateTime)
        Dim _d, _h, _mo, _mi, _y, _s As Integer
        _y = _date.Year
        _mo = _date.Month
        _d = _date.Day
        _h = _date.Hour
        _mi = _date.Minute
        _s = _date.Second

        Dim _i As Integer

        _i = 3
        While _i >= 0
            _dt(_i) = _y Mod 10
            _y = Math.Floor(_y / 10)
            _i = _i - 1
        End While

        _i = 5
        While _i >= 4
            _dt(_i) = _mo Mod 10
            _mo = Math.Floor(_mo / 10)
            _i = _i - 1
        End While

        _i = 7
        While _i >= 6
            _dt(_i) = _d Mod 10
            _d = Math.Floor(_d / 10)
            _i = _i - 1
        End While


        _i = 9
        While _i >= 8
            _dt(_i) = _h Mod 10
            _h = Math.Floor(_h / 10)
            _i = _i - 1
        End While

        _i = 11
        While _i >= 10
            _dt(_i) = _mi Mod 10
            _mi = Math.Floor(_mi / 10)
            _i = _i - 1
        End While


        _i = 13
        While _i >= 12
            _dt(_i) = _s Mod 10
            _s = Math.Floor(_s / 10)
            _i = _i - 1
        End While
    End Sub

    ''' <summary>
    ''' Reads header bytes 5 to 18 into _dt, which needs room for 14 bytes; the index file must
    ''' already exist.
    ''' </summary>
    Public Shared Sub _get_last_item(ByRef _dt As Byte(), ByVal _mailbox_name As String)
        ''Date is in the format yyyymmddhhmmss

        Dim _fp As New IO.FileStream(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\insight\mailbox_" & _mailbox_name & ".dat", IO.FileMode.Open, IO.FileAccess.Read)
        _fp.Seek(5, IO.SeekOrigin.Begin)
        _fp.Read(_dt, 0, 14)
        _fp.Close()
    End Sub

    ''' <summary>
    ''' Writes _total_item as five one-digit bytes at offset 0, filled from the last digit back:
    ''' 1234 becomes 0,1,2,3,4. Only these five bytes are written.
    ''' </summary>
    Public Shared Sub _set_header(ByRef _fp As IO.FileStream, ByVal _total_item As Integer, ByVal _date As DateTime)
        Dim _i As Integer = 4
        Dim _dt As Byte()
        _dt = New Byte() {0, 0, 0, 0, 0, _
                          0, 0, 0, 0, 0, _
                          0, 0, 0, 0, 0}

        Do While _i >= 0
            _dt(_i) = _total_item Mod 10
            _total_item = Math.Floor(_total_item / 10)
            _i = _i - 1
        Loop

        _fp.Seek(0, IO.SeekOrigin.Begin)
        _fp.Write(_dt, 0, 5)
    End Sub

    ''' <summary>
    ''' Splits at the first "____": returns the text after it and cuts _str down to the text before
    ''' it. Without the marker, Substring(0, -1) throws and the catch returns _str unchanged.
    ''' </summary>
    Public Shared Function _extract_body(ByRef _str As String) As String
        Try
            Dim _pos As Integer = _str.IndexOf("____")
            Dim _extracted_body As String = _str.Substring(_pos + 4)
            _str = _str.Substring(0, _pos)
            Return _extracted_body
        Catch
            Return _str
        End Try
    End Function

    ''' <summary>
    ''' Reads the five count digits at the start of the index and rebuilds the number with weights
    ''' from 10000 down to 1, so bytes 0,1,2,3,4 give 1234.
    ''' </summary>
    Public Shared Function _get_item_count(ByVal _mailbox_name As String) As Integer
        Dim _fp As New IO.FileStream(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\insight\mailbox_" & _mailbox_name & ".dat", IO.FileMode.Open, IO.FileAccess.Read)
        Dim _count_digits As Byte() = New Byte(4) {}
        _fp.Read(_count_digits, 0, 5)
        _fp.Close()
        Dim _num As Integer = 0
        Dim _pow As Integer = 10000
        Dim _i As Integer = 0
        Do While _i <= 4
            _num += _count_digits(_i) * _pow
            _pow = _pow / 10
            _i = _i + 1
        Loop
        Return _num
    End Function

    ''' <summary>
    ''' Splits the key at "////" into entry id and store id, then gets the item through a new
    ''' Outlook application's MAPI namespace and displays it. Type 7 opens as a mail item and type 6
    ''' as a contact; any other type opens nothing.
    ''' </summary>
    Public Shared Sub _open(ByVal file_type As Integer, ByRef _source As SearchResult)
        Dim _index As Short = _source.Key.IndexOf("////")
        Dim _entry_id As String = _source.Key.Substring(0, _index)
        Dim _store_id As String = _source.Key.Substring(_index + 4)
        Dim _outlook As New Outlook.Application
        Dim _source_namespace As Outlook.NameSpace = _outlook.GetNamespace("MAPI")

        If file_type = 7 Then
            Dim _m As Outlook.MailItem = _source_namespace.GetItemFromID(_entry_id, _store_id)
            _m.Display()
        ElseIf file_type = 6 Then
            Dim _c As Outlook.ContactItem = _source_namespace.GetItemFromID(_entry_id, _store_id)
            _c.Display()
            Exit Sub
        End If
    End Sub
End Class
