Imports System.Net
Imports System.Web
Imports System.IO
Imports System.Xml

''' <summary>
''' Twitch Chat integration
''' See: https://dev.twitch.tv/docs/irc/guide
''' </summary>
Public Class TwitchChatClient
    Implements IDisposable

    Private Shared m_ClientID As String = "YOUR_TWITCH_CLIENT_ID"

    ''' <summary>
    ''' The queue and the cache are each locked on themselves. Every access to them must take that
    ''' lock.
    ''' </summary>
    Private m_Token As String = ""
    Private m_Login As String = ""
    Private m_Channel As String = ""
    Private WithEvents m_Client As WebSocket2
    Private m_ChatQueue As Queue(Of TwitchChatItem) = New Queue(Of TwitchChatItem)
    Private m_LoginCache As Dictionary(Of String, TwitchChatLogin) = New Dictionary(Of String, TwitchChatLogin)

    Private Const SCOPES As String = "chat:read"
    Private Const PONG As String = "PONG :tmi.twitch.tv"

    ''' <summary>
    ''' Set true on JOIN and false when the socket closes. It is not reset on any other failure.
    ''' </summary>
    Private m_Connected As Boolean
    Private m_ConnectedEvent As Threading.AutoResetEvent

    ''' <summary>
    ''' PRIVMSG = Chat message
    ''' JOIN = User joins the server
    ''' </summary>
    Public Sub New(token As String, channel As String)

        m_Token = token
        ' Lowercased so that JOIN #channel uses one form whatever case was typed.
        m_Channel = channel.ToLower()

        'Validate token
        Me.Validate()

        'Listen for join completion event
        m_ConnectedEvent = New Threading.AutoResetEvent(False)

        ' Validate and the event must come before Connect. SocketReady sends NICK with the m_Login
        ' that Validate fills, and a JOIN reply calls Set on m_ConnectedEvent.
        Try

            'Connect to socket
            m_Client = New WebSocket2(New Uri("wss://irc-ws.chat.twitch.tv:443"))
            ' The constructor then blocks up to 5000 ms for ProcessIRCCommand to see a JOIN.
            m_Client.Connect()

            'Wait for successful connection
            If Not m_ConnectedEvent.WaitOne(5000) Then
                m_Client.Dispose()
                m_Client = Nothing
                Throw New TwitchException("Unable to connect to Twitch Chat, check the login and channel name and try again.")
            End If

        Catch ex As Exception
            ' Every failure inside the Try, the timeout included, ends with this one message. A
            ' token rejected by Validate throws before the Try and keeps its own message. The
            ' socket and the event are released first, since the caller gets no client to dispose.
            Me.Dispose()
            Throw New TwitchException("Unable to connect to Twitch Chat, check the login and channel name and try again.")
        End Try

    End Sub

    ''' <summary>
    ''' Return the next chat on the queue. Null if none. Thread safe
    ''' </summary>
    ''' <returns>The chat item, or null if none are available</returns>
    Public Function GetNextChat() As TwitchChatItem

        ' Never waits for a message. An empty queue gives Nothing at once.
        Dim itm As TwitchChatItem = Nothing

        SyncLock m_ChatQueue
            If m_ChatQueue.Count > 0 Then
                itm = m_ChatQueue.Dequeue()
            End If
        End SyncLock

        Return itm

    End Function

    ''' <summary>
    ''' The cache key is the login exactly as passed, compared with case. The request runs outside
    ''' the lock. If two callers fetch the same login at once, only the first result is cached,
    ''' though each returns its own.
    ''' </summary>
    Public Function GetLogin(szLogin As String) As TwitchChatLogin

        'See if we have it cached
        SyncLock m_LoginCache
            If m_LoginCache.ContainsKey(szLogin) Then
                Return m_LoginCache.Item(szLogin)
            End If
        End SyncLock

        ' The users API takes the token as Bearer. Validate sends the same token with the OAuth
        ' prefix.
        Dim doc As XmlDocument = Me.GetXML("https://api.twitch.tv/helix/users?login=" & HttpUtility.UrlEncode(szLogin), "Bearer")

        'EG: <display_name>...</display_name>
        Dim name As XmlNode = doc.SelectSingleNode("//display_name")

        If name IsNot Nothing Then

            'EG: <profile_image_url>https://static-cdn.jtvnw.net/user-default-pictures/...-profile_image-50x50.jpg</profile_image_url>
            Dim image As XmlNode = doc.SelectSingleNode("//profile_image_url")

            If image IsNot Nothing Then
                Dim Login As TwitchChatLogin = New TwitchChatLogin(szLogin, name.InnerText, image.InnerText)

                SyncLock m_LoginCache
                    If Not m_LoginCache.ContainsKey(szLogin) Then
                        m_LoginCache.Add(szLogin, Login)
                    End If
                End SyncLock

                Return Login

            End If

        End If

        ' A login without both fields is not cached, so the next call requests it again.
        Return Nothing

    End Function

    ''' <summary>
    ''' Returns the refreshed token, not the one from the dialog. Returns an empty string if the
    ''' dialog is cancelled or no token results.
    ''' </summary>
    Friend Shared Function GetToken(Optional typeName As String = "Twitch") As String

        Using auth = New calneRelCloud.OAuthClient(typeName)

            Using frm = New frmOAuth()

                frm.Auth = auth

                If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    If Not String.IsNullOrEmpty(auth.Token) Then

                        Dim t As calneRelCloud.OAuthToken = auth.RefreshToken(auth.Token)
                        If t IsNot Nothing Then

                            Return t.Token

                        End If

                    End If
                End If


            End Using

        End Using

        Return ""

    End Function

    ''' <summary>
    ''' Fills m_Login, which the NICK line needs. An error body has no login field, so a rejected
    ''' token also throws here.
    ''' </summary>
    Private Sub Validate()

        'Find the display name - we use this in case the user changes their capitalization
        Dim name As XmlNode = Me.GetXML("https://id.twitch.tv/oauth2/validate", "OAuth").SelectSingleNode("//login")

        If name IsNot Nothing Then
            m_Login = name.InnerText
        Else
            Throw New TwitchException("Access denied, please try logging in again.")
        End If

    End Sub
    ''' <summary>
    ''' An HTTP error is not thrown. Its response body is parsed instead, so callers get a document
    ''' without the fields they search for. Other exceptions pass up.
    ''' </summary>
    Private Function GetXML(url As String, authType As String) As XmlDocument

        Dim szResult As String = ""

        Try

            Dim c As WebClient = New WebClient() With {.Encoding = System.Text.Encoding.UTF8}
            c.Headers.Add("Authorization: " + authType + " " + m_Token)
            c.Headers.Add("Client-ID: " + m_ClientID)
            szResult = c.DownloadString(url)

        Catch ex As WebException

            Dim resp As HttpWebResponse = CType(ex.Response, HttpWebResponse)
            If resp IsNot Nothing Then
                ' can use ex.Response.Status, .StatusDescription
                Using sr = New StreamReader(resp.GetResponseStream())
                    szResult = sr.ReadToEnd()
                End Using
            End If

        End Try

        Return JSON.ConvertToXML(szResult)

    End Function

    Public Shared Function Login() As String

        Return GetToken()

    End Function

    ''' <summary>
    ''' PASS must go first, then NICK, then JOIN. The token goes with the oauth: prefix.
    ''' </summary>
    Private Sub m_Client_SocketReady(sender As Object, e As EventArgs) Handles m_Client.SocketReady

        'Send the PASS, NICK, etc
        m_Client.SendTextFrame("PASS oauth:" & m_Token & vbNewLine)

        m_Client.SendTextFrame("NICK " & m_Login & vbNewLine)

        m_Client.SendTextFrame("JOIN #" & m_Channel & vbNewLine)

    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ''' <summary>
    ''' Only the first call releases the socket and the event. Later calls do nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)

        If Not Me.disposedValue Then

            If m_Client IsNot Nothing Then
                m_Client.Dispose()
                m_Client = Nothing
            End If

            If Me.m_ConnectedEvent IsNot Nothing Then
                m_ConnectedEvent.Close()
                m_ConnectedEvent = Nothing
            End If

        End If
        disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub
#End Region

    Private Sub m_Client_TextReceived(sender As Object, e As WebSocketEventArgs) Handles m_Client.TextReceived

        Try

            If Not String.IsNullOrEmpty(e.Message) Then


                'Word-by-word parsing
                Dim sz As String = e.Message.Replace(vbCr, "").Replace(vbLf, "")
                Dim szName As String = ""
                Dim intPos As Integer = 0

                If sz.StartsWith(":") AndAlso sz.Contains(" ") Then
                    intPos = sz.IndexOf(" ")
                    szName = sz.Substring(0, intPos)
                    sz = sz.Substring(intPos + 1)
                End If

                'Grab the command
                If sz.Contains(" ") Then
                    intPos = sz.IndexOf(" ")
                    Dim szCommand As String = sz.Substring(0, intPos)
                    sz = sz.Substring(intPos + 1)

                    'Grab the channel (ignore this for now)
                    If sz.Contains(" ") Then
                        intPos = sz.IndexOf(" ")
                        sz = sz.Substring(intPos + 1)
                    End If

                    Me.ProcessIRCCommand(Me.FilterIRC(szName), szCommand, Me.FilterIRC(sz))
                End If

            End If

        Catch ex As Exception
            'Ignore malformed messages
        End Try

    End Sub

    ''' <summary>
    ''' Strips off the : from the start of the string
    ''' </summary>
    ''' <returns>The filtered string</returns>
    Private Function FilterIRC(message As String) As String

        If Not String.IsNullOrEmpty(message) Then
            If message.StartsWith(":") Then
                Return message.Substring(1)
            Else
                Return message
            End If
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Process the incoming IRC command from the server
    ''' </summary>
    ''' <param name="szSource">Source information eg: login!login@login.tmi.twitch.tv</param>
    ''' <param name="szCommand">Command eg: JOIN</param>
    ''' <param name="szMessage">Message</param>
    Private Sub ProcessIRCCommand(szSource As String, szCommand As String, szMessage As String)

        ' Commands match without regard to case. A source without "!" is a server message and is
        ' not queued. The login is the text before the first "!".
        Select Case szCommand.ToUpper()
            Case "PRIVMSG"

                'We only support user commands at this point
                If szSource.Contains("!") Then

                    Dim szLogin As String = szSource.Substring(0, szSource.IndexOf("!"))

                    Dim Item As TwitchChatItem = New TwitchChatItem(szLogin, szMessage)

                    SyncLock m_ChatQueue
                        m_ChatQueue.Enqueue(Item)
                    End SyncLock

                End If

            Case "PING"

                'Reply to the server to stay online, EG:
                'PING :tmi.twitch.tv
                'PONG :tmi.twitch.tv

                m_Client.SendTextFrame(TwitchChatClient.PONG)

            Case "JOIN"

                'Join success from the chatserver
                'EG: :login!login@login.tmi.twitch.tv JOIN #channel

                'Trigger the join event for the constructor
                Me.m_Connected = True
                ' Releases the constructor's wait. The event resets itself once it has been
                ' released.
                Me.m_ConnectedEvent.Set()


        End Select

    End Sub

    Private Sub m_Client_SocketClosed(sender As Object, e As EventArgs) Handles m_Client.SocketClosed
        m_Connected = False
    End Sub

    Public ReadOnly Property Connected As Boolean
        Get
            Return Me.m_Connected
        End Get
    End Property
End Class
