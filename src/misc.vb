''' <summary>
''' Holds all search state in Shared fields, so every search writes the same fields. The encyclopediascreen
''' form must be assigned before any method here is called.
''' </summary>
Public Class misc
    Public Shared encyclopediascreen As Aera
    Private Shared searchthreadcontent As System.Threading.Thread
    Private Shared graphicsthread As System.Threading.Thread
    Private Shared query As String
    Private Shared tsize As Integer
    Private Shared height, width As Integer
    Private Shared NemoGraph As Integer = 0

    ''' <summary>
    ''' Runs runlookup on a new thread and returns at once. Each call overwrites
    ''' searchthreadcontent, so the stored reference is always the thread started last.
    ''' </summary>
    Public Shared Sub startlookup()
        searchthreadcontent = New System.Threading.Thread(AddressOf runlookup)
        searchthreadcontent.Start()
    End Sub

    ''' <summary>
    ''' Cycles the search button through frames 0 to 11, one every 80 ms, so a full cycle takes
    ''' about 0.96 s. It runs until constant.isreading is cleared or the app stops, then puts back
    ''' the button's normal location, size and image.
    ''' </summary>
    Public Shared Sub animatebutton()
        Dim curimage As Integer = 0

        While constant.isreading And AppState.IsRunning
            encyclopediascreen.searchbutton().Image = encyclopediascreen.Searchimagearray(curimage)
            curimage += 1
            ' Wraps the index from 11 back to 0, so Searchimagearray must hold at least 12 images.
            curimage = curimage Mod 12
            System.Threading.Thread.Sleep(80)
        End While

        encyclopediascreen.searchbutton().Location = New Point(195, 26)
        encyclopediascreen.searchbutton().Size = New System.Drawing.Size(62, 26)
        encyclopediascreen.searchbutton().Image = My.Resources.wiki_search_button
    End Sub

    ''' <summary>
    ''' Runs on the lookup thread. It fetches the page for the search box text and reads the title
    ''' from its wgTitle value. It then routes to one of three outcomes: the no-results text,
    ''' showmeanings for a disambiguation page, or showarticle. Every exit path clears
    ''' constant.isreading, which is what stops the button animation.
    ''' </summary>
    Public Shared Sub runlookup()
        Dim myhttp As Net.HttpWebRequest
        Dim mywebresponse As Net.WebResponse
        Dim myreader As System.IO.StreamReader
        Dim read As String
        Dim content As String
        Dim extract As String
        Dim sw As Stopwatch
        Dim pos As Integer
        Dim position As Integer

        Dim searchterm As String

        ' NemoGraph goes to 1 only when the page reader stops at the contents heading;
        ' showarticle then skips past every table before reading paragraphs.
        NemoGraph = 0
        ' Resets the starting size for the title-shrinking loop below, so a long title from an
        ' earlier lookup does not leave a smaller start size.
        tsize = 16
        encyclopediascreen.Result(0).Font = New Font("Arial", 15.75)
        constant.isreading = True

        ' The button is enlarged and given its first frame before the animation thread starts, so
        ' animatebutton always begins from the enlarged layout.
        graphicsthread = New System.Threading.Thread(AddressOf animatebutton)

        encyclopediascreen.searchbutton().Image = encyclopediascreen.Searchimagearray(0)
        encyclopediascreen.searchbutton().Size = New System.Drawing.Size(94, 34)
        encyclopediascreen.searchbutton().Location = New Point(215, 26)

        graphicsthread.Start()

        encyclopediascreen.Result(0).Visible = False
        encyclopediascreen.Result(1).Visible = False
        encyclopediascreen.Result(2).Visible = False
        encyclopediascreen.Result(3).Visible = False
        encyclopediascreen.Result(4).Visible = False
        encyclopediascreen.errormessage.Visible = False
        ' A zero-size thumbnail means "no image"; showarticle later derives the text position and
        ' width from this size.
        encyclopediascreen.thumbnail.Size = New Size(0, 0)
        content = ""
        read = ""
        extract = ""
        position = 0

        sw = New Stopwatch
        searchterm = encyclopediascreen.searchbox.Text.ToLower()

        ' The term is escaped for the query, its spaces given as "+".
        searchterm = Uri.EscapeDataString(searchterm).Replace("%20", "+")
        Try
            ' With go=Go, Wikipedia's search redirects to an article whose title matches.
            ' Otherwise it returns its search results page, which the title check below detects.
            myhttp = Net.WebRequest.Create("http://en.wikipedia.org/w/index.php?title=Special:Search&search=" & searchterm & "&go=Go")
            myhttp.Timeout = 10000
            myhttp.Method = "GET"
            myhttp.UserAgent = "Mozilla/4.0"
            ' This is a process-wide ServicePointManager setting, so it affects every later
            ' request in the process, not just this one.
            Net.ServicePointManager.Expect100Continue = False

            sw.Start()

            Try
                mywebresponse = myhttp.GetResponse()
            Catch
                ' Clearing isreading here also ends the animation loop in animatebutton.
                encyclopediascreen.errormessage.Visible = True
                constant.isreading = False
                Exit Sub
            End Try

            myreader = New System.IO.StreamReader(mywebresponse.GetResponseStream)
            Try
                pos = 0
                While Not myreader.EndOfStream()
                    pos += 1
                    read = myreader.ReadLine()
                    If String.Compare("<h2>Contents</h2>", read, True) = 0 And pos > 140 Then
                        NemoGraph = 1
                        Exit While
                    End If
                    content += read & vbNewLine
                End While
            Finally
                ' Runs even when reading throws. The exception then reaches the outer Catch, which
                ' shows the error message.
                mywebresponse.Close()
                myreader.Close()
            End Try

            ' Cuts content so it starts at the title text. For example, wgTitle="Paris" leaves
            ' content beginning Paris". If wgTitle= is missing, IndexOf gives -1, Substring
            ' throws, and the outer Catch shows the error.
            content = content.Substring(content.IndexOf("wgTitle="))
            content = content.Substring(content.IndexOf("""") + 1)

            ' A title of "search" (any case) means no article matched and the search results page
            ' came back.
            If String.Compare(content.Substring(0, content.IndexOf("""")), "search", True) = 0 Then
                constant.isreading = False
                encyclopediascreen.Result(0).Text = "Search"
                encyclopediascreen.Result(0).Visible = True
                encyclopediascreen.Result(1).Visible = True
                encyclopediascreen.Result(2).Location = New Point(0, 103)
                encyclopediascreen.Result(2).Visible = True
                encyclopediascreen.Result(2).MaximumSize = New Size(264, 300)
                encyclopediascreen.Result(2).Text = "You searched for " & encyclopediascreen.searchbox.Text & " (all pages starting with """ & encyclopediascreen.searchbox.Text & """ | all pages that link to """ & encyclopediascreen.searchbox.Text & """)" & vbNewLine & vbNewLine & "No Page Text Matches" & vbNewLine & vbNewLine & "Note: Choosing the right search terms is the key to finding the information you need. If you add terms related to the general subject that the information you are searching for comes under, it may provide better results. Try to avoid searches containing only words in quotes, as they may not find a page you are looking for. In addition, some queries (such as _ or |) do not work for technical reasons; try using terminology instead of characters (""underscore"", ""vertical bar"")."
                ' Aborts the thread stored in searchthreadcontent, which is this one unless
                ' startlookup has been called again. The ThreadAbortException then jumps to the
                ' outer Catch, so nothing below runs.
                searchthreadcontent.Abort()
            End If

            query = content.Substring(0, content.IndexOf(""""))

            encyclopediascreen.Result(0).Text = content.Substring(0, content.IndexOf(""""))
            ' Relies on Result(0) changing width with its font. Each pass applies the bold font at
            ' tsize and then lowers tsize. For example, if the title is too wide at its first font
            ' and at 16 bold but fits at 15 bold, the loop stops with 15 bold and tsize at 14.
            While encyclopediascreen.Result(0).Width > 264
                encyclopediascreen.Result(0).Font = New Font("Arial", tsize, FontStyle.Bold)
                tsize -= 1
            End While

            encyclopediascreen.Result(0).Visible = True
            encyclopediascreen.Result(1).Visible = True
            ' Each marker is tried in turn until one is found. Any match at an index above zero
            ' sends the page to showmeanings; otherwise it is treated as an article.
            pos = content.IndexOf("All pages beginning with")
            If pos < 0 Then pos = content.IndexOf("refer to:</p>")
            If pos < 0 Then pos = content.IndexOf("refers to:</p>")
            If pos < 0 Then pos = content.IndexOf("title=" & Chr(34) & "Wikipedia:Disambiguation" & Chr(34))
            If pos > 0 Then
                showmeanings(content)
            Else
                showarticle(content, myhttp, mywebresponse)
            End If

            constant.isreading = False

        Catch ex As Exception
            ' A page of another shape shows the error message; the abort above for the search page
            ' does not.
            If Not TypeOf ex Is System.Threading.ThreadAbortException Then encyclopediascreen.errormessage.Visible = True
            constant.isreading = False
        End Try
    End Sub

    ''' <summary>
    ''' Builds the list of meanings on a disambiguation page. Each &lt;li&gt; item up to its
    ''' &lt;/li&gt; is copied with tags and [...] spans removed, and items are separated by blank
    ''' lines. content is ByRef, so the caller's string is cut down as well.
    ''' </summary>
    Private Shared Sub showmeanings(ByRef content As String)
        Dim pos As Integer
        Dim mycontent As String
        Dim skipmode As Object
        Dim position As Integer

        constant.isreading = True
        encyclopediascreen.thumbnail.Size = New Size(0, 0)
        encyclopediascreen.Result(2).text = ""
        encyclopediascreen.Result(2).Location = New Point(0, 120)
        encyclopediascreen.Result(2).MaximumSize = New Size(264, 340)

        encyclopediascreen.Result(4).text = ""
        pos = 0
        skipmode = 0

        mycontent = ""
        ' If the page has no <li>, IndexOf gives -1 and Substring throws outside the Try, so
        ' runlookup's Catch shows the error message.
        content = content.Substring(content.IndexOf("<li>"))
        Try
            While pos >= 0
                content = content.Substring(pos)
                position = content.IndexOf("</li>")

                ' At a '<' or '[' the inner While moves pos to the closing '>' or ']', and Next
                ' then steps past it. So "<li><a href="x">Paris</a>, city</li>" yields "Paris,
                ' city".
                For pos = 0 To position
                    If content(pos) = "<" Then
                        skipmode = 1
                    ElseIf content(pos) = "[" Then
                        skipmode = 2
                    Else
                        mycontent &= content(pos)
                    End If

                    If skipmode = 1 Then
                        While content(pos) <> ">" : pos += 1 : skipmode = 0 : End While
                    ElseIf skipmode = 2 Then
                        While content(pos) <> "]" : pos += 1 : skipmode = 0 : End While
                    End If

                Next
                mycontent &= vbNewLine & vbNewLine
                content = content.Substring(position)
                ' The loop ends when no <li> is left. Any out-of-range index raised by the scan
                ' falls into the empty Catch and keeps the items already collected.
                pos = content.IndexOf("<li>")
            End While
        Catch

        End Try
        encyclopediascreen.Result(2).text = mycontent
        encyclopediascreen.Result(2).Visible = True
        ' Places Result(3) 20 px below the list, using the list's height after its text has been
        ' set.
        encyclopediascreen.Result(3).Location = New Point(3, encyclopediascreen.Result(2).Location.Y + encyclopediascreen.Result(2).Size.Height + 20)
        encyclopediascreen.Result(3).Visible = True

    End Sub

    ''' <summary>
    ''' Takes the article part of the page and picks its first image larger than 4000 square pixels.
    ''' It collects paragraph text, downloads the image and sizes the thumbnail with fitthumbnail.
    ''' It then splits the text between Result(2), beside the image, and Result(4), below it.
    ''' content, myhttp and mywebresponse are all ByRef and are overwritten.
    ''' </summary>
    Public Shared Sub showarticle(ByRef content As String, ByRef myhttp As System.Net.HttpWebRequest, ByRef mywebresponse As System.Net.WebResponse)
        Dim position As Integer

        Try
            Dim pos As Integer
            Dim imagepath As String = Nothing
            Dim minarea As Integer = 4000
            Dim area As Integer = 0
            Dim imgpath As String = ""
            Dim skipmode As Integer
            Dim taglength As Integer
            Dim tagtext As String
            Dim certaincontent As String
            Dim certainiter As Integer
            Dim extract As String


            Try
                ' Starts both the image search and the paragraph search at the infobox table, or
                ' failing that at the first thumbnail frame. If neither is found, the whole page
                ' is used.
                pos = content.IndexOf("<table class=" & Chr(34) & "infobox")
                If pos >= 0 Then
                    content = content.Substring(pos)
                Else
                    pos = content.IndexOf("div class=" & Chr(34) & "thumbinner" & Chr(34))
                    If pos >= 0 Then
                        content = content.Substring(pos)
                    End If
                End If
            Catch

            End Try

            Dim query As String = ""
            ' The image scan walks this copy, so content keeps its own position. This local query
            ' hides the Shared field of the same name.
            query = String.Copy(content)
            Try
                ' If there is no <img alt=", this throws and the Catch leaves the page without an
                ' image. content then stays where the narrowing above left it.
                content = content.Substring(content.IndexOf("<img alt=" & Chr(34)))
                While query.IndexOf("<img alt=" & Chr(34)) > 0
                    query = query.Substring(query.IndexOf("<img alt=" & Chr(34)))
                    ' The image address is taken as the first text starting with "http" after the
                    ' tag, up to the next quote.
                    query = query.Substring(query.IndexOf("http"))
                    imgpath = query.Substring(0, query.IndexOf(""""))
                    If query.IndexOf("width=") > 0 Then
                        ' The offsets skip width=" (7 characters) and height=" (8 characters). For
                        ' example, width="220" height="150" gives 33000, which exceeds 4000 and is
                        ' chosen, while 50 by 60 (3000) is passed over.
                        query = query.Substring(query.IndexOf("width=") + 7)
                        area = CInt(query.Substring(0, query.IndexOf("""")))
                        query = query.Substring(query.IndexOf("height=") + 8)
                        area = area * query.Substring(0, query.IndexOf(""""))
                        If area > minarea Then
                            imagepath = imgpath
                            Exit While
                        End If
                    End If
                End While
            Catch ex As Exception
                imagepath = Nothing
                encyclopediascreen.thumbnail.Size = New Size(0, 0)
                encyclopediascreen.Result(2).Location = New Point(0, 120)
            End Try

            If (NemoGraph = 1) Then
                ' Moves content past every </table in turn, so paragraph search starts after the
                ' last table. This only happens when reading stopped at the contents heading.
                While content.IndexOf("</table") > 0
                    content = content.Substring(content.IndexOf("</table") + 1)
                End While
            End If

            pos = content.IndexOf("<p>")
            extract = ""
            skipmode = 0
            taglength = 0
            tagtext = ""
            certaincontent = ""
            certainiter = 0
            Try
                ' Each pass handles one <p> up to its </p>. Tags and [...] spans are dropped, and
                ' the paragraph's text is appended to extract with a line break.
                While pos >= 0
                    content = content.Substring(pos)

                    position = content.IndexOf("</p>")

                    certaincontent = ""
                    certainiter = 0

                    pos = 0
                    While pos <= position
                        If content(pos) = "<" Then
                            skipmode = 1
                        ElseIf content(pos) = "[" Then
                            skipmode = 2
                        Else
                            certaincontent &= content(pos)
                        End If

                        If skipmode <> 0 Then
                            taglength = 0
                            tagtext = ""
                            If skipmode = 1 Then
                                While content(pos) <> ">"
                                    tagtext &= content(pos) : pos += 1 : taglength += 1 : skipmode = 0
                                End While
                            ElseIf skipmode = 2 Then
                                While content(pos) <> "]" : pos += 1 : skipmode = 0 : End While
                            End If

                            ' taglength counts from '<' up to but not including '>'. A tag counted
                            ' over 3 that does not begin "<a" also has the text after it skipped
                            ' up to the next '<'. Link text and short tags like <b> are kept. For
                            ' example, "<p>Paris is the <b>capital</b><span
                            ' class="x">note</span>.</p>" gives "Paris is the capital.".
                            If taglength > 3 Then
                                If String.Compare("<a", tagtext.Substring(0, 2)) <> 0 Then
                                    While content(pos) <> "<" : pos += 1 : End While
                                    pos -= 1
                                End If
                            End If
                        End If
                        pos += 1
                    End While

                    If certainiter = 0 Then
                        extract &= certaincontent & vbNewLine
                    End If
                    content = content.Substring(position)
                    ' The loop ends when no further <p> exists. An index running past the end of
                    ' content lands in the empty Catch and keeps the extract gathered so far.
                    pos = content.IndexOf("<p>")
                End While
            Catch

            End Try

            pos = 0

            If Not IsNothing(imagepath) Then
                Try
                    myhttp = Net.WebRequest.Create(imagepath)
                    myhttp.Method = "GET"
                    myhttp.UserAgent = "Mozilla/4.0"
                    Net.ServicePointManager.Expect100Continue = False

                    mywebresponse = myhttp.GetResponse()

                    ' The image is read into memory, so the response can be closed at once.
                    Dim imagedata As New System.IO.MemoryStream
                    ' CopyTo reads from the stream's current position. The memory stream is left
                    ' at its end and handed to Bitmap.FromStream as it is.
                    mywebresponse.GetResponseStream().CopyTo(imagedata)
                    mywebresponse.Close()
                    Dim image1 As Image = Bitmap.FromStream(imagedata)

                    fitthumbnail(image1.Size.Height, image1.Size.Width)
                    ' Rounds the height to the nearest multiple of 14. 100 has remainder 2, giving
                    ' 98. 96 has remainder 12; since 14 - 12 < 12 the remainder becomes -2, which
                    ' gives 98 as well.
                    Dim remainder As Integer = height Mod 14
                    If 14 - remainder < remainder Then remainder -= 14

                    encyclopediascreen.thumbnail.Size = New Size(misc.width, height - remainder)

                    encyclopediascreen.thumbnail.Image = image1
                Catch
                    encyclopediascreen.thumbnail.Size = New Size(0, 0)
                    encyclopediascreen.Result(2).Location = New Point(0, 120)
                End Try
            End If

            ' Text sits just right of the thumbnail, and its width is 260 less the thumbnail
            ' width. With no image the width is 0, so the text spans the full 260.
            encyclopediascreen.Result(2).Location = New Point(encyclopediascreen.thumbnail.Location.X + encyclopediascreen.thumbnail.Width + 1, 103)
            encyclopediascreen.Result(2).MaximumSize = New Size(260 - encyclopediascreen.thumbnail.Width, encyclopediascreen.thumbnail.Size.Height + 14)
            encyclopediascreen.Result(2).Visible = False
            content = ""
            ' Adds one character at a time until the label reaches its maximum height. content
            ' then holds the prefix of extract that fits beside the image.
            For pos = 0 To extract.Length - 1
                content &= extract(pos)
                encyclopediascreen.Result(2).text = content
                If encyclopediascreen.Result(2).Size.Height = encyclopediascreen.Result(2).MaximumSize.Height Then Exit For
            Next

            ' Walks back to the last character with code 32 to 47 (a space or punctuation such as
            ' ',' or '.') and cuts there, so a word is not split. For example, "the capital of Fr"
            ' becomes "the capital of".
            pos = content.Length - 1
            While pos > 1
                Try
                    skipmode = Convert.ToInt16(content(pos))
                    If skipmode >= 32 And skipmode <= 47 Then Exit While
                Catch

                End Try
                pos -= 1
            End While
            content = content.Substring(0, pos)

            encyclopediascreen.Result(2).text = content
            encyclopediascreen.Result(2).Visible = True

            encyclopediascreen.Result(4).Visible = True
            encyclopediascreen.Result(4).Location = New Point(0, encyclopediascreen.thumbnail.Location.Y + encyclopediascreen.thumbnail.Size.Height - 1)
            ' content is a prefix of extract, so the rest continues below the thumbnail, starting
            ' at the character where the cut was made. The maximum height keeps the label's bottom
            ' edge at 540.
            encyclopediascreen.Result(4).Text = extract.Substring(content.Length)
            encyclopediascreen.Result(4).MaximumSize = New Size(264, 540 - encyclopediascreen.Result(4).Location.Y)
            encyclopediascreen.Result(3).Location = New Point(0, encyclopediascreen.Result(4).Location.Y + encyclopediascreen.Result(4).Size.Height)
            encyclopediascreen.Result(3).Visible = True
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Writes the scaled size into the Shared height and width, which showarticle reads right after
    ''' the call. The width is capped at 128 and the height follows the aspect ratio, rounded down.
    ''' If that height exceeds 155, the height is set to 155 and the width is rescaled. For example,
    ''' 300 wide by 200 high gives 128 by 85. 200 wide by 400 high first gives a height of 256,
    ''' which becomes 155 high by 77 wide.
    ''' </summary>
    Public Shared Sub fitthumbnail(ByVal imageheight As Integer, ByVal imagewidth As Integer)
        height = 0
        width = 0
        If imagewidth > 128 Then width = 128 Else width = imagewidth
        Dim percent As Single = 0
        percent = imageheight / imagewidth
        height = Math.Floor(width * percent)
        If height > 155 Then
            height = 155
            percent = imagewidth / imageheight
            width = Math.Floor(height * percent)
        End If


    End Sub
End Class
