Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>
''' The xUnit collection named Program keeps these tests from running in parallel with others in it,
''' since they share the one loaded program, its queue and its selected title.
''' </summary>
<Collection("Program")>
Public Class WebTests

    ''' <summary>
    ''' GETs a path of the program's web server: the status code and the body.
    ''' </summary>
    Private Function [Get](path As String) As Tuple(Of Integer, String)
        ' Load runs before each request, ahead of reading vMixMain.CurrentPort to build the URL.
        Program.Load()
        Dim req As HttpWebRequest = WebRequest.Create("http://127.0.0.1:" & vMixMain.CurrentPort & path)
        Dim res As HttpWebResponse
        ' GetResponse throws a WebException for error statuses such as 404 or 500, so its Response
        ' is used to let tests assert those codes; exceptions without a response still propagate.
        Try
            res = req.GetResponse()
        Catch ex As WebException When ex.Response IsNot Nothing
            res = ex.Response
        End Try
        Using sr As New IO.StreamReader(res.GetResponseStream())
            Return Tuple.Create(CInt(res.StatusCode), sr.ReadToEnd())
        End Using
    End Function

    ''' <summary>
    ''' Multiline makes ^ match at every line start, so this counts lines beginning with the escaped
    ''' call text; for example, three lines starting with "prependRow(" give 3.
    ''' </summary>
    Private Function Count(script As String, call_ As String) As Integer
        Return Regex.Matches(script, "^" & Regex.Escape(call_), RegexOptions.Multiline).Count
    End Function

    <Fact>
    Public Sub PageComesDarkOrLightWithItsScriptsStylesAndImages()
        ' Without a theme parameter the page is dark, while theme=a gives the light one.
        Dim dark As String = [Get]("/").Item2
        Assert.Contains("background-color: #162E70;", dark)
        Assert.Contains(">Turn on Light Mode</a>", dark)
        Assert.Contains("<div data-role=""page"" data-theme=""b"">", dark)
        Dim light As String = [Get]("/?theme=a").Item2
        Assert.Contains("background-color: #CCFFFF;", light)
        Assert.Contains(">Turn on Dark Mode</a>", light)
        Assert.Contains("<div data-role=""page"" data-theme=""a"">", light)

        ' Every root-relative src or href up to a quote or '?' is fetched, so query strings are
        ' dropped before checking for 200.
        For Each path As String In Regex.Matches(dark, "(?:src|href)=""(/[^""?]+)""").Cast(Of Match).Select(Function(m) m.Groups(1).Value)
            Assert.Equal(200, [Get](path).Item1)
        Next
        For Each path As String In {"/green.png", "/orange.png", "/logosmall.png", "/Demo.png", "/stylesheets/images/ajax-loader.gif"}
            Assert.Equal(200, [Get](path).Item1)
        Next
        Assert.StartsWith("/*! jQuery v1.10.2", [Get]("/scripts/jquery-1.10.2.min.js").Item2)
        ' An unknown file answers 404, which reaches here through the catch in Get.
        Assert.Equal(404, [Get]("/nothing.png").Item1)
    End Sub

    <Fact>
    Public Sub UpdateSendsPagesOfTwentyAndOnlyTheRowsASessionLacks()
        Dim demo As vMixDataSource = Program.Demo()
        ' Updates run 45 times before up to 45 items are taken, and the empty queue is then filled
        ' with just those rows.
        For i As Integer = 1 To 45
            demo.Update()
        Next
        vMixMain.ClearQueue()
        Dim rows As vMixDataRow() = demo.Items.Take(45).ToArray()
        For Each r As vMixDataRow In rows
            vMixMain.AddToQueue(r.ID)
        Next
        Try
            Dim first As String = [Get]("/update.aspx?sessionID=paging&queue=true&page=1").Item2
            Assert.Equal(1, Count(first, "setHead("))
            Assert.Equal(1, Count(first, "clearRows();"))
            Assert.Equal(20, Count(first, "prependRow("))
            ' 45 queued rows at 20 per page give 3 pages, so page 1 carries 20 rows.
            Assert.EndsWith("setPaging(3,20);", first)
            Assert.Contains("id=\u0027data" & rows(0).ID & "\u0027", first)
            Assert.Contains("display:block", first)

            ' The same session asks again and already holds page 1, so no rows and no clearRows
            ' are sent.
            Dim again As String = [Get]("/update.aspx?sessionID=paging&queue=true&page=1").Item2
            Assert.Equal(0, Count(again, "prependRow("))
            Assert.Equal(0, Count(again, "clearRows();"))

            ' A fresh session on page 3 gets the remaining 45 − 40 = 5 rows.
            Assert.Equal(5, Count([Get]("/update.aspx?sessionID=page3&queue=true&page=3").Item2, "prependRow("))
            ' The filter is the first row's FromName in upper case, and exactly one matching row
            ' is expected.
            Dim filtered As String = [Get]("/update.aspx?sessionID=filter&queue=true&filter=" & rows(0)("FromName").ToString().ToUpper()).Item2
            Assert.Equal(1, Count(filtered, "prependRow("))
        Finally
            vMixMain.ClearQueue()
        End Try
    End Sub

    <Fact>
    Public Sub SendAddsRemovesPreviewsAndClearsTheQueue()
        Dim row As vMixDataRow = Program.Demo().Items(0)
        ' Sending needs a selected title (the next test gets "Title Not Selected" without one), so
        ' this waits until one exists.
        Program.WaitFor(Function() vMixMain.SelectedTitle IsNot Nothing)
        Assert.Equal("Data Added", [Get]("/send.aspx?ID=" & row.ID & "&add=1").Item2)
        Assert.True(vMixMain.Queued(row.ID))
        Assert.Equal("Data Removed", [Get]("/send.aspx?ID=" & row.ID & "&remove=1").Item2)
        Assert.False(vMixMain.Queued(row.ID))
        Assert.Equal("Data Sent", [Get]("/send.aspx?ID=" & row.ID).Item2)
        Assert.Contains("<td>" & row("FromName").ToString() & "</td>", [Get]("/preview.aspx?ID=" & row.ID).Item2)
        ' A preview of an unknown ID answers an empty body.
        Assert.Equal("", [Get]("/preview.aspx?ID=none").Item2)

        vMixMain.AddToQueue(row.ID)
        Assert.Equal(200, [Get]("/clearqueue.aspx").Item1)
        Assert.Empty(vMixMain.GetAllData(True))
    End Sub

    <Fact>
    Public Sub SendWithoutAnIDOrATitleAnswersAnError()
        Dim row As vMixDataRow = Program.Demo().Items(0)
        ' With no ID the answer is 500 "Null ID", before any title is needed.
        Assert.Equal(Tuple.Create(500, "Null ID"), [Get]("/send.aspx"))
        Program.WaitFor(Function() vMixMain.SelectedTitle IsNot Nothing)
        Dim title As vMixInput = vMixMain.SelectedTitle
        ' The title is cleared only for this request and restored in Finally so other tests keep
        ' it.
        vMixMain.SelectedTitle = Nothing
        Try
            Assert.Equal(Tuple.Create(500, "Title Not Selected"), [Get]("/send.aspx?ID=" & row.ID))
        Finally
            vMixMain.SelectedTitle = title
        End Try
    End Sub

    <Fact>
    Public Sub SavedFacebookAndBlueskyRowsComeBackWithAPreview()
        Program.Load()
        Dim settings = Global.lanviNix.My.MySettings.Default
        vMixMain.ClearQueue()
        ' LoadQueue reads rows from the QueueXML setting; here one is marked Facebook and one
        ' Bluesky.
        settings.QueueXML = "<rows><row id='fb-saved'><source>Facebook</source><item name='FromName'>Ann</item></row>" &
                            "<row id='bs-saved'><source>Bluesky</source><item name='FromName'>Bob</item></row></rows>"
        Try
            vMixMain.LoadQueue()
            Assert.Contains("<td>Ann</td>", [Get]("/preview.aspx?ID=fb-saved").Item2)
            Assert.Contains("<td>Bob</td>", [Get]("/preview.aspx?ID=bs-saved").Item2)
        Finally
            vMixMain.ClearQueue()
            ' The setting is emptied again so later loads don't bring these rows back.
            settings.QueueXML = ""
        End Try
    End Sub

    <Fact>
    Public Sub PostWithABodyOfMultiByteCharactersIsAnswered()
        Program.Load()
        ' UTF-8 sends "été" as multi-byte characters, and the POST still gets the default dark
        ' page.
        Using c As New WebClient With {.Encoding = Text.Encoding.UTF8}
            Assert.Contains("Turn on Light Mode", c.UploadString("http://127.0.0.1:" & vMixMain.CurrentPort & "/", "name=été"))
        End Using
    End Sub

    <Fact>
    Public Sub OAuthCallbackAnswersTheLoginPage()
        ' A Code parameter gives the completed page, while its absence gives the failure message.
        Assert.Contains("Login process completed", [Get]("/oauth?Code=x").Item2)
        Assert.Contains("Login failed, please try logging in again.", [Get]("/oauth").Item2)
    End Sub

End Class
