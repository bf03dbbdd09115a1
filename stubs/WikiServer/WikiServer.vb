' A stand-in for the online encyclopedia, for machines that cannot reach it. It is an HTTP proxy on
' 127.0.0.1 (port from the first argument, default 8123): with http_proxy pointing at it, the look-up
' of misc.vb arrives here as "GET http://<host>/w/index.php?...&search=<term>&go=Go", and its image
' requests as "GET http://<host>/images/<file>".
'
' Pages are built from the article files in articles\ (any name ending in .txt):
'   line 1                  the title; a search term matches it ignoring case ("+" or %20 for spaces)
'   image: <file> <caption> an image from images\ (infobox when the article has rows, else a thumb)
'   | <label> = <value>     an infobox row
'   == <heading> ==         a section; a page with sections gets a table of contents before the first
'   * <text>                a list item (the meanings of an ambiguous term)
'   other lines             paragraph text; a blank line ends a paragraph
' Inline: '''bold''', [[Target]], [[Target|text]], <ref>source</ref> (numbered [n], listed at the end).
' A term that matches no title gets the search page (wgTitle="Search").
Module WikiServer
    Private folder As String = AppDomain.CurrentDomain.BaseDirectory

    Sub Main(ByVal args() As String)
        Dim port As Integer = 8123
        If args.Length > 0 Then port = CInt(args(0))
        Dim listener As New System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("Encyclopedia stand-in on 127.0.0.1:" & port)
        Do
            Dim client As System.Net.Sockets.TcpClient = listener.AcceptTcpClient()
            Try
                Serve(client)
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try
            client.Close()
        Loop
    End Sub

    Private Sub Serve(ByVal client As System.Net.Sockets.TcpClient)
        Dim stream As System.Net.Sockets.NetworkStream = client.GetStream()
        Dim reader As New System.IO.StreamReader(stream, System.Text.Encoding.ASCII)
        Dim requestLine As String = reader.ReadLine()
        Dim line As String = reader.ReadLine()
        While Not String.IsNullOrEmpty(line)
            line = reader.ReadLine()
        End While
        Console.WriteLine(requestLine)

        ' Only the path and query of the request line are used. The method and headers are read
        ' past and ignored, so a HEAD request gets a full body here, whereas a real web server
        ' answers HEAD with headers only.
        Dim target As New Uri(New Uri("http://localhost/"), requestLine.Split(" "c)(1))
        Dim status As String = "200 OK"
        Dim type As String = "text/html; charset=utf-8"
        Dim body() As Byte
        If target.AbsolutePath.StartsWith("/images/") Then
            Dim file As String = System.IO.Path.Combine(folder, "images", System.IO.Path.GetFileName(target.AbsolutePath))
            If System.IO.File.Exists(file) Then
                ' Every image is sent as image/png whatever its file type, unlike the real site,
                ' which labels each file with its own content type. ImageSize likewise reads sizes
                ' only from a PNG header.
                type = "image/png"
                body = System.IO.File.ReadAllBytes(file)
            Else
                status = "404 Not Found"
                body = System.Text.Encoding.UTF8.GetBytes("Not found")
            End If
        ElseIf target.AbsolutePath = "/w/index.php" Then
            ' A title match is answered here with the article itself at status 200. The real
            ' site's Go search instead answers a match with a redirect to the article's /wiki/
            ' address.
            body = System.Text.Encoding.UTF8.GetBytes(Lookup(target.Host, QueryValue(target.Query, "search")))
        Else
            ' Any other path gets 404 here, including the /wiki/ links that Link writes into every
            ' page, while the real site serves those pages.
            status = "404 Not Found"
            body = System.Text.Encoding.UTF8.GetBytes("Not found")
        End If

        ' The body ends where the connection closes (no Content-Length): Mono then reads it to the end
        ' and frees the connection, although misc.vb never closes the response of an image.
        Dim header() As Byte = System.Text.Encoding.ASCII.GetBytes("HTTP/1.1 " & status & vbCrLf & "Content-Type: " & type & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
        stream.Write(header, 0, header.Length)
        stream.Write(body, 0, body.Length)
        stream.Flush()
    End Sub

    Private Function QueryValue(ByVal query As String, ByVal name As String) As String
        For Each pair As String In query.TrimStart("?"c).Split("&"c)
            If pair.StartsWith(name & "=") Then
                Return Uri.UnescapeDataString(pair.Substring(name.Length + 1).Replace("+", " ")).Trim()
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' The article whose title matches the term, or the search page when none does.
    ''' </summary>
    Private Function Lookup(ByVal host As String, ByVal term As String) As String
        For Each file As String In System.IO.Directory.GetFiles(System.IO.Path.Combine(folder, "articles"), "*.txt")
            Dim lines() As String = System.IO.File.ReadAllLines(file)
            If String.Compare(lines(0).Trim(), term, True) = 0 Then Return ArticlePage(host, lines)
        Next
        Dim page As New System.Text.StringBuilder
        Dim shown As String = System.Net.WebUtility.HtmlEncode(term)
        ' The real site's search page lists articles that contain the term. This one only says
        ' that no page has that title.
        Head(page, "Special", -1, "Special:Search", "Search", "false")
        page.AppendLine("<p>You searched for <b>" & shown & "</b>.</p>")
        page.AppendLine("<p>There is no page titled """ & shown & """.</p>")
        Foot(page)
        Return page.ToString()
    End Function

    Private Function ArticlePage(ByVal host As String, ByVal lines() As String) As String
        Dim title As String = lines(0).Trim()
        Dim images As New List(Of String)
        Dim rows As New List(Of String)
        Dim blocks As New List(Of String)   ' "p:text", "li:text" or "h2:text", in page order
        Dim refs As New List(Of String)
        Dim paragraph As String = ""

        For i As Integer = 1 To lines.Length
            Dim line As String = If(i < lines.Length, lines(i).Trim(), "")
            If line.StartsWith("image:") Then
                images.Add(line.Substring(6).Trim())
            ElseIf line.StartsWith("|") Then
                rows.Add(line.Substring(1))
            ElseIf line.StartsWith("==") Or line.StartsWith("*") Or line = "" Then
                If paragraph <> "" Then blocks.Add("p:" & paragraph)
                paragraph = ""
                If line.StartsWith("==") Then blocks.Add("h2:" & line.Trim("="c, " "c))
                If line.StartsWith("*") Then blocks.Add("li:" & line.Substring(1).Trim())
            Else
                paragraph = (paragraph & " " & line).Trim()
            End If
        Next

        Dim page As New System.Text.StringBuilder
        Head(page, "", 0, title.Replace(" ", "_"), title, "true")

        If rows.Count > 0 Then
            page.AppendLine("<table class=""infobox"" style=""width:22em;"">")
            page.AppendLine("<tr>")
            page.AppendLine("<th colspan=""2"" style=""text-align:center;"">" & title & "</th>")
            page.AppendLine("</tr>")
            For Each image As String In images
                page.AppendLine("<tr>")
                page.AppendLine("<td colspan=""2"" style=""text-align:center;"">")
                page.AppendLine(ImageTag(host, image))
                page.AppendLine("<br />" & Caption(image))
                page.AppendLine("</td>")
                page.AppendLine("</tr>")
            Next
            For Each row As String In rows
                Dim cells() As String = row.Split(New Char() {"="c}, 2)
                page.AppendLine("<tr>")
                page.AppendLine("<th scope=""row"">" & cells(0).Trim() & "</th>")
                page.AppendLine("<td>")
                page.AppendLine(Inline(cells(1).Trim(), refs))
                page.AppendLine("</td>")
                page.AppendLine("</tr>")
            Next
            page.AppendLine("</table>")
        Else
            For Each image As String In images
                page.AppendLine("<div class=""thumb tright"">")
                page.AppendLine("<div class=""thumbinner"" style=""width:" & (ImageSize(image)(0) + 2) & "px;"">" & ImageTag(host, image))
                page.AppendLine("<div class=""thumbcaption"">" & Caption(image) & "</div>")
                page.AppendLine("</div>")
                page.AppendLine("</div>")
            Next
        End If

        Dim contentsDone As Boolean = False
        Dim inList As Boolean = False
        For Each block As String In blocks
            Dim kind As String = block.Substring(0, block.IndexOf(":"))
            Dim text As String = block.Substring(kind.Length + 1)
            If inList And kind <> "li" Then page.AppendLine("</ul>")
            If kind = "h2" And Not contentsDone Then
                Contents(page, blocks)
                contentsDone = True
            End If
            If kind = "p" Then
                page.AppendLine("<p>" & Inline(text, refs) & "</p>")
            ElseIf kind = "li" Then
                If Not inList Then page.AppendLine("<ul>")
                page.AppendLine("<li>" & Inline(text, refs) & "</li>")
            Else
                page.AppendLine("<h2><span class=""mw-headline"" id=""" & text.Replace(" ", "_") & """>" & text & "</span></h2>")
            End If
            inList = (kind = "li")
        Next
        If inList Then page.AppendLine("</ul>")

        If refs.Count > 0 Then
            page.AppendLine("<h2><span class=""mw-headline"" id=""References"">References</span></h2>")
            page.AppendLine("<ol class=""references"">")
            For n As Integer = 1 To refs.Count
                page.AppendLine("<li id=""cite_note-" & n & """><a href=""#cite_ref-" & n & """>^</a> " & refs(n - 1) & "</li>")
            Next
            page.AppendLine("</ol>")
        End If
        Foot(page)
        Return page.ToString()
    End Function

    ''' <summary>
    ''' The table of contents. Its heading stands on a line of its own.
    ''' </summary>
    Private Sub Contents(ByVal page As System.Text.StringBuilder, ByVal blocks As List(Of String))
        page.AppendLine("<table id=""toc"" class=""toc"" summary=""Contents""><tr><td><div id=""toctitle"">")
        page.AppendLine("<h2>Contents</h2>")
        page.AppendLine("</div>")
        page.AppendLine("<ul>")
        Dim n As Integer = 0
        For Each block As String In blocks
            If block.StartsWith("h2:") Then
                n += 1
                Dim text As String = block.Substring(3)
                page.AppendLine("<li class=""toclevel-1""><a href=""#" & text.Replace(" ", "_") & """><span class=""tocnumber"">" & n & "</span> <span class=""toctext"">" & text & "</span></a></li>")
            End If
        Next
        page.AppendLine("</ul>")
        page.AppendLine("</td></tr></table>")
    End Sub

    ''' <summary>
    ''' Links, bold text and numbered references of one line of article text.
    ''' </summary>
    Private Function Inline(ByVal text As String, ByVal refs As List(Of String)) As String
        text = System.Text.RegularExpressions.Regex.Replace(text, "'''(.+?)'''", "<b>$1</b>")
        text = System.Text.RegularExpressions.Regex.Replace(text, "\[\[([^\]|]+)\|([^\]]+)\]\]", Function(m) Link(m.Groups(1).Value, m.Groups(2).Value))
        text = System.Text.RegularExpressions.Regex.Replace(text, "\[\[([^\]]+)\]\]", Function(m) Link(m.Groups(1).Value, m.Groups(1).Value))
        Return System.Text.RegularExpressions.Regex.Replace(text, "<ref>(.+?)</ref>", Function(m)
                                                                                        refs.Add(m.Groups(1).Value)
                                                                                        Return "<sup id=""cite_ref-" & refs.Count & """ class=""reference""><a href=""#cite_note-" & refs.Count & """>[" & refs.Count & "]</a></sup>"
                                                                                    End Function)
    End Function

    Private Function Link(ByVal target As String, ByVal text As String) As String
        target = Char.ToUpper(target(0)) & target.Substring(1)
        Return "<a href=""/wiki/" & target.Replace(" ", "_") & """ title=""" & target & """>" & text & "</a>"
    End Function

    Private Function ImageTag(ByVal host As String, ByVal image As String) As String
        Dim file As String = image.Split(" "c)(0)
        Dim size() As Integer = ImageSize(image)
        Return "<a href=""/wiki/File:" & file & """ class=""image"" title=""" & Caption(image) & """><img alt=""" & Caption(image) & """ src=""http://" & host & "/images/" & file & """ width=""" & size(0) & """ height=""" & size(1) & """ border=""0"" /></a>"
    End Function

    Private Function Caption(ByVal image As String) As String
        Return image.Substring(image.Split(" "c)(0).Length).Trim()
    End Function

    ''' <summary>
    ''' Width and height from the PNG header (big-endian, at bytes 16 and 20).
    ''' </summary>
    Private Function ImageSize(ByVal image As String) As Integer()
        Dim bytes() As Byte = System.IO.File.ReadAllBytes(System.IO.Path.Combine(folder, "images", image.Split(" "c)(0)))
        Return New Integer() {CInt(bytes(16)) << 24 Or CInt(bytes(17)) << 16 Or CInt(bytes(18)) << 8 Or bytes(19), CInt(bytes(20)) << 24 Or CInt(bytes(21)) << 16 Or CInt(bytes(22)) << 8 Or bytes(23)}
    End Function

    ''' <summary>
    ''' The page head with its script settings (one per line, wgTitle among them), the site's side
    ''' column, and the start of the article with its heading.
    ''' </summary>
    Private Sub Head(ByVal page As System.Text.StringBuilder, ByVal space As String, ByVal number As Integer, ByVal pageName As String, ByVal title As String, ByVal isArticle As String)
        page.AppendLine("<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">")
        page.AppendLine("<html xmlns=""http://www.w3.org/1999/xhtml"" xml:lang=""en"" lang=""en"" dir=""ltr"">")
        page.AppendLine("<head>")
        page.AppendLine("<meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"" />")
        page.AppendLine("<link rel=""shortcut icon"" href=""/favicon.ico"" />")
        page.AppendLine("<link rel=""search"" type=""application/opensearchdescription+xml"" href=""/w/opensearch_desc.php"" title=""Encyclopedia (en)"" />")
        page.AppendLine("<title>" & title & " - Encyclopedia</title>")
        page.AppendLine("<link rel=""stylesheet"" type=""text/css"" media=""screen"" href=""/skins/main.css"" />")
        page.AppendLine("<link rel=""stylesheet"" type=""text/css"" media=""print"" href=""/skins/print.css"" />")
        page.AppendLine("<script type=""text/javascript"">")
        page.AppendLine("var skin=""monobook"",")
        page.AppendLine("stylepath=""/skins"",")
        page.AppendLine("wgArticlePath=""/wiki/$1"",")
        page.AppendLine("wgScriptPath=""/w"",")
        page.AppendLine("wgScript=""/w/index.php"",")
        page.AppendLine("wgCanonicalNamespace=""" & space & """,")
        page.AppendLine("wgNamespaceNumber=" & number & ",")
        page.AppendLine("wgPageName=""" & pageName & """,")
        page.AppendLine("wgTitle=""" & title & """,")
        page.AppendLine("wgAction=""view"",")
        page.AppendLine("wgIsArticle=" & isArticle & ",")
        page.AppendLine("wgUserName=null,")
        page.AppendLine("wgUserLanguage=""en"",")
        page.AppendLine("wgContentLanguage=""en"";")
        page.AppendLine("</script>")
        page.AppendLine("<script type=""text/javascript"" src=""/skins/wikibits.js""></script>")
        page.AppendLine("</head>")
        page.AppendLine("<body class=""mediawiki ltr"">")
        page.AppendLine("<div id=""globalWrapper"">")
        page.AppendLine("<div id=""column-one"">")
        For Each portlet As String In New String() {"Navigation|Main page|Contents|Featured content|Current events|Random article", "Interaction|About the project|Community portal|Recent changes|Help", "Toolbox|What links here|Related changes|Special pages|Printable version|Permanent link"}
            Dim items() As String = portlet.Split("|"c)
            page.AppendLine("<div class=""portlet"" id=""p-" & items(0).ToLower() & """>")
            page.AppendLine("<h5>" & items(0) & "</h5>")
            page.AppendLine("<div class=""pBody"">")
            page.AppendLine("<ul>")
            For i As Integer = 1 To items.Length - 1
                page.AppendLine("<li id=""n-" & items(i).Replace(" ", "-").ToLower() & """><a href=""/wiki/Special:" & items(i).Replace(" ", "") & """>" & items(i) & "</a></li>")
            Next
            page.AppendLine("</ul>")
            page.AppendLine("</div>")
            page.AppendLine("</div>")
        Next
        page.AppendLine("</div>")
        page.AppendLine("<div id=""column-content"">")
        page.AppendLine("<div id=""content"">")
        page.AppendLine("<h1 class=""firstHeading"">" & title & "</h1>")
        page.AppendLine("<div id=""bodyContent"">")
        page.AppendLine("<h3 id=""siteSub"">From the encyclopedia</h3>")
    End Sub

    Private Sub Foot(ByVal page As System.Text.StringBuilder)
        page.AppendLine("</div>")
        page.AppendLine("</div>")
        page.AppendLine("</div>")
        page.AppendLine("<div id=""footer"">")
        page.AppendLine("<ul id=""f-list"">")
        page.AppendLine("<li id=""copyright"">Text is available under a free content licence.</li>")
        page.AppendLine("</ul>")
        page.AppendLine("</div>")
        page.AppendLine("</div>")
        page.AppendLine("</body>")
        page.AppendLine("</html>")
    End Sub
End Module
