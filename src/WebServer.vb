' Serves the browser front end over HTTP: WebServer wraps a SimpleWebServer and answers each
' RequestReceived event by routing the lowercased path to embedded resources, page builders,
' action endpoints or image lookups on vMixMain. Handlers set a status code and content type on
' the request args before writing the body, and any exception in a handler becomes a 500 response
' carrying its message. The update endpoint keeps per-session state in vMixMain.Sessions, so each
' poll returns JavaScript that adds only rows that session has not yet received.
' WebServerException is a plain message-carrying exception.
Imports System.IO
Imports System.Text

''' <summary>
''' Exception carrying only a message, passed straight to the base Exception constructor.
''' </summary>
Friend Class WebServerException
    Inherits Exception

    Public Sub New(message As String)
        MyBase.New(message)

    End Sub
End Class

Friend Class WebServer
    Implements IDisposable

    ''' <summary>
    ''' WithEvents lets m_Server_RequestReceived handle every request this server raises; it is
    ''' created in New and disposed in Dispose.
    ''' </summary>
    Private WithEvents m_Server As SimpleWebServer
    ''' <summary>
    ''' Kept only so GetURL can build the address clients use.
    ''' </summary>
    Private m_Port As Integer

    ''' <summary>
    ''' Encodes the bitmap to PNG in memory and hands the bytes to the byte-array overload, which
    ''' sets status and type.
    ''' </summary>
    Private Sub _WriteImage(e As SimpleWebServerRequestArgs, img As Bitmap)
        Using m As New IO.MemoryStream
            img.Save(m, Drawing.Imaging.ImageFormat.Png)
            _WriteImage(e, m.ToArray)
        End Using
    End Sub

    ''' <summary>
    ''' These byte writers differ only in the content type they send; the bytes are written
    ''' unchanged.
    ''' </summary>
    Private Sub _WriteGif(e As SimpleWebServerRequestArgs, b As Byte())
        e.ResponseCode = "200 OK"
        e.ResponseContentType = "image/gif"
        e.WriteByte(b)
    End Sub

    Private Sub _WriteJPG(e As SimpleWebServerRequestArgs, jpg As Byte())
        e.ResponseCode = "200 OK"
        e.ResponseContentType = "image/jpeg"
        e.WriteByte(jpg)
    End Sub

    Private Sub _WriteImage(e As SimpleWebServerRequestArgs, b As Byte())
        e.ResponseCode = "200 OK"
        e.ResponseContentType = "image/png"
        e.WriteByte(b)
    End Sub

    ''' <summary>
    ''' Icons are saved to a memory stream in their own format and sent as image/x-icon.
    ''' </summary>
    Private Sub _WriteIcon(e As SimpleWebServerRequestArgs, img As Icon)
        Using m As MemoryStream = New MemoryStream
            img.Save(m)
            e.ResponseCode = "200 OK"
            e.ResponseContentType = "image/x-icon"
            e.WriteByte(m.ToArray)
        End Using
    End Sub

    Private Sub _WriteCSS(e As SimpleWebServerRequestArgs, text As String)
        e.ResponseCode = "200 OK"
        e.ResponseContentType = "text/css"
        e.WriteString(text)
    End Sub

    ''' <summary>
    ''' Used when an unknown .jpg or image path resolves to Nothing on vMixMain.
    ''' </summary>
    Private Sub _404(e As SimpleWebServerRequestArgs)
        e.ResponseCode = "404 Not Found"
        e.ResponseContentType = "text/html"
        e.WriteString("The requested resource could not be found.")
    End Sub

    ''' <summary>
    ''' Routes one request by path; each case writes a complete response on e.
    ''' </summary>
    Private Sub m_Server_RequestReceived(sender As Object, e As SimpleWebServerRequestArgs) Handles m_Server.RequestReceived
        Try
            ' Lowercasing makes routes case-insensitive, and trimming one trailing slash lets
            ' "/oauth/" match "/oauth" and turns the root "/" into the empty string matched below.
            Dim u = e.URL.AbsolutePath.ToLower
            If u.EndsWith("/") Then u = u.Substring(0, u.Length - 1)
            Select Case u
                Case "/logosmall.png"
                    _WriteImage(e, My.Resources.logosmall)
                Case "/green.png"
                    _WriteImage(e, My.Resources.green)
                Case "/orange.png"
                    _WriteImage(e, My.Resources.orange)
                ' Embedded script and stylesheet resources are written as text with their
                ' JavaScript or CSS content type.
                Case "/scripts/jquery-1.10.2.min.js"
                    e.ResponseCode = "200 OK"
                    e.ResponseContentType = "application/javascript"
                    e.WriteString(My.Resources.jquery_1_10_2_min_js)
                Case "/scripts/jquery.mobile-1.4.0.min.js"
                    e.ResponseCode = "200 OK"
                    e.ResponseContentType = "application/javascript"
                    e.WriteString(My.Resources.jquery_mobile_1_4_0_min_js)
                Case "/stylesheets/jquery.mobile-1.4.0.min.css"
                    e.ResponseCode = "200 OK"
                    e.ResponseContentType = "text/css"
                    e.WriteString(My.Resources.jquery_mobile_1_4_0_min_css)
                Case "/scripts/jquery-3.7.1.min.js"
                    e.ResponseCode = "200 OK"
                    e.ResponseContentType = "application/javascript"
                    e.WriteString(My.Resources.jquery_3_7_1_min_js)
                Case "/scripts/jquery.mobile-1.5.0-rc1.min.js"
                    e.ResponseCode = "200 OK"
                    e.ResponseContentType = "application/javascript"
                    e.WriteString(My.Resources.jquery_mobile_1_5_0_rc1_min_js)
                Case "/stylesheets/jquery.mobile-1.5.0-rc1.min.css"
                    e.ResponseCode = "200 OK"
                    e.ResponseContentType = "text/css"
                    e.WriteString(My.Resources.jquery_mobile_1_5_0_rc1_min_css)
                Case "/stylesheets/images/ajax-loader.gif"
                    _WriteGif(e, My.Resources.ajax_loader_gif)
                ' Root page: status and type are set here because _Main writes only the body.
                Case ""
                    e.ResponseCode = "200 OK"
                    e.ResponseContentType = "text/html"
                    _Main(e)
                Case "/update.aspx"
                    _Update(e)
                Case "/send.aspx"
                    _Send(e)
                Case "/preview.aspx"
                    _Preview(e)
                Case "/clearqueue.aspx"
                    _ClearQueue(e)
                Case "/favicon.ico"
                    _WriteIcon(e, My.Resources.lanvinixicon)
                Case "/oauth"
                    _OAuth(e)
                ' Any other path is treated as an image name: .jpg paths go to GetJpegFromURL as
                ' raw JPEG bytes, others to GetSourceImageFromURL as a bitmap re-encoded to PNG;
                ' Nothing from either gives a 404.
                Case Else
                    If u.EndsWith(".jpg") Then
                        Dim jpeg = vMixMain.GetJpegFromURL(u)
                        If jpeg IsNot Nothing Then
                            _WriteJPG(e, jpeg)
                        Else
                            _404(e)
                        End If
                    Else
                        Dim img = vMixMain.GetSourceImageFromURL(u)
                        If img IsNot Nothing Then
                            _WriteImage(e, img)
                        Else
                            _404(e)
                        End If
                    End If
            End Select
        Catch ex As Exception
            ' Exceptions from any handler, including the vMixException thrown by _Send, become a
            ' 500 whose body is the exception text; the inner Try discards a failure while writing
            ' that response, so the event handler itself does not throw.
            Try
                e.ResponseCode = "500 Internal Server Error"
                e.ResponseContentType = "text/html"
                e.WriteString(ex.Message)
            Catch

            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Default page loaded from resources and themed by string replacement: only ?theme=a keeps the
    ''' light markup and offers a dark-mode link, while any other value or no theme swaps the light
    ''' background colour for a dark one and offers a light-mode link. Each replacement only acts if
    ''' its exact marker or style text exists in the resource.
    ''' </summary>
    Private Sub _Main(e As SimpleWebServerRequestArgs)
        Dim strDefaultPage As String = My.Resources.default_htm
        Dim qs = System.Web.HttpUtility.ParseQueryString(e.URL.Query)
        If Not qs("theme") Is Nothing Then
            If qs("theme") = "a" Then
                strDefaultPage = strDefaultPage.Replace("<!--ThemeControls-->", "<a href=""/?theme=b"" rel=""external"">Turn on Dark Mode</a>")
                strDefaultPage = strDefaultPage.Replace("<div data-role=""page"" data-theme=""b"">", "<div data-role=""page"" data-theme=""a"">")
            Else
                strDefaultPage = strDefaultPage.Replace("<!--ThemeControls-->", "<a href=""/?theme=a"" rel=""external"">Turn on Light Mode</a>")
                strDefaultPage = strDefaultPage.Replace("background-color: #CCFFFF;", "background-color: #162E70;")
            End If
        Else
            strDefaultPage = strDefaultPage.Replace("<!--ThemeControls-->", "<a href=""/?theme=a"" rel=""external"">Turn on Light Mode</a>")
            strDefaultPage = strDefaultPage.Replace("background-color: #CCFFFF;", "background-color: #162E70;")
        End If
        e.WriteString(strDefaultPage)
    End Sub

    ''' <summary>
    ''' Clears the queue on vMixMain and returns an empty no-cache body.
    ''' </summary>
    Private Sub _ClearQueue(e As SimpleWebServerRequestArgs)
        e.ResponseCode = "200 OK"
        e.ResponseContentType = "text/html"
        e.CacheControl = "no-cache"
        vMixMain.ClearQueue()
    End Sub

    ''' <summary>
    ''' Receives the login redirect on /oauth: the code and state query values go to
    ''' calneRelCloud.OAuthClientLoopback whether or not a code came back, and the page reports
    ''' success only when the code is non-empty.
    ''' </summary>
    Private Sub _OAuth(e As SimpleWebServerRequestArgs)
        e.ResponseCode = "200 OK"
        e.ResponseContentType = "text/html"
        e.CacheControl = "no-cache"
        Dim qs = System.Web.HttpUtility.ParseQueryString(e.URL.Query)
        Dim strCode As String = qs("Code")
        Dim strMessage As String = "Login process completed, please see the application for further instructions."
        If String.IsNullOrEmpty(strCode) Then strMessage = "Login failed, please try logging in again."
        calneRelCloud.OAuthClientLoopback.LoopbackReceived(strCode, qs("state"))
        e.WriteString("<html>")
        e.WriteString("<head>")
        e.WriteString("<title>vMix Login</title>")
        e.WriteString("</head>")
        e.WriteString("<body>")
        e.WriteString("<span style=""font-family: sans-serif; font-size: 14px; font-weight: bold;"">" & strMessage & "</span>")
        e.WriteString("</body>")
        e.WriteString("</html>")
    End Sub

    ''' <summary>
    ''' Writes the preview for each row from GetAllData(False) whose ID matches ?ID; no ID or no
    ''' match returns an empty 200 body.
    ''' </summary>
    Private Sub _Preview(e As SimpleWebServerRequestArgs)
        e.ResponseCode = "200 OK"
        e.ResponseContentType = "text/html"
        e.CacheControl = "no-cache"
        Dim qs = System.Web.HttpUtility.ParseQueryString(e.URL.Query)
        If Not qs("ID") Is Nothing Then
            For Each row In vMixMain.GetAllData(False)
                If row.ID = qs("ID") Then
                    e.WriteString(row.GetPreview())
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Action endpoint for a row ID: add takes precedence over remove, and without either the row
    ''' is sent, which needs a selected title. A missing ID or title throws, and the request handler
    ''' turns that into a 500 with the message.
    ''' </summary>
    Private Sub _Send(e As SimpleWebServerRequestArgs)
        e.ResponseCode = "200 OK"
        e.ResponseContentType = "text/html"
        e.CacheControl = "no-cache"
        Dim qs = System.Web.HttpUtility.ParseQueryString(e.URL.Query)
        If Not qs("ID") Is Nothing Then
            If qs("add") IsNot Nothing Then
                vMixMain.AddToQueue(qs("ID"))
                e.WriteString("Data Added")
            ElseIf qs("remove") IsNot Nothing Then
                vMixMain.RemoveFromQueue(qs("ID"))
                e.WriteString("Data Removed")
            Else
                If Not vMixMain.SelectedTitle Is Nothing Then
                    vMixMain.Send(qs("ID"))
                    e.WriteString("Data Sent")
                Else
                    Throw New vMixException("Title Not Selected")
                End If
            End If
        Else
            Throw New vMixException("Null ID")
        End If
    End Sub

    ''' <summary>
    ''' Polling endpoint returning JavaScript for the client page to run. The session for ?sessionID
    ''' remembers which row IDs it already received, so each call emits prependRow only for new rows
    ''' on the requested page; when UpdateHash reports the list changed other than by rows added at
    ''' the front, the header is rebuilt and rows are cleared first. An empty sessionID returns an
    ''' empty script.
    ''' </summary>
    Private Sub _Update(e As SimpleWebServerRequestArgs)
        e.ResponseCode = "200 OK"
        e.ResponseContentType = "application/javascript"
        e.CacheControl = "no-cache"
        Dim qs = System.Web.HttpUtility.ParseQueryString(e.URL.Query)
        Dim sessionID = qs("sessionID")

        If Not String.IsNullOrEmpty(sessionID) Then
            Dim session As vMixSession = Nothing
            ' Sessions is shared across concurrent requests, so lookup and creation happen under
            ' its lock; a new session ID gets a fresh session on first use.
            SyncLock vMixMain.Sessions
                If vMixMain.Sessions.ContainsKey(sessionID) Then
                    session = vMixMain.Sessions(sessionID)
                Else
                    session = New vMixSession(sessionID)
                    vMixMain.Sessions.Add(sessionID, session)
                End If
            End SyncLock
            If Not session Is Nothing Then

                Dim strFilter As String = "*"
                ' The filter is wrapped in asterisks, so "abc" becomes "*abc*"; no filter passes
                ' "*".
                If Not String.IsNullOrEmpty(qs("filter")) Then strFilter = "*" & qs("filter") & "*"

                Dim queueOnly As Boolean = False
                ' Only the value "true", in any letter case, restricts the list to queued rows.
                If Not String.IsNullOrEmpty(qs("queue")) AndAlso qs("queue").ToLower = "true" Then queueOnly = True

                Dim newdata = vMixMain.GetAllDataFiltered(strFilter, queueOnly)
                ' Must run before HasPreviousChanged is read below, since it sets that flag and
                ' may clear the sent IDs.
                session.UpdateHash(newdata)
                Dim cols = vMixMain.GetAllVisibleItemNames

                Dim pageNumber As Integer = 0
                Dim startPos As Integer = 0
                Dim rowsPerPage = 20
                Dim totalPages As Integer = 1

                ' Counts pages of 20, with at least one: 45 rows loops 45 to 25 to 5, giving 3
                ' pages, while 0 to 20 rows give 1.
                Dim rowsToProcess As Integer = newdata.Length
                While rowsToProcess > rowsPerPage
                    totalPages += 1
                    rowsToProcess -= rowsPerPage
                End While

                ' Page numbers are 1-based; a missing, unparsable or zero page stays on the first
                ' page. Page 3 of 45 rows starts at index 40.
                If Not String.IsNullOrEmpty(qs("page")) Then
                    Integer.TryParse(qs("page"), pageNumber)
                    If pageNumber <> 0 Then
                        startPos = (pageNumber - 1) * rowsPerPage
                    End If
                End If

                ' Last index on the page, clipped to the data: page 3 of 45 rows gives
                ' Math.Min(60, 45) - 1 = 44, and page 1 gives 19.
                Dim endPos As Integer = Math.Min(startPos + rowsPerPage, newdata.Length) - 1

                ' Header cells are HTML-encoded, then the whole markup is
                ' JavaScript-string-encoded to sit inside setHead's quoted argument; the leading
                ' empty header matches the status icon column.
                If session.HasPreviousChanged Then
                    Dim h = New StringBuilder
                    h.Append("<tr>")
                    h.Append("<th> </th>")
                    For Each c In cols
                        h.Append("<th>" & System.Web.HttpUtility.HtmlEncode(c) & "</th>")
                    Next
                    h.Append("</tr>")
                    e.WriteString("setHead(""" & _Escape(h.ToString) & """);" & vbNewLine)
                    e.WriteString("clearRows();" & vbNewLine)
                End If
                ' Walks the page backwards because each row is prepended: with indexes 0 to 19,
                ' row 19 goes in first and row 0 ends on top, keeping the list order.
                For i As Integer = endPos To startPos Step -1
                    Dim row = newdata(i)
                    ' Rows this session already received are skipped; session.Add below records
                    ' each row once its script is written.
                    If Not session.Contains(row.ID) Then
                        Dim d = New StringBuilder
                        Dim strAttrID As String = System.Web.HttpUtility.HtmlEncode(row.ID)
                        ' The ID inside the sendRow call is JavaScript-encoded for the string
                        ' literal and then HTML-encoded for the attribute around it.
                        d.Append("<tr id='data" & strAttrID & "' onclick=""sendRow('" & System.Web.HttpUtility.HtmlEncode(System.Web.HttpUtility.JavaScriptStringEncode(row.ID)) & "');"">")
                        Dim v As String = "none"
                        ' Queued rows show the orange icon; the green icon is written hidden.
                        If vMixMain.Queued(row.ID) Then v = "block"
                        d.Append("<td width=10><img src='green.png' id='sent" & strAttrID & "' style='display:none'/><img src='orange.png' id='approved" & strAttrID & "' style='display:" & v & "'/></td>")
                        For Each c In cols
                            Dim val = row.Item(c)
                            If Not val Is Nothing Then
                                ' Image columns become 48-pixel thumbnails; dates carry a full
                                ' timestamp in data-date beside a short day-month-year label;
                                ' other values are cleaned, limited by StringHelper and encoded.
                                If row.IsImage(c) Then
                                    d.Append("<td width=48><img src='" & System.Web.HttpUtility.HtmlEncode(_FormatPhotoURL(val.ToString)) & "' width=48 height=48 /></td>")
                                ElseIf TypeOf val Is Date Then
                                    Dim dt = CDate(val)
                                    d.Append("<td data-date='" & dt.ToString("ddd, d MMM yyyy HH:mm:ss zzz") & "'>" & _HTMLEncode(dt.ToString("dd MMM yyyy")) & "</td>")
                                Else
                                    Dim strVal As String = _HTMLEncode(StringHelper.Limit(StringHelper.Cleanup(val.ToString)))
                                    ' The Message column also gets the row's bold prefix and, when
                                    ' the Photo item is set, a thumbnail beneath it.
                                    If c = "Message" Then
                                        Dim strPrefix As String = row.GetMessagePrefix
                                        If Not String.IsNullOrEmpty(strPrefix) Then strVal = "<strong>" & strPrefix & "</strong>&nbsp;" & strVal
                                        Dim strPhoto As String = CStr(row.Item("Photo"))
                                        If Not String.IsNullOrEmpty(strPhoto) Then
                                            strVal &= "<br /><img width=""48"" height=""48"" src=""" & System.Web.HttpUtility.HtmlEncode(_FormatPhotoURL(strPhoto)) & """/>"
                                        End If
                                    End If
                                    d.Append("<td>" & strVal & "</td>")
                                End If
                            Else
                                d.Append("<td>&nbsp;</td>")
                            End If
                        Next
                        d.Append("</tr>")
                        e.WriteString("prependRow(""" & _Escape(d.ToString) & """);" & vbNewLine)
                        session.Add(row.ID)
                    End If
                Next
                ' Sent after the rows on every call, followed by setPaging with the page count and
                ' page size.
                e.WriteString("updateTimes();" & vbNewLine)
                e.WriteString("setPaging(" & totalPages & "," & rowsPerPage & ");")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Strips vMixMain.LocalURL from the front of a photo URL so the browser requests it from this
    ''' server as a relative path; other URLs and Nothing pass through unchanged.
    ''' </summary>
    Private Function _FormatPhotoURL(url As String) As String
        If Not url Is Nothing Then
            If url.StartsWith(vMixMain.LocalURL) Then
                url = url.Substring(vMixMain.LocalURL.Length)
            End If
        End If
        Return url
    End Function

    ''' <summary>
    ''' Encodes every character, not just special ones, as a numeric entity: the string is converted
    ''' to UTF-32 and each 4-byte unit is read as one code point, so "A&lt;" becomes
    ''' "&amp;#65;&amp;#60;" and characters beyond the basic plane stay a single entity. Null or
    ''' empty gives an empty string.
    ''' </summary>
    Private Function _HTMLEncode(data As String) As String
        If Not String.IsNullOrEmpty(data) Then
            Dim result As New System.Text.StringBuilder
            Dim _bytes As Byte() = System.Text.Encoding.UTF32.GetBytes(data)

            For i As Integer = 0 To _bytes.Length - 1 Step 4
                Dim val As UInteger = BitConverter.ToUInt32(_bytes, i)
                result.Append("&#" & val & ";")
            Next i

            Return result.ToString
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Makes markup fit inside the double-quoted JavaScript string arguments written by _Update.
    ''' </summary>
    Private Function _Escape(data As String) As String
        Return System.Web.HttpUtility.JavaScriptStringEncode(data)
    End Function

    ''' <summary>
    ''' The SimpleWebServer is created here; because m_Server is WithEvents, assigning it attaches
    ''' the request handler.
    ''' </summary>
    Public Sub New(port As Integer)
        m_Port = port
        m_Server = New SimpleWebServer(port)
    End Sub

    ''' <summary>
    ''' Address for other devices to reach this server, falling back to the loopback address if the
    ''' local IP lookup throws.
    ''' </summary>
    Public Function GetURL() As String
        Dim ip = "127.0.0.1"
        Try
            ip = NetworkHelper.GetBestLocalIPAddress()
        Catch ex As Exception

        End Try
        Return "http://" & ip & ":" & m_Port
    End Function

#Region " IDisposable Support "
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only an explicit Dispose call releases the SimpleWebServer; the flag is set on any call,
        ' so later calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                m_Server.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
