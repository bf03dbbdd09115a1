''' <summary>
''' The encyclopedia look-up of misc on an encyclopedia screen that is never shown: its requests go,
''' as through http_proxy, to a proxy on 127.0.0.1 that answers with a page of the site's shape.
''' </summary>
Public Class WikiTests
    Private Const Img As String = "<img alt=""A"" src=""http://en.wikipedia.org/images/"
    ' The first request line that the proxy received.
    Private requested As String

    <Fact>
    Public Sub ArticleShowsTitleTextAndThumbnail()
        Lookup("Lighthouse", "Lighthouse", "<div class=""thumbinner"">" & Img & "300x200.png"" width=""300"" height=""200"" /></div>",
            "<p>A <b>lighthouse</b> is a <a href=""/wiki/Tower"">tower</a> with a light.<sup class=""reference""><a href=""#cite_note-1"">[1]</a></sup></p>",
            "<p>Most are automatic.</p>")
        Assert.Equal("Lighthouse", misc.encyclopediascreen.Result(0).Text)
        Assert.Equal("A lighthouse is a tower with a light." & vbNewLine & "Most are automatic." & vbNewLine, misc.encyclopediascreen.Result(2).Text & misc.encyclopediascreen.Result(4).Text)
        ' 300 x 200 scales to 128 x 85; 85 is rounded to the nearest multiple of 14.
        Assert.Equal(New Size(128, 84), misc.encyclopediascreen.thumbnail.Size)
    End Sub

    <Fact>
    Public Sub AmbiguousTermListsItsMeanings()
        Lookup("Mercury", "Mercury", "<p><b>Mercury</b> may refer to:</p>", "<ul>",
            "<li><a href=""/wiki/Mercury_(planet)"">Mercury (planet)</a>, a planet</li>",
            "<li><a href=""/wiki/Mercury_(element)"">Mercury (element)</a>, a metal</li>", "</ul>")
        Assert.Equal("Mercury (planet), a planet" & vbNewLine & vbNewLine & "Mercury (element), a metal" & vbNewLine & vbNewLine, misc.encyclopediascreen.Result(2).Text)
        Assert.Equal(New Size(0, 0), misc.encyclopediascreen.thumbnail.Size)
    End Sub

    <Fact>
    Public Sub UnknownTermShowsTheSearchText()
        Lookup("Zanzibar", "Search", "<p>No page.</p>")
        Assert.Equal("Search", misc.encyclopediascreen.Result(0).Text)
        Assert.StartsWith("You searched for Zanzibar (all pages starting with ""Zanzibar""", misc.encyclopediascreen.Result(2).Text)
    End Sub

    <Fact>
    Public Sub ReservedCharactersOfTheTermAreEscaped()
        Lookup("AT&T", "AT&T", "<p>A company.</p>")
        Assert.Contains("&search=at%26t&go=Go ", requested)
    End Sub

    <Fact>
    Public Sub NoServerShowsTheErrorAndStopsTheButton()
        Lookup("Lighthouse", Nothing)
        Assert.True(misc.encyclopediascreen.errormessage.Visible)
        Assert.False(constant.isreading)
        Assert.True(Wait(Function() misc.encyclopediascreen.searchbutton().Size = New Size(62, 26)))
        Assert.Equal(New Point(195, 26), misc.encyclopediascreen.searchbutton().Location)
    End Sub

    <Fact>
    Public Sub TallImageIsCappedAndOnlyAnImageOver4000PixelsIsTaken()
        ' 50 x 80 is exactly 4000 pixels and is passed over for the next image.
        Lookup("Tower", "Tower", "<table class=""infobox""><tr><td>" & Img & "50x80.png"" width=""50"" height=""80"" />",
            Img & "200x400.png"" width=""200"" height=""400"" /></td></tr></table>", "<p>A tall building.</p>")
        ' 200 x 400 scales to 128 x 256, is capped to 77 x 155, and 155 is rounded to 154.
        Assert.Equal(New Size(77, 154), misc.encyclopediascreen.thumbnail.Size)
    End Sub

    ''' <summary>
    ''' Types term into a new screen, starts the look-up as its button does and waits for the end
    ''' of its thread and of its button animation.
    ''' The proxy answers a request for WxH.png with a PNG of that size and any other with the page
    ''' of title and body lines; with title Nothing none listens.
    ''' </summary>
    Private Sub Lookup(ByVal term As String, ByVal title As String, ByVal ParamArray body() As String)
        Dim listener As New System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0)
        Dim page As String = "<html><head><script>" & vbLf & "wgTitle=""" & title & """," & vbLf & "</script></head><body>" & vbLf & String.Join(vbLf, body) & vbLf & "</body></html>"
        listener.Start()
        System.Net.WebRequest.DefaultWebProxy = New System.Net.WebProxy("http://" & listener.LocalEndpoint.ToString())
        If IsNothing(title) Then listener.Stop() Else Call New System.Threading.Thread(Sub() Proxy(listener, page)).Start()
        misc.encyclopediascreen = New Aera
        misc.encyclopediascreen.searchbox.Text = term
        constant.isreading = True
        misc.startlookup()
        ' It ends with the credit line shown, the "no match" text, or the error message.
        Wait(Function() (misc.encyclopediascreen.Result(3).Visible Or misc.encyclopediascreen.Result(2).Text.StartsWith("You searched") Or misc.encyclopediascreen.errormessage.Visible) And Not constant.isreading)
        ' Its thread and its button animation, which the next look-up would otherwise meet, end.
        For Each thread As String In {"searchthreadcontent", "graphicsthread"}
            CType(GetType(misc).GetField(thread, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), System.Threading.Thread).Join()
        Next
        listener.Stop()
    End Sub

    Private Sub Proxy(ByVal listener As System.Net.Sockets.TcpListener, ByVal page As String)
        Try
            Do
                Dim client As System.Net.Sockets.TcpClient = listener.AcceptTcpClient()
                Dim reader As New System.IO.StreamReader(client.GetStream())
                Dim request As String = reader.ReadLine()
                If requested Is Nothing Then requested = request
                While reader.ReadLine() <> ""
                End While
                Dim body As New System.IO.MemoryStream
                Dim size As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(request, "(\d+)x(\d+)\.png ")
                If size.Success Then
                    Dim image As New Bitmap(CInt(size.Groups(1).Value), CInt(size.Groups(2).Value))
                    image.Save(body, System.Drawing.Imaging.ImageFormat.Png)
                Else
                    body.Write(System.Text.Encoding.UTF8.GetBytes(page), 0, System.Text.Encoding.UTF8.GetByteCount(page))
                End If
                Dim header() As Byte = System.Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                client.GetStream().Write(header, 0, header.Length)
                client.GetStream().Write(body.ToArray(), 0, body.Length)
                client.Close()
            Loop
        Catch
        End Try
    End Sub

    Private Function Wait(ByVal done As Func(Of Boolean)) As Boolean
        Dim sw As Stopwatch = Stopwatch.StartNew()
        While Not done() And sw.ElapsedMilliseconds < 15000
            System.Threading.Thread.Sleep(20)
        End While
        Return done()
    End Function
End Class
