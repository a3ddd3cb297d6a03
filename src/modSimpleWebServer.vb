Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Web
Imports System.Threading

''' <summary>
''' Carries the parsed request to RequestReceived handlers, which fill the response fields; these
''' start as an empty 404 text/html reply cached for 7200 seconds, which is what a request no
''' handler answers gets.
''' </summary>
Friend Class SimpleWebServerRequestArgs
    Inherits EventArgs

    Private m_URL As Uri
    Private m_RemoteEndPoint As EndPoint
    Private m_ResponseCode As String = "404 Not Found"
    ''' <summary>
    ''' Handlers append to it; _SendResponse rewinds it and copies it to the socket.
    ''' </summary>
    Private m_ResponseBody As New MemoryStream
    Private m_ResponseContentType As String = "text/html"
    Private m_CacheControl As String = "max-age=7200, public"
    Private m_Method As String = "GET"
    Private m_RequestBody As StringBuilder
    Private m_RequestHeaders As System.Collections.Specialized.NameValueCollection

    Public ReadOnly Property URL As Uri
        Get
            Return m_URL
        End Get
    End Property

    Public ReadOnly Property RequestHeaders As System.Collections.Specialized.NameValueCollection
        Get
            Return m_RequestHeaders
        End Get
    End Property


    ''' <summary>
    ''' Parses the request body as URL-encoded form fields; an empty body gives an empty collection.
    ''' </summary>
    Public Function GetForm() As System.Collections.Specialized.NameValueCollection
        Return HttpUtility.ParseQueryString(m_RequestBody.ToString)
    End Function


    Public Sub New(ByVal remoteEndPoint As IPEndPoint, ByVal method As String, ByVal u As Uri, ByVal body As StringBuilder, ByVal headers As System.Collections.Specialized.NameValueCollection)
        m_URL = u
        m_RemoteEndPoint = remoteEndPoint
        m_Method = method
        m_RequestBody = body
        m_RequestHeaders = headers
    End Sub

    Public ReadOnly Property RemoteEndPoint As IPEndPoint
        Get
            Return CType(m_RemoteEndPoint, System.Net.IPEndPoint)
        End Get
    End Property

    Public Property CacheControl As String
        Get
            Return m_CacheControl
        End Get
        Set
            m_CacheControl = Value
        End Set
    End Property


    Public ReadOnly Property Method As String
        Get
            Return m_Method
        End Get
    End Property

    Public Property ResponseCode As String
        Get
            Return m_ResponseCode
        End Get
        Set
            m_ResponseCode = Value
        End Set
    End Property

    Public ReadOnly Property ResponseBody As IO.MemoryStream
        Get
            Return m_ResponseBody
        End Get
    End Property

    Public Property ResponseContentType As String
        Get
            Return m_ResponseContentType
        End Get
        Set
            m_ResponseContentType = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes UTF-8 text, matching the charset _SendResponse adds for HTML and JavaScript; the
    ''' writer is flushed but not disposed, so the stream stays open and later writes append.
    ''' </summary>
    Public Sub WriteString(s As String)
        Dim sw As New StreamWriter(m_ResponseBody)
        sw.Write(s)
        sw.Flush()
    End Sub

    Public Sub WriteByte(b() As Byte)
        m_ResponseBody.Write(b, 0, b.Length)
    End Sub

End Class

''' <summary>
''' Listens on one port for IPv4 and, where supported, IPv6; a background thread accepts
''' connections, each served on the thread pool, and each GET or POST is raised as RequestReceived
''' and answered from the handler's arguments.
''' </summary>
Friend Class SimpleWebServer
    Implements IDisposable

    ''' <summary>
    ''' Slot 0 is IPv4, slot 1 IPv6 or Nothing when the OS lacks it; every loop skips Nothing.
    ''' </summary>
    Private m_Listeners(1) As TcpListener
    Private m_Thread As Thread
    Private m_Exit As Boolean
    Private m_Port As Integer

    Public Sub New(port As Integer)
        m_Port = port
        m_Exit = False
        m_Listeners(0) = New TcpListener(IPAddress.Any, m_Port)
        If (Net.Sockets.Socket.OSSupportsIPv6) Then
            m_Listeners(1) = New TcpListener(IPAddress.IPv6Any, m_Port)
            ' IPv6 only, as Windows makes it by default; on Linux it would also take IPv4 and clash
            ' with the first listener's port.
            m_Listeners(1).Server.SetSocketOption(SocketOptionLevel.IPv6, SocketOptionName.IPv6Only, True)
        End If
        ' Listening starts here, so requests arriving before a handler is attached get the default
        ' 404.
        m_Thread = New Threading.Thread(AddressOf _Thread)
        m_Thread.Start()
    End Sub

    Public Event RequestReceived(ByVal sender As Object, ByVal e As SimpleWebServerRequestArgs)

    ''' <summary>
    ''' Writes the status line and headers as text and flushes them so they precede the body, then
    ''' copies the body; the writer is not disposed, so the connection stays open for the next
    ''' request.
    ''' </summary>
    Private Sub _SendResponse(ByVal responseCode As String, ByVal responseBody As IO.Stream, ByVal responseContentType As String, ByVal cacheControl As String, s As IO.Stream)
        Dim sw As New StreamWriter(s)

        sw.WriteLine("HTTP/1.1 " & responseCode)
        sw.WriteLine("Content-Length: " & responseBody.Length)
        If responseContentType = "text/html" Then
            responseContentType = "text/html; charset=utf-8"
        ElseIf responseContentType = "application/javascript" Then
            responseContentType = "application/javascript; charset=utf-8"
        End If
        sw.WriteLine("Content-Type: " & responseContentType)
        If Not String.IsNullOrEmpty(cacheControl) Then sw.WriteLine("Cache-Control: " & cacheControl)
        sw.WriteLine("Connection: Keep-Alive")
        sw.WriteLine()
        sw.Flush()

        ' Handler writes leave the position at the end.
        responseBody.Position = 0
        Do
            Dim b(4096) As Byte
            Dim r As Integer = responseBody.Read(b, 0, b.Length)
            If r = 0 Then Exit Do
            s.Write(b, 0, r)
        Loop
        s.Flush()
    End Sub

    Private Sub _ParseRequest(ByVal remoteEndPoint As IPEndPoint, ByVal method As String, ByVal u As Uri, ByVal body As StringBuilder, response As IO.Stream, headers As System.Collections.Specialized.NameValueCollection)
        ' Only GET and POST reach handlers; other methods get an empty 405, and a request line
        ' without a URL gets an empty 400.
        If method = "GET" Or method = "POST" Then
            If u IsNot Nothing Then
                Dim e As New SimpleWebServerRequestArgs(remoteEndPoint, method, u, body, headers)
                RaiseEvent RequestReceived(Me, e)
                _SendResponse(e.ResponseCode, e.ResponseBody, e.ResponseContentType, e.CacheControl, response)
            Else
                _SendResponse("400 Bad Request", New MemoryStream(0), "text/html", "", response)
            End If
        Else
            _SendResponse("405 Method Not Allowed", New MemoryStream(0), "text/html", "", response)
        End If
    End Sub

    ''' <summary>
    ''' Serves one connection: reads a request line, headers up to a blank line, then a body by
    ''' Content-Length, dispatches, and repeats until the client closes or m_Exit is set; the 30 s
    ''' timeouts make an idle read throw, which closes the connection.
    ''' </summary>
    Private Sub _ClientThread(ByVal t As TcpClient)
        Try
            t.ReceiveTimeout = 30000
            t.SendTimeout = 30000

            Do Until m_Exit
                Dim sr As New StreamReader(t.GetStream)
                Dim u As Uri = Nothing
                Dim headers As New System.Collections.Specialized.NameValueCollection, method As String = "", body As New StringBuilder
                Do Until m_Exit
                    Dim s As String = sr.ReadLine
                    If s Is Nothing Then Exit Sub
                    If u Is Nothing Then
                        ' Example: "GET /a?b=1 HTTP/1.1" gives method GET, and the path /a?b=1 is
                        ' made absolute against localhost on m_Port; an absolute URL in the
                        ' request line is kept as sent.
                        Dim c() As String = s.Split(" ")
                        method = c(0).ToUpper
                        If c.Length > 1 Then
                            ' Mono takes "/path" for an absolute file URI, which is not the request's URL.
                            If Not Uri.TryCreate(c(1), UriKind.Absolute, u) OrElse u.IsFile Then
                                c(1) = "http://localhost:" & m_Port & c(1)
                                ' An unparsable path leaves the request unanswered; the outer loop
                                ' then reads the next line as a new request line.
                                If Not Uri.TryCreate(c(1), UriKind.Absolute, u) Then Exit Do
                            End If
                        End If
                    Else
                        If String.IsNullOrEmpty(s) Then
                            Dim l As Integer = 0
                            ' The header lookup ignores case; a missing, unparsable or
                            ' non-positive Content-Length means no body is read.
                            If Integer.TryParse(headers.Item("content-length"), l) AndAlso l > 0 Then
                                Dim c(4096) As Char
                                ' Content-Length counts bytes, so the bytes of the characters read
                                ' are counted, and Read takes what has arrived.
                                Dim bytesRead As Integer = 0
                                Do Until m_Exit
                                    ' Example: body "é=1" with Content-Length 4; one Read may
                                    ' return its 3 characters, which are 4 UTF-8 bytes, so reading
                                    ' stops instead of waiting for a fourth character.
                                    Dim n As Integer = Math.Min(c.Length, l - bytesRead)
                                    Dim d As Integer = sr.Read(c, 0, n)
                                    If d = 0 Then Exit Sub
                                    body.Append(c, 0, d)
                                    bytesRead += sr.CurrentEncoding.GetByteCount(c, 0, d)
                                    If bytesRead >= l Then
                                        Exit Do
                                    End If
                                Loop
                            End If
                            ' The response goes on the same network stream; leaving the inner loop
                            ' starts a fresh reader for the next request.
                            _ParseRequest(t.Client.RemoteEndPoint, method, u, body, t.GetStream, headers)
                            Exit Do
                        ElseIf s.Contains(":") Then
                            ' Splits at the first colon only, so "Host: h:8080" gives Host and
                            ' "h:8080"; lines without a colon are ignored, and repeated names are
                            ' combined by the collection.
                            Dim p As String = s.Substring(0, s.IndexOf(":"))
                            Dim v As String = s.Substring(p.Length + 1).Trim()
                            headers.Add(p, v)
                        End If
                    End If
                Loop
            Loop
        Catch ex As Exception
        Finally
            ' Any read error, timeout or handler exception ends the connection here.
            t.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Starts every listener, then polls Pending every 20 ms instead of blocking in Accept so
    ''' m_Exit is seen; on an exception all listeners are stopped and restarted after 5 s.
    ''' </summary>
    Private Sub _Thread()
        Do Until m_Exit
            Try
                For Each l As TcpListener In m_Listeners
                    If l IsNot Nothing Then l.Start()
                Next

                Do Until m_Exit
                    For Each l As TcpListener In m_Listeners
                        If l IsNot Nothing Then
                            If l.Pending Then
                                Dim t As TcpClient = l.AcceptTcpClient
                                ' Each connection runs on a pool thread, so a slow client does not
                                ' hold up accepting.
                                ThreadPool.QueueUserWorkItem(Sub() _ClientThread(t))
                            End If
                        End If
                    Next
                    Threading.Thread.Sleep(20)
                Loop
            Catch ex As Exception
                Threading.Thread.Sleep(5000)
            Finally
                For Each l As TcpListener In m_Listeners
                    If l IsNot Nothing Then
                        l.Stop()
                    End If
                Next
            End Try

        Loop
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ''' <summary>
    ''' Sets the stop flag and waits for the accept thread; client threads are not awaited and stop
    ''' at their next flag check or read timeout.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                m_Exit = True
                m_Thread.Join()
            End If

        End If
        ' Set even when not disposing, so later calls do nothing.
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
