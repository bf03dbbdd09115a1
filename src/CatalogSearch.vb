Option Strict Off
Option Explicit

Imports System.IO
Imports System.Text
Imports System.Threading

Friend Module CatalogSearch
    Public iSearchState As Integer
    Public iReserved1 As Integer
    Public iReserved2 As Integer
    Public iReserved3 As Integer
    Public sReserved1 As String
    Public iReserved4 As Integer
    Public iReserved5 As Integer
    Public sReserved2 As String
    Public sReserved3 As String
    Public sReserved4 As String
    Public sReserved5 As String
    Public iReserved6 As Integer
    Public iReserved7 As Integer

    Dim cReserved As Char

    Public sReserved6 As String
    Public sReserved7 As String
    Public htReserved As Hashtable
    Public iReserved8 As Integer
    Public swTimer As Stopwatch
    Public sReserved8 As String

    Dim iScan1 As Integer
    Dim iScan2 As Integer
    Dim iScan3 As Integer
    Dim iScan4 As Integer
    Dim sScan As String

    Public oReserved As Form1
    ''' <summary>
    ''' Shared by every search and by UpdateCatalogs: each opens it for one drive's catalog, reads
    ''' it through a CatalogReader and closes it before moving on. CloseCatalog releases whatever is
    ''' still open.
    ''' </summary>
    Dim CatalogStream As FileStream

    ''' <summary>
    ''' Index of the last row added to SearchData.Results, so -1 means no rows. Every added row,
    ''' spacer and "No Results Found" row raises it by one.
    ''' </summary>
    Public iResultIndex As Integer = -1
    ''' <summary>
    ''' Created over RunSearch when the module's fields are initialized; starting it runs one search
    ''' on its own thread.
    ''' </summary>
    Public SearchThread As New Threading.Thread(AddressOf RunSearch)
    Public htOptions As New Hashtable


    Public iCounterA As Integer = 0
    Public iCounterB As Integer = 0
    Public iCounterC As Integer = 0

    Dim iMaxCatalog As Integer = 9

    Dim iCatalogTotal As Integer = 0  'Total files in catalog
    Dim iCatalogRead As Integer = 0
    Dim iCatalogFound As Integer = 0
    Dim iDirectoryTotal As Integer = 0  'Total files in directory

    Dim cBuffer(1000) As Char

    ''' <summary>
    ''' Catalog paths are this folder, then the drive key, then a name from sCatalogFiles. For
    ''' example, key "C" and index 1 give ...\insight\C_media_catalog.dat. UpdateCatalogs also
    ''' writes temp.dat here.
    ''' </summary>
    Dim sCatalogPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\insight\"
    ''' <summary>
    ''' Eight names, indexes 0 to 7; the search and update loops below read indexes 0 to 6 only.
    ''' </summary>
    Dim sCatalogFiles(7) As String

    ''' <summary>
    ''' Must run before any search or update, since the loops build paths from these entries and an
    ''' unset entry is Nothing, which concatenates as an empty name.
    ''' </summary>
    Public Sub InitCatalogFiles()
        ' Index 0 rows get their own ItemType in the searches, index 1 is the only file
        ' SearchMediaCatalog reads, and at index 6 the "#" directory lines also become results
        ' named by their last path segment.
        sCatalogFiles(0) = "_application_catalog.dat"
        sCatalogFiles(1) = "_media_catalog.dat"
        sCatalogFiles(2) = "_omedia_catalog.dat"
        sCatalogFiles(3) = "_document_catalog.dat"
        sCatalogFiles(4) = "_image_catalog.dat"
        sCatalogFiles(5) = "_gen_catalog.dat"
        sCatalogFiles(6) = "_folder_catalog.dat"
        sCatalogFiles(7) = "_folder_catalog.dat"
    End Sub

    ''' <summary>
    ''' Body of SearchThread: AppState.IsSearching is True for the whole run, and the run always
    ''' ends with AppState.HasUpdates True and AppState.IsSearching False.
    ''' </summary>
    Public Sub RunSearch()
        AppState.IsSearching = True

        iResultIndex = -1

        ' A fresh table of seen directory-plus-name keys, so keys from an earlier search do not
        ' hide rows now.
        SearchData.SeenPaths = New Hashtable()
        SearchData.Results.Clear()

        ' Skipped while AppState.IsSuspended or AppState.IsUpdatingCatalogs is True; UpdateCatalogs keeps AppState.IsUpdatingCatalogs True while it rewrites
        ' catalog files, so a search does not read a file being replaced.
        If AppState.IsSuspended = False And AppState.IsUpdatingCatalogs = False Then
            ParseFilters()
            AppState.StopRequested = False
            ' Every search loop stops as soon as AppState.StopRequested becomes True, so it is cleared first.
            ' Exceptions from the search are swallowed so the flags below are still set when
            ' StartSearch fails.
            Try
                StartSearch()
            Catch e As Exception
            End Try
        End If

        ' Raised even when the search was skipped or threw, since Results was cleared above either
        ' way.
        AppState.HasUpdates = True
        AppState.IsSearching = False
    End Sub
#Region "Filter and Sort"
    ''' <summary>
    ''' Splits AppState.QueryText into AppState.QueryTokens and AppState.FilterText into AppState.FilterTokens at each " or ", lowercase with single spaces. "ab or
    ''' cd" gives "ab" and "cd". A trailing " or " adds no empty token, but text before a leading "
    ''' or " becomes an empty token.
    ''' </summary>
    Public Sub ParseFilters()
        Dim sFilter As String = AppState.QueryText

        Dim iStart As Integer = 0
        Dim iOrMode As Integer = 1
        Dim iPos As Integer

        ' Tokens are rebuilt on each call, so an empty AppState.QueryText leaves
        ' AppState.QueryTokens empty and the search then lists no names at all.
        AppState.QueryTokens.Clear()

        If AppState.QueryText.Length > 0 Then
            iStart = 0
            iOrMode = 0

            For iPos = 0 To sFilter.Length - 1
                If sFilter(iPos) = " " Then
                    ' Requiring at least four characters from iPos keeps iPos + 3 inside the
                    ' string; "ab or " (length 6) still splits at 2, as 6 - 2 = 4. Only a
                    ' lowercase " or " splits, so " OR " stays inside a token.
                    If (sFilter.Length - iPos) >= 4 Then
                        If ((sFilter(iPos + 1) = "o") = True And (sFilter(iPos + 2) = "r") = True And (sFilter(iPos + 3) = " ") = True) Then
                            Dim tOrToken As New AppState.SearchToken
                            tOrToken.Text = sFilter.Substring(iStart, iPos - iStart)
                            ' Only the last name token gets â = True; tokens before an " or " get
                            ' False. Every token in AppState.FilterTokens gets True.
                            tOrToken.â = False
                            AppState.QueryTokens.Add(tOrToken)

                            iStart = iPos + 4
                            iOrMode = 1
                            ' Next then raises iPos to iStart, the first character after the
                            ' separator. For "ab or cd", the space at 2 makes iStart 6 and iPos 5,
                            ' and scanning resumes at "c".
                            iPos = iStart - 1

                        End If
                    End If
                End If
            Next

            ' Whatever follows the last separator, or the whole text when there is none, becomes
            ' the final token.
            If sFilter.Length - iStart >= 1 Then
                Dim sRest As String = sFilter.Substring(iStart, sFilter.Length - iStart)
                If sRest.Length > 0 Then
                    Dim tLastToken As New AppState.SearchToken
                    tLastToken.Text = sRest
                    tLastToken.â = True
                    AppState.QueryTokens.Add(tLastToken)
                End If
            End If

        End If

        ' The filter text goes through the same scan; a leading "@" or "-" stays on its token, and
        ' MatchesFilter acts on it.
        sFilter = AppState.FilterText
        AppState.FilterTokens.Clear()
        If AppState.FilterText.Length > 0 Then
            iStart = 0
            iOrMode = 1
            For iPos = 0 To sFilter.Length - 1
                If sFilter(iPos) = " " Then
                    If (sFilter.Length - iPos) >= 4 Then
                        If ((sFilter(iPos + 1) = "o") = True And (sFilter(iPos + 2) = "r") = True And (sFilter(iPos + 3) = " ") = True) Then
                            Dim tOrToken As New AppState.SearchToken
                            tOrToken.Text = sFilter.Substring(iStart, iPos - iStart)
                            tOrToken.â = True
                            AppState.FilterTokens.Add(tOrToken)

                            iStart = iPos + 4
                            iOrMode = 1
                            iPos = iStart - 1
                        End If
                    End If
                End If
            Next

            If sFilter.Length - iStart >= 1 Then
                Dim sRest As String = sFilter.Substring(iStart, sFilter.Length - iStart)
                If sRest.Length > 0 Then
                    Dim tLastToken As New AppState.SearchToken
                    tLastToken.Text = sRest
                    tLastToken.â = True
                    AppState.FilterTokens.Add(tLastToken)
                End If
            End If
        End If

    End Sub

    Public Sub StartSearch()
        iSearchState = 1

        ' These lists are emptied here too, so StartSearch also begins from empty lists when
        ' called without RunSearch.
        SearchData.NoResultRows.Clear()

        iResultIndex = -1
        SearchData.Results.Clear()
        SearchData.ó.Clear()

        ' AppState.Mode picks the scope: 0 runs the overview, 1 to 7 one catalog, 10 the media catalog; 8, 9
        ' and values above 10 list nothing.
        If AppState.Mode = 0 And Not AppState.StopRequested Then
            SearchOverview()
        ElseIf AppState.Mode < 8 And Not AppState.StopRequested Then
            SearchCatalog(AppState.Mode)
        ElseIf (AppState.Mode = 10) And Not AppState.StopRequested Then
            SearchMediaCatalog()
        End If
    End Sub
#End Region

#Region "Catalog Startup"
    ''' <summary>
    ''' Reads only sCatalogFiles(1) on every drive key and lists an entry only when its file still
    ''' exists. Result.Key is always "0" because iCurrID never changes.
    ''' </summary>
    Public Sub SearchMediaCatalog()
        Dim iIndex As Integer = 1
        Dim pItem As DictionaryEntry

        Dim x As Integer
        Dim iCurrID As Integer
        Dim iParentID As Integer
        Dim iTries As Integer

        Dim sbTmp As New Text.StringBuilder
        Dim sCurrDir As String = ""

        Dim reader As CatalogReader

        iCurrID = 0
        x = 0
        iParentID = -1

        iResultIndex = -1
        AppState.HasUpdates = True

        Dim Result As New SearchResult

        AppState.HasUpdates = True

        ' No drive-root check is made here, so every key in SearchData.Drives goes to the open
        ' loop.
        For Each pItem In SearchData.Drives
            iTries = 0
            ' Opening is tried up to 250 times. FileNotFoundException skips this drive at once,
            ' any other exception counts one try, and the 250th failure skips the drive. Continue
            ' For inside the Try moves straight to the next drive.
            While iTries < 250
                Try
                    CatalogStream = New FileStream(sCatalogPath & pItem.Key & sCatalogFiles(iIndex), FileMode.Open)
                    Exit While
                Catch e As FileNotFoundException
                    iTries = 250
                    Continue For
                Catch e As Exception
                    iTries = iTries + 1
                    If iTries = 250 Then Continue For
                End Try
            End While

            reader = New CatalogReader(CatalogStream)
            iCurrID = 0

            ' The loop runs while ReadNext returns False. And evaluates both sides, so ReadNext is
            ' still called once when a stop is already requested.
            While Not reader.ReadNext() And Not AppState.StopRequested
                sbTmp.Length = 0
                sbTmp.Append(reader.CurrentEntry())

                ' A "#" line names the directory for the entries after it, and paths are joined by
                ' plain concatenation. After "#C:\Music\", entry "a.mp3::x" is checked at
                ' C:\Music\a.mp3, so the directory text must end in a separator for that check to
                ' find the file.
                If sbTmp(0) = "#" Then
                    sCurrDir = sbTmp.ToString(1, sbTmp.Length - 1)
                ElseIf MatchesName(sbTmp) = 1 And MatchesFilter(sbTmp, sCurrDir) = 1 Then
                    x = x + 1

                    Result = New SearchResult()

                    SplitEntry(sbTmp.ToString, Result.Title, Result.Detail)

                    Result.Key = CStr(iCurrID)
                    Result.Folder = sCurrDir
                    Result.ItemType = 1

                    ' SearchData.SeenPaths is cleared after each catalog file, so duplicates of directory plus name
                    ' are dropped only within one drive's catalog.
                    If SearchData.SeenPaths.Contains(Result.Folder & Result.Title) = False Then
                        If File.Exists(Result.Folder & Result.Title) = True Then

                            SearchData.SeenPaths.Add(Result.Folder & Result.Title, 0)

                            If iIndex = 0 Then
                                Result.ItemType = 0
                                If Result.Detail.Length = 0 Then Result.Detail = Result.Folder
                            End If

                            ' Rows from this search are the only ones this module marks IsSelected
                            ' True; the other searches set False.
                            Result.IsSelected = True
                            SearchData.Results.Add(Result)
                            iResultIndex = iResultIndex + 1
                            AppState.HasUpdates = True
                        End If
                    End If
                End If
            End While

            SearchData.SeenPaths.Clear()
            reader = Nothing
            CatalogStream.Close()

            If AppState.StopRequested = True Then Exit For
        Next

        ' Not called after a stopped search, even when rows were already listed.
        If Not AppState.StopRequested And iResultIndex > -1 Then
            MusicPlayer.ShowTrackInfo(AppState.MainForm.frm_preview, 0)
        End If

    End Sub

    ''' <summary>
    ''' Lists matches from one catalog over all present drives, then adds a "No Results Found" row
    ''' when nothing matched. y counts matches, including duplicates that are not added, so a
    ''' catalog whose only matches are duplicates still gets no such row.
    ''' </summary>
    Public Sub SearchCatalog(ByVal iIndex As Integer)
        Dim x As Integer

        ' AppState.Mode counts from 1 and sCatalogFiles from 0, so AppState.Mode 7 reads index 6, the folder catalog.
        iIndex = iIndex - 1

        Dim pItem As DictionaryEntry
        Dim iTries As Integer

        Dim sbTmp As New Text.StringBuilder
        Dim sCurrDir As String = ""

        Dim y As Integer
        Dim z As Integer

        Dim reader As CatalogReader

        x = 0
        y = 0
        z = -1

        Dim Result As New SearchResult
        AppState.HasUpdates = True

        ' Index 2 continues the pass started at index 1 (see the end of this method): iResultIndex
        ' is not reset and y starts at iResultIndex + 1. For example, 4 media rows give
        ' iResultIndex 3 and y 4, so no "No Results Found" row follows even if index 2 matches
        ' nothing.
        If Not iIndex = 2 Then
            y = 0
            iResultIndex = -1
        Else
            y = iResultIndex + 1
        End If

        ShowResultBar(iIndex)

        For Each pItem In SearchData.Drives
            iTries = 0

            ' Skips a key whose root, for example "C:\" for key "C", does not exist, before any
            ' open attempt.
            If Not (Directory.Exists(pItem.Key & Path.VolumeSeparatorChar & Path.DirectorySeparatorChar)) Then Continue For

            While iTries < 250
                Try
                    CatalogStream = New FileStream(sCatalogPath & pItem.Key & sCatalogFiles(iIndex), FileMode.Open)
                    Exit While
                Catch e As FileNotFoundException
                    iTries = 250
                    Continue For
                Catch e As Exception
                    iTries = iTries + 1
                    If iTries = 250 Then Continue For
                End Try
            End While

            reader = New CatalogReader(CatalogStream)

            x = 0

            While Not reader.ReadNext() And Not AppState.StopRequested
                sbTmp.Length = 0
                sbTmp.Append(reader.CurrentEntry())

                If sbTmp(0) = "#" Then
                    sCurrDir = sbTmp.ToString(1, sbTmp.Length - 1)
                    ' In the folder catalog a "#" line such as "#C:\Docs\Work" also becomes a row.
                    ' LastIndexOf finds the separator at 7, so the title is "Work" and Folder is
                    ' the full path.
                    If iIndex = 6 Then
                        'Use the folder's own name as the entry
                        Dim iPos As Integer = sCurrDir.LastIndexOf(Path.DirectorySeparatorChar)
                        If iPos <> -1 Then
                            sbTmp.Length = 0
                            sbTmp.Append(sCurrDir.Substring((iPos + 1)))

                            ' These rows are added without a Directory.Exists check, which
                            ' SearchOverview makes for the same rows.
                            If MatchesName(sbTmp) = 1 And MatchesFilter(sbTmp, sCurrDir) = 1 Then

                                y = y + 1

                                Result = New SearchResult()

                                Result.Key = ""
                                Result.Folder = sCurrDir
                                Result.ItemType = 5
                                Result.Title = sbTmp.ToString

                                Result.IsSelected = False

                                SearchData.Results.Add(Result)
                                iResultIndex = iResultIndex + 1

                            End If
                        End If
                    End If

                ElseIf sbTmp(0) = "!" Then 'Shortcut or some command

                Else
                    ' File entries here are listed without a File.Exists check; SearchMediaCatalog
                    ' and SearchOverview check each file before adding it.
                    If MatchesName(sbTmp) = 1 And MatchesFilter(sbTmp, sCurrDir) = 1 Then
                        y = y + 1

                        Result = New SearchResult()

                        SplitEntry(sbTmp.ToString, Result.Title, Result.Detail)


                        Result.Key = ""
                        Result.Folder = sCurrDir
                        Result.ItemType = 1

                        If SearchData.SeenPaths.Contains(Result.Folder & Result.Title) = False Then

                            SearchData.SeenPaths.Add(Result.Folder & Result.Title, 0)

                            ' Application catalog rows (index 0) get ItemType 0 instead of 1, and
                            ' show their folder as Detail when Detail is empty.
                            If iIndex = 0 Then
                                Result.ItemType = 0
                                If Result.Detail.Length = 0 Then Result.Detail = Result.Folder
                            End If
                            Result.IsSelected = False
                            SearchData.Results.Add(Result)
                            iResultIndex = iResultIndex + 1
                            AppState.HasUpdates = True
                        End If
                    End If
                End If
                x = reader.BytesConsumed()
            End While

            SearchData.SeenPaths.Clear()
            reader = Nothing
            CatalogStream.Close()

            If AppState.StopRequested = True Then
                Exit For
            End If
        Next

        ' Index 1 adds no "No Results Found" row itself, because the index 2 pass below follows
        ' and decides. Every such row also goes into SearchData.NoResultRows, which StartSearch
        ' clears.
        If Not iIndex = 1 Then
            If y = 0 Then
                Result = New SearchResult
                Result.Title = "No Results Found"
                Result.Folder = ""
                Result.ItemType = 19
                Result.Detail = ""
                SearchData.Results.Add(Result)
                SearchData.NoResultRows.Add(Result)
                iResultIndex = iResultIndex + 1
                AppState.HasUpdates = True
            End If
        End If

        ' Media mode chains the second media catalog: SearchCatalog(3) subtracts 1 and reads index
        ' 2, continuing the count as set up at the top.
        If iIndex = 1 Then
            SearchCatalog(3)
        End If

    End Sub

    ''' <summary>
    ''' Builds the overview: categories 0 to 6 in order, each under its own bar, with at most two
    ''' rows per section, padded with "No Results Found" and spacer rows. Categories 1 and 2 form
    ''' one section, since y is not reset for category 2 and category 1 gets no padding. For
    ''' example, one match in each fills that section, while none in either gives one "No Results
    ''' Found" row and one spacer after category 2.
    ''' </summary>
    Public Sub SearchOverview()
        Dim pItem As DictionaryEntry

        Dim x As Integer
        Dim y As Integer
        Dim iParentID As Integer
        Dim iTries As Integer

        Dim sbTmp As New Text.StringBuilder
        Dim sCurrDir As String = ""

        Dim Current As SearchResult
        Dim reader As CatalogReader

        x = 0
        y = 0
        iParentID = -1


        iResultIndex = -1

        Dim i As Integer

        AppState.HasUpdates = True

        For i = 0 To 6
            Current = New SearchResult
            AppState.HasUpdates = True

            If Not i = 2 Then y = 0

            ShowResultBar(i)

            For Each pItem In SearchData.Drives
                If Not (Directory.Exists(pItem.Key & Path.VolumeSeparatorChar & Path.DirectorySeparatorChar)) Then
                    Continue For
                End If

                iTries = 0
                While iTries < 250
                    Try
                        CatalogStream = New FileStream(sCatalogPath & pItem.Key & sCatalogFiles(i), FileMode.Open)
                        Exit While
                    Catch e As FileNotFoundException
                        iTries = 250
                        Continue For
                    Catch e As Exception
                        iTries = iTries + 1
                        If iTries = 250 Then Continue For
                    End Try
                End While

                reader = New CatalogReader(CatalogStream)

                x = CInt(CatalogStream.Position)

                While Not reader.ReadNext() And Not AppState.StopRequested
                    ' Checked after each ReadNext: once the section holds two rows, the stream is
                    ' closed and Exit For leaves the drive loop, so later drives are not read for
                    ' this category.
                    If y = 2 Then
                        CatalogStream.Close()
                        Exit For
                    End If

                    sbTmp.Length = 0
                    sbTmp.Append(reader.CurrentEntry())

                    If sbTmp(0) = "#" Then
                        sCurrDir = sbTmp.ToString(1, sbTmp.Length - 1)
                        If i = 6 Then
                            'Use the folder's own name as the entry
                            Dim iPos As Integer = sCurrDir.LastIndexOf(Path.DirectorySeparatorChar)
                            If iPos <> -1 Then
                                sbTmp.Length = 0
                                sbTmp.Append(sCurrDir.Substring((iPos + 1)))

                                If (MatchesName(sbTmp) = 1 And MatchesFilter(sbTmp, sCurrDir) = 1) Then
                                    ' Folder rows are listed only if the directory still exists;
                                    ' they are not entered in SearchData.SeenPaths.
                                    If Directory.Exists(sCurrDir) Then
                                        Current = New SearchResult()

                                        Current.Key = ""
                                        Current.Folder = sCurrDir
                                        Current.ItemType = 5
                                        Current.Title = sbTmp.ToString

                                        Current.IsSelected = False

                                        SearchData.Results.Add(Current)

                                        iResultIndex = iResultIndex + 1
                                        y = y + 1
                                    End If
                                End If
                            End If
                        End If

                    ElseIf sbTmp(0) = "!" Then 'Shortcut or some command

                    Else
                        If MatchesName(sbTmp) = 1 Then
                            If MatchesFilter(sbTmp, sCurrDir) = 1 Then
                                Current = New SearchResult()

                                SplitEntry(sbTmp.ToString, Current.Title, Current.Detail)

                                ' The file must still exist before the duplicate check runs, so a
                                ' missing file is neither listed nor recorded.
                                If File.Exists(sCurrDir & Current.Title) Then

                                    Current.Key = ""
                                    Current.Folder = sCurrDir
                                    ' Overview rows use ItemType 4, and 3 for category 0, where
                                    ' SearchCatalog uses 1 and 0.
                                    Current.ItemType = 4

                                    If SearchData.SeenPaths.Contains(Current.Folder & Current.Title) = False Then
                                        SearchData.SeenPaths.Add(Current.Folder & Current.Title, 0)

                                        If i = 0 Then
                                            Current.ItemType = 3
                                            If Current.Detail.Length = 0 Then Current.Detail = Current.Folder
                                        End If

                                        Current.IsSelected = False
                                        SearchData.Results.Add(Current)
                                        iResultIndex = iResultIndex + 1
                                        y = y + 1

                                        AppState.HasUpdates = True
                                    End If
                                End If
                            End If
                        End If
                    End If

                    x = reader.BytesConsumed()
                End While

                SearchData.SeenPaths.Clear()
                reader = Nothing
                CatalogStream.Close()

                If AppState.StopRequested = True Then Exit For
            Next

            ' y counts real rows and spacers but not the "No Results Found" row, so with none
            ' found, that row plus AddSpacer take the section to two rows; with one found, a
            ' single spacer does.
            If Not i = 1 Then
                If y = 0 Then
                    Current = New SearchResult
                    Current.Title = "No Results Found"
                    Current.Folder = ""
                    Current.ItemType = 19
                    Current.Detail = ""
                    SearchData.Results.Add(Current)
                    SearchData.NoResultRows.Add(Current)

                    iResultIndex = iResultIndex + 1
                    AppState.HasUpdates = True

                    AddSpacer(y)

                ElseIf y = 1 Then
                    AddSpacer(y)

                End If



            End If

            If AppState.StopRequested = True Then Exit For
        Next

    End Sub

    ''' <summary>
    ''' Splits "name::extra" at the position PatternFinder.Find returns for "::", e.g. "a.exe::b" gives "a.exe"
    ''' and "b". When it returns -1, sName and sExtra keep the values they came in with. PatternFinder.Find is
    ''' handed a copy, as it lowers the text it is given, so the name keeps its case.
    ''' </summary>
    Public Sub SplitEntry(ByRef sEntry As String, ByRef sName As String, ByRef sExtra As String)
        Dim x As Short

        x = PatternFinder.Find((sEntry), "::")

        ' x is where "::" starts, so x + 2 skips both colons: for "a.exe::b", x is 5, Substring(0,
        ' 5) is "a.exe" and Substring(7) is "b".
        If Not x = -1 Then
            sName = sEntry.Substring(0, x)
            sExtra = sEntry.Substring(x + 2)
        End If

    End Sub

    ''' <summary>
    ''' Adds an empty row with ItemType 19 and raises both iResultIndex and the caller's count through
    ''' ByRef.
    ''' </summary>
    Public Sub AddSpacer(ByRef iCount As Integer)
        Dim Current As New SearchResult
        Current.Title = ""
        Current.Folder = ""
        Current.ItemType = 19
        Current.Detail = ""
        SearchData.Results.Add(Current)
        iResultIndex = iResultIndex + 1
        iCount = iCount + 1
    End Sub

    Public Sub ShowResultBar(ByVal iIndex As Integer)
        Dim ptLocation As Point
        Dim tEntry As New SearchResult

        ' In overview mode, bars step down 84 pixels from 70. From index 3 on, the step count is
        ' iIndex - 1, so index 2 and index 3 both land at 238 and index 6 at 490. Other modes
        ' always use 70.
        If AppState.Mode = 0 Then
            If iIndex > 2 Then
                ptLocation = New Point(0, 70 + (84 * (iIndex - 1)))
            Else
                ptLocation = New Point(0, 70 + (84 * iIndex))
            End If
        Else
            ptLocation = New Point(0, 70)
        End If

        'The first results app bar
        ResultsScreen.ShowCategoryBar(iIndex, ptLocation)
    End Sub

    ''' <summary>
    ''' Returns 1 when any token in AppState.QueryTokens matches, otherwise -1; with no tokens nothing matches. A
    ''' one-character token is compared only with the first character of the name, ignoring case.
    ''' </summary>
    Public Function MatchesName(ByRef sbName As StringBuilder) As Integer
        Dim tToken As AppState.SearchToken

        For Each tToken In AppState.QueryTokens

            If tToken.Text.Length = 1 Then
                ' String.Compare with True ignores case, so token "a" accepts "Apple" and "apple"
                ' but not "banana", whose first character is "b".
                If String.Compare(sbName(0), tToken.Text(0), True) = 0 Then
                    Return 1
                End If
            Else
                ' Longer tokens match anywhere: any position PatternFinder.Find returns other than
                ' -1 accepts the name.
                If Not (PatternFinder.Find(sbName.ToString, tToken.Text) = -1) Then Return 1
            End If
        Next


        Return -1
    End Function

    ''' <summary>
    ''' Returns 1 to accept, 0 when a "-" token excludes the name and -1 when no token matches;
    ''' callers accept only 1. An empty AppState.FilterTokens accepts everything.
    ''' </summary>
    Public Function MatchesFilter(ByRef sbName As StringBuilder, ByRef sDir As String) As Integer

        Dim tToken As AppState.SearchToken

        If AppState.FilterTokens.Count > 0 Then
            For Each tToken In AppState.FilterTokens
                ' Tokens are tried in order and the first decisive one returns. "@c" compares the
                ' directory's first character, so it accepts "C:\Docs\", while longer "@" tokens
                ' search the directory text. A bare "@" or "-" falls through to the one-character
                ' branch below.
                If (tToken.Text(0) = "@") = True And (tToken.Text.Length > 1) Then
                    If tToken.Text.Length = 2 Then
                        If String.Compare(sDir(0), tToken.Text(1), True) = 0 Then Return 1
                    Else
                        ' A copy, so that the caller's directory keeps its case.
                        If Not (PatternFinder.Find((sDir), tToken.Text.Substring(1)) = -1) Then Return 1
                    End If
                ElseIf (tToken.Text(0) = "-") = True And (tToken.Text.Length > 1) Then
                    If tToken.Text.Length = 2 Then
                        If String.Compare(sbName(0), tToken.Text(1), True) = 0 Then Return 0


                    Else

                        If Not (PatternFinder.Find(sbName.ToString, tToken.Text.Substring(1)) = -1) Then Return 0
                    End If
                    ' A "-" token decides alone: a name it does not exclude is accepted here, so
                    ' tokens after it are never tried. With "-a or b", "apple" gives 0 and
                    ' "cherry" gives 1 without checking "b".
                    Return 1
                ElseIf (tToken.Text.Length = 1) Then
                    If String.Compare(sbName(0), tToken.Text(0), True) = 0 Then
                        Return 1
                    End If
                Else
                    If Not (PatternFinder.Find(sbName.ToString, tToken.Text) = -1) Then Return 1
                End If
            Next

            ' Reached only when no "@" or plain token matched and the list held no "-" token,
            ' since a "-" token always returns.
            Return -1

        Else
            Return 1
        End If
    End Function
#End Region
    ''' <summary>
    ''' Closes and drops the shared stream. The Nothing check lets it run more than once, and
    ''' UpdateCatalogs calls it on every exit, so a catalog left open by an exception is released.
    ''' </summary>
    Public Sub CloseCatalog()
        If IsNothing(CatalogStream) = False Then
            CatalogStream.Close()
            CatalogStream = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Rewrites catalogs 0 to 6 on every present drive, keeping "#" lines and entries whose file
    ''' still exists. It copies through temp.dat in the catalog folder, which then replaces the
    ''' original. It does nothing while another update runs or AppState.IsSuspended is True, waits
    ''' for AppState.IndexerPaused first, and shows progress in the search box, restoring the box's
    ''' text and enabled state at the end.
    ''' </summary>
    Public Sub UpdateCatalogs()
        Dim sw As New Stopwatch()

        Dim x As String
        Dim y As String

        Dim pItem As DictionaryEntry


        Dim sbTmp As New Text.StringBuilder
        Dim sCurrDir As String = ""

        Dim FilesTotal As Integer
        Dim FilesProcessed As Integer

        Dim iIndex As Integer = 0
        Dim iTries As Integer

        Dim tempFile As FileInfo
        Dim tempStream As FileStream

        Dim reader As CatalogReader

        Dim tempWriter As CatalogWriter

        Dim OldStatus As String
        Dim OldEnable As Boolean

        If AppState.IsUpdatingCatalogs = False And AppState.IsSuspended = False Then
            AppState.IsUpdatingCatalogs = True

            ' Runs on its own thread; its changes to the bar are handed to the bar's thread, which
            ' Windows does by itself and Mono does not.
            AppState.MainForm.Invoke(New MethodInvoker(Sub()
                                              OldStatus = AppState.MainForm.frm_search.TextBox1.Text
                                              OldEnable = AppState.MainForm.frm_search.TextBox1.Enabled

                                              AppState.MainForm.ShowMain()
                                              BarView.ShowSearchView(AppState.MainForm.frm_search)
                                              AppState.MainForm.frm_search.TextBox1.Enabled = False
                                              AppState.MainForm.frm_search.TextBox1.Text = " Updating :  0%"
                                          End Sub))

            Try
                ' Spins, yielding with Sleep(0), until AppState.IndexerPaused becomes True; it is set back to False at
                ' the end, so the next update waits again.
                While AppState.IndexerPaused = False
                    Thread.Sleep(0)
                End While

                sbTmp = New Text.StringBuilder
                sCurrDir = ""
                ' Seven catalogs per drive. FilesProcessed rises before the drive check, so
                ' missing drives still move the percentage. With 2 drives FilesTotal is 14, and
                ' the third file shows Floor(3 / 14 * 100) = 21%.
                FilesTotal = (SearchData.Drives.Count * 7)
                FilesProcessed = 0

                For iIndex = 0 To 6

                    For Each pItem In SearchData.Drives
                        FilesProcessed = FilesProcessed + 1
                        If Not (Directory.Exists(pItem.Key & Path.VolumeSeparatorChar & Path.DirectorySeparatorChar)) Then Continue For

                        AppState.MainForm.Invoke(New MethodInvoker(Sub()
                                                          ' Invoke waits for the form's thread, so the text
                                                          ' shows the FilesProcessed value of this step.
                                                          AppState.MainForm.frm_search.TextBox1.Text = "Updating: " & Math.Floor((FilesProcessed / FilesTotal) * 100) & "%"
                                                      End Sub))
                        iTries = 0
                        While iTries < 250
                            Try
                                CatalogStream = New FileStream(sCatalogPath & pItem.Key & sCatalogFiles(iIndex), FileMode.Open)
                                Exit While
                            Catch e As System.IO.FileNotFoundException
                                iTries = 250
                                Continue For
                            Catch e As Exception
                                iTries = iTries + 1
                                If iTries = 250 Then Continue For
                            End Try
                        End While

                        reader = New CatalogReader(CatalogStream)
                        ' One temp.dat serves every catalog; FileMode.Create empties any copy left
                        ' behind.
                        tempStream = New FileStream(sCatalogPath & "temp.dat", FileMode.Create)
                        tempWriter = New CatalogWriter(tempStream)
                        ' No AppState.StopRequested check here: a catalog, once opened, is copied
                        ' to its end.
                        While Not reader.ReadNext()
                            sbTmp.Length = 0
                            sbTmp.Append(reader.CurrentEntry())

                            If sbTmp(0) = "#" Then
                                sCurrDir = sbTmp.ToString(1, sbTmp.Length - 1)
                                tempWriter.WriteLine(sbTmp.ToString)
                            Else
                                SplitEntry(sbTmp.ToString, x, y)
                                ' Only the name before "::" is joined to the directory and tested.
                                ' "#" lines are kept even if no entry under them survives.
                                If File.Exists(sCurrDir & x) Then
                                    tempWriter.WriteLine(sbTmp.ToString)
                                End If
                            End If
                        End While

                        tempWriter = Nothing
                        reader = Nothing
                        ' Both streams are closed first so that the catalog can be deleted and
                        ' temp.dat moved.
                        CatalogStream.Close()
                        tempStream.Close()

                        ' The original is deleted first, because FileInfo.MoveTo fails when the
                        ' destination already exists.
                        File.Delete(sCatalogPath & pItem.Key & sCatalogFiles(iIndex))
                        tempFile = New FileInfo(sCatalogPath & "temp.dat")
                        tempFile.MoveTo(sCatalogPath & pItem.Key & sCatalogFiles(iIndex))
                    Next

                Next

            Catch ex As Exception
                ' The update ends at a catalog that cannot be read or rewritten; the ones before
                ' it stay rewritten.
            Finally
                ' Runs after success or failure. It releases both streams, clears
                ' AppState.IsUpdatingCatalogs so searches may run again, and puts the search box
                ' back to the saved text before switching to the clock view.
                CloseCatalog()
                If IsNothing(tempStream) = False Then tempStream.Close()
                AppState.IsUpdatingCatalogs = False
                AppState.IndexerPaused = False
                AppState.MainForm.Invoke(New MethodInvoker(Sub()
                                                  AppState.MainForm.frm_search.TextBox1.Text = OldStatus
                                                  AppState.MainForm.frm_search.TextBox1.Enabled = OldEnable
                                                  BarView.ShowClockView(AppState.MainForm.frm_search)
                                              End Sub))
            End Try
        End If
    End Sub

End Module
