' Signs in to a Google account with OAuth 2.0 and reads live broadcasts, live streams and live
' chat messages from the YouTube Data API. A long-lived refresh token comes from the embedded
' login dialog, from Login(refreshToken) or from FromXML, and is kept on the instance. Each API
' call first runs CheckAuthenticated, which trades that refresh token for a short-lived access
' token when the cached one is missing or close to expiry. All HTTP traffic goes through
' PostRequest. JSONHelper turns the JSON replies into XML before they are mapped into broadcast,
' stream and chat objects.
Imports System.Collections.Specialized
Imports lanviNix.YouTube

Namespace YouTube
Public Class YouTubeLiveAPI
    Const ClientID As String = "YOUR_CLIENT_ID.apps.googleusercontent.com"
    Const ClientSecret As String = "YOUR_CLIENT_SECRET"
    ''' <summary>
    ''' With this out-of-band redirect, Google shows the authorization code on a page whose title
    ''' starts with "Success code=", and m_Login_Completed reads that title.
    ''' </summary>
    Const RedirectUri As String = "urn:ietf:wg:oauth:2.0:oob"
    Const Scopes As String = "https://www.googleapis.com/auth/youtube"
    Const RefreshTokenName As String = "refresh_token"
    Const AccessTokenName As String = "access_token"
    Const ExpiresInName As String = "expires_in"

    Dim m_AccessToken As String = ""
    ''' <summary>
    ''' Holds an absolute local time. Until the first refresh it keeps Date's default value, so the
    ''' expiry test in Authenticated cannot pass before a token has been fetched.
    ''' </summary>
    Dim m_AccessTokenExpires As Date
    ''' <summary>
    ''' Set by m_Login_Completed while the dialog is open, and read by Login once the dialog returns
    ''' OK.
    ''' </summary>
    Dim m_SuccessCode As String = ""
    ''' <summary>
    ''' The only credential that is persisted, through ToXML and FromXML. Access tokens are always
    ''' fetched again from it.
    ''' </summary>
    Dim m_RefreshToken As String = ""

    WithEvents m_Login As frmGenericLogin
    Public Const ProductTitle As String = "YouTube"

    Const SuccessCode As String = "Success code="
    ''' <summary>
    ''' Restores just the refresh token. Null or empty input, or XML without a refreshToken element
    ''' anywhere, leaves the current token as it is. Malformed XML throws from LoadXml.
    ''' </summary>
    Public Sub FromXML(xml As String)
        If Not String.IsNullOrEmpty(xml) Then
            Dim doc As New Xml.XmlDocument
            doc.LoadXml(xml)

            Dim refreshToken As Xml.XmlNode = doc.SelectSingleNode("//refreshToken")
            If Not refreshToken Is Nothing Then
                m_RefreshToken = refreshToken.InnerText
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds &lt;xml&gt;&lt;refreshToken&gt;…&lt;/refreshToken&gt;&lt;/xml&gt;, which FromXML
    ''' reads back through its //refreshToken search.
    ''' </summary>
    Public Function ToXML() As String
        Dim doc As New Xml.XmlDocument
        Dim root As Xml.XmlNode = doc.CreateElement("xml")
        Dim refreshToken As Xml.XmlNode = doc.CreateElement("refreshToken")
        refreshToken.InnerText = m_RefreshToken
        root.AppendChild(refreshToken)
        doc.AppendChild(root)
        Return doc.OuterXml
    End Function

    Public Function Authenticated() As Boolean
        'if we have an access token and it will not expire within 5 minutes we are authenticated
        If Not String.IsNullOrEmpty(m_AccessToken) Then
            ' The five-minute margin keeps a token from running out during a request. For example,
            ' a token that expires at 10:04 counts as expired at 10:00, so a refresh happens.
            If m_AccessTokenExpires > Now.AddMinutes(5) Then
                Return True
            End If
        End If

        ' if we have a refresh token we should try to get a new access token
        If Not String.IsNullOrEmpty(m_RefreshToken) Then
            ' Any failure while refreshing is swallowed and turned into False. When GetAccessToken
            ' throws, neither the access token nor its expiry is assigned.
            Try
                ' GetAccessToken fills m_AccessTokenExpires through its ByRef parameter.
                m_AccessToken = GetAccessToken(m_RefreshToken, m_AccessTokenExpires)
                Return True
            Catch ex As Exception

            End Try
        End If

        Return False
    End Function

    Private Sub CheckAuthenticated()
        If Not Authenticated() Then
            Throw New YouTubeException("Not logged in to YouTube")
        End If
    End Sub

    Private Sub m_Login_Completed(sender As Object, e As GenericLoginEventArgs) Handles m_Login.Completed
        If Not e.Title Is Nothing Then
            ' A match is found only by the title prefix. "Success code=abc" yields the code "abc",
            ' and Completed is set only then.
            If e.Title.StartsWith(SuccessCode) Then
                m_SuccessCode = e.Title.Substring(SuccessCode.Length)
                e.Completed = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' ClientID and RedirectUri are joined in without encoding. Login appends the URL-encoded scope
    ''' at the end.
    ''' </summary>
    Const Oauth2RequestUri As String = "https://accounts.google.com/o/oauth2/auth?client_id=" & ClientID & "&redirect_uri=" & RedirectUri & "&response_type=code&scope="
    Public Sub Login()
        Dim url As String = Oauth2RequestUri & System.Web.HttpUtility.UrlEncode(Scopes)
        ' Each login gets a new dialog, which the Using block disposes when the login ends.
        m_Login = New frmGenericLogin
        Using m_Login
            m_Login.URL = url
            If m_Login.ShowDialog = Windows.Forms.DialogResult.OK Then
                If Not String.IsNullOrEmpty(m_SuccessCode) Then
                    m_RefreshToken = GetRefreshToken(m_SuccessCode)
                    ' Clearing the cached access token makes the next Authenticated call fetch a
                    ' token for the newly granted refresh token.
                    m_AccessToken = ""
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' The token is stored as given, without checking it. A cached access token that is still valid
    ''' stays in use until it is close to expiry.
    ''' </summary>
    Public Sub Login(refreshToken As String)
        m_RefreshToken = refreshToken
    End Sub

    Public Function GetRefreshToken() As String
        Return m_RefreshToken
    End Function

    ''' <summary>
    ''' Trades a one-time authorization code for a refresh token. The Contains test is a plain
    ''' substring check on the raw JSON reply.
    ''' </summary>
    Private Function GetRefreshToken(code As String) As String
        Const uri As String = "https://accounts.google.com/o/oauth2/token"
        Dim n As New Collections.Specialized.NameValueCollection
        n.Add("code", code)
        n.Add("client_id", ClientID)
        n.Add("client_secret", ClientSecret)
        n.Add("redirect_uri", RedirectUri)
        n.Add("grant_type", "authorization_code")

        Dim ret As String = PostRequest(uri, n)
        If ret.Contains(RefreshTokenName) Then
            Return JSONHelper.GetParameterValue(ret, RefreshTokenName)
        Else
            Throw New YouTubeException("Refresh Token not found")
        End If
    End Function

    Const AccessTokenUri As String = "https://accounts.google.com/o/oauth2/token"
    ''' <summary>
    ''' Uses the refresh_token grant. The expiry becomes now plus expires_in seconds, or one hour if
    ''' that field is absent. With expires_in = 3599 and the five-minute margin, the token is reused
    ''' for about 55 minutes.
    ''' </summary>
    Private Function GetAccessToken(refreshToken As String, ByRef expiresIn As Date) As String

        Dim n As New Collections.Specialized.NameValueCollection
        n.Add("client_id", ClientID)
        n.Add("client_secret", ClientSecret)
        n.Add(RefreshTokenName, refreshToken)
        n.Add("grant_type", RefreshTokenName)

        Dim ret As String = PostRequest(AccessTokenUri, n)
        If ret.Contains(AccessTokenName) Then
            Dim doc As Xml.XmlDocument = JSONHelper.ConvertToXML(ret)

            Dim exp As Xml.XmlNode = doc.SelectSingleNode("root/" & ExpiresInName)
            If Not exp Is Nothing Then
                Dim lExp As Integer = CInt(exp.InnerText)
                expiresIn = Now.AddSeconds(lExp)
            Else
                expiresIn = Now.AddSeconds(3600)
            End If

            Return JSONHelper.GetParameterValue(ret, AccessTokenName)
        Else
            Throw New YouTubeException("Access Token not found")
        End If
    End Function


    ''' <summary>
    ''' Despite the name, getOnly = True sends a GET whose query string is built from n. Otherwise n
    ''' is sent as a form-encoded POST. A bearer header is added only when an access token is
    ''' passed.
    ''' </summary>
    Private Function PostRequest(url As String, n As Collections.Specialized.NameValueCollection, Optional accessToken As String = Nothing, Optional getOnly As Boolean = False) As String
        Try
            Dim wc As New Net.WebClient
            wc.Encoding = System.Text.Encoding.UTF8
            If Not String.IsNullOrEmpty(accessToken) Then
                wc.Headers.Add("Authorization", "Bearer " & accessToken)
            End If
            Dim bRet As Byte() = Nothing

            If getOnly Then

                Dim sb As New Text.StringBuilder
                ' Keys go in as they are and only values are URL-encoded. For example, part and id
                ' produce "?part=id%2csnippet&id=x&" before the trimming below.
                For Each k As String In n.Keys
                    sb.Append(k)
                    sb.Append("=")
                    sb.Append(System.Web.HttpUtility.UrlEncode(n(k)))
                    sb.Append("&")
                Next
                url &= "?" & sb.ToString
                ' Drops the trailing "&". If n is empty, this drops the lone "?" instead.
                url = url.Substring(0, url.Length - 1)
                bRet = wc.DownloadData(url)
            Else
                bRet = wc.UploadValues(url, n)
            End If

            Dim strRet As String = Text.Encoding.UTF8.GetString(bRet)

            Return strRet
        Catch ex As Net.WebException
            ' No response arrives on a connection failure or timeout; that error and one with an
            ' empty body are rethrown as they are.
            Dim response As Net.HttpWebResponse = CType(ex.Response, Net.HttpWebResponse)
            If response IsNot Nothing Then
                Using sr As New IO.StreamReader(response.GetResponseStream)
                    Dim s As String = sr.ReadToEnd
                    If Not String.IsNullOrEmpty(s) Then
                        ' A non-empty error body becomes the message of a YouTubeJSONException, so
                        ' callers see the API's error text and not only the HTTP status.
                        Throw New YouTubeJSONException(s)
                    End If
                End Using
            End If
            Throw
        End Try
        Return ""
    End Function

    Const LiveBroadcastsURL As String = "https://www.googleapis.com/youtube/v3/liveBroadcasts"

    Public Function GetLiveBroadcasts(broadcastStatus As YTBroadcastStatus, broadcastType As YTBroadcastType) As YouTubeLiveBroadcast()
        CheckAuthenticated()
        Dim n As New NameValueCollection
        n.Add("part", "id,snippet,contentDetails,status")
        n.Add("broadcastStatus", broadcastStatus.ToString)
        n.Add("broadcastType", broadcastType.ToString)
        ' No page token is sent, so at most 50 broadcasts come back, all from the first page.
        n.Add("maxResults", "50")

        Dim broadcasts As New List(Of YouTubeLiveBroadcast)

        Dim j As String = PostRequest(LiveBroadcastsURL, n, m_AccessToken, True)
        Dim doc As Xml.XmlDocument = JSONHelper.ConvertToXML(j)
        For Each b As Xml.XmlNode In doc.SelectNodes("root/items/item")
            broadcasts.Add(New YouTubeLiveBroadcast(b))
        Next

        Return broadcasts.ToArray
    End Function

    Const LiveStreamsURL As String = "https://www.googleapis.com/youtube/v3/liveStreams"
    Public Function GetLiveStream(id As String) As YouTubeLiveStream
        CheckAuthenticated()
        Dim n As New NameValueCollection
        n.Add("part", "id,snippet,cdn,status")
        n.Add("id", id)
        Dim j As String = PostRequest(LiveStreamsURL, n, m_AccessToken, True)
        Dim doc As Xml.XmlDocument = JSONHelper.ConvertToXML(j)

        ' Only the first item of the reply is used. If no stream matches the id, an exception is
        ' thrown rather than returning Nothing.
        Dim stream As Xml.XmlNode = doc.SelectSingleNode("root/items/item")
        If Not stream Is Nothing Then
            Return New YouTubeLiveStream(stream)
        End If
        Throw New YouTubeException("Stream not found")
    End Function

    Public Function GetStreamNowBroadcast() As YouTubeLiveBroadcast
        ' Authentication is checked inside GetLiveBroadcasts. An empty list is taken to mean the
        ' account has no live streaming.
        Dim liveBroadcasts() As YouTubeLiveBroadcast = GetLiveBroadcasts(YTBroadcastStatus.all, YTBroadcastType.all)
        If liveBroadcasts Is Nothing OrElse liveBroadcasts.Length = 0 Then
            Throw New YouTubeException("This YouTube account is not enabled for live streaming.")
        End If
        For Each b As YouTubeLiveBroadcast In liveBroadcasts
            ' Returns the first default broadcast whose lifeCycleStatus is exactly "ready". If
            ' default broadcasts exist but none is ready, the code assumes the last stream is
            ' still being processed.
            If b.IsDefaultBroadcast And b.LifeCycleStatus = "ready" Then
                Return b
            End If
        Next
        Throw New YouTubeException("YouTube is currently processing the last stream, please try again in a few minutes.")
    End Function

    Const LiveChatMessagesURL As String = "https://www.googleapis.com/youtube/v3/liveChat/messages"
    Public Function GetLiveChatMessages(chatId As String) As YouTubeLiveChatMessage()
        Dim messages As New List(Of YouTubeLiveChatMessage)

        CheckAuthenticated()
        Dim n As New NameValueCollection
        n.Add("liveChatId", chatId)
        n.Add("part", "id,snippet,authorDetails")
        ' One request only, with no page token, so the result holds just the messages in this one
        ' reply.
        Dim j As String = PostRequest(LiveChatMessagesURL, n, m_AccessToken, True)
        Dim doc As Xml.XmlDocument = JSONHelper.ConvertToXML(j)

        For Each b As Xml.XmlNode In doc.SelectNodes("root/items/item")
            messages.Add(New YouTubeLiveChatMessage(b))
        Next

        Return messages.ToArray
    End Function

End Class
End Namespace
