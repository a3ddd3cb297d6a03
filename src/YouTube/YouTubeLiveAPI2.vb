' Calls the YouTube Data API live endpoints with an OAuth bearer token and maps the replies to
' simple objects. Every request goes through GetURL or PostURL, which send JSON and turn the JSON
' reply into an XmlDocument through JSONHelper. Both convert an HTTP error that carries a body
' into YouTubeJSONException. The private lower-case methods each build one endpoint's URL and
' body, and the public methods call them and read item nodes into YouTubeBroadcast, YouTubeStream
' or YouTubeLiveChatMessage. The token is read at each request, so it must be set before any call.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml

Namespace YouTube

    ''' <summary>
    ''' Raised by the node-mapping methods when a reply lacks an element they require.
    ''' </summary>
    Public Class YouTubeException
        Inherits Exception

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

    End Class

    ''' <summary>
    ''' Built from the body of a failed HTTP reply; its Message is the most specific error text
    ''' found in that body.
    ''' </summary>
    Public Class YouTubeJSONException
        Inherits Exception

        Private Const JSON_Error = "error_description"
        ''' <summary>
        ''' Includes the quotes, so it matches the key "error" itself but not the text
        ''' "error_description".
        ''' </summary>
        Private Const JSON_ErrorKey = """error"""
        Private Const JSON_Message = "message"

        Private m_Message As String

        ''' <summary>
        ''' Message falls back in steps: Unknown Error for Nothing, then the whole body. That is
        ''' replaced by an error_description value if one is quoted, otherwise by the first message
        ''' value when an "error" key exists. For {"error":{"code":401,"message":"Invalid
        ''' Credentials"}} the result is Invalid Credentials.
        ''' </summary>
        Public Sub New(response As String)
            MyBase.New()
            m_Message = "Unknown Error"
            If response IsNot Nothing Then
                m_Message = response
                'is json and does it include error_description?
                Dim s As String = JSONHelper.GetParameterValue(response, JSON_Error)
                If Not String.IsNullOrEmpty(s) Then
                    m_Message = s
                Else
                    'look for error{"code" or "message"...}
                    If response.Contains(JSON_ErrorKey) Then
                        s = JSONHelper.GetParameterValue(response, JSON_Message)
                        If Not String.IsNullOrEmpty(s) Then
                            m_Message = s
                        End If
                    End If
                End If
            End If
        End Sub


        ''' <summary>
        ''' Overridden because the base constructor is given no message; the text chosen in New is
        ''' returned instead.
        ''' </summary>
        Public Overrides ReadOnly Property Message As String
            Get
                Return m_Message
            End Get
        End Property

        ''' <summary>
        ''' Reports whether a body contains either error marker; response must not be Nothing, and
        ''' both Contains calls run because Or does not short-circuit.
        ''' </summary>
        Public Function IsError(response As String) As Boolean
            If response.Contains(JSON_Error) Or response.Contains(JSON_ErrorKey) Then
                Return True
            End If
            Return False
        End Function
    End Class

    Friend Class YouTubeLiveAPI2

        ''' <summary>
        ''' Sent as the Bearer authorization header; each request reads it anew, so a change through
        ''' Token applies from the next call on.
        ''' </summary>
        Private m_Token As String

        Private m_ChatNextToken As New Dictionary(Of String, String)

        Public Sub New(token As String)
            m_Token = token
        End Sub

        ''' <summary>
        ''' Get or set the Access_Token
        ''' </summary>
        Public Property Token As String
            Get
                Return m_Token
            End Get
            Set(value As String)
                m_Token = value
            End Set
        End Property

        ''' <summary>
        ''' Creates a fresh WebClient per call and sends json as a UTF-8 request body with JSON
        ''' headers, returning the reply parsed by JSONHelper.ConvertToXML. An empty json string
        ''' posts an empty body, as the bind and transition calls do.
        ''' </summary>
        Private Function PostURL(url As String, json As String) As XmlDocument
            Try
                Dim client As New WebClient()
                client.Encoding = Encoding.UTF8
                client.Headers("Authorization") = "Bearer " & m_Token
                client.Headers("Accept") = "application/json"
                client.Headers("Content-Type") = "application/json"

                Dim data As Byte() = Encoding.UTF8.GetBytes(json)

                ' UploadData without a method argument sends a POST.
                Dim reply As Byte() = client.UploadData(url, data)
                Dim sPostResponse As String = Encoding.UTF8.GetString(reply)

                Return JSONHelper.ConvertToXML(sPostResponse)
            Catch ex As WebException
                ' Response is Nothing when no HTTP reply arrived, such as on a connection failure;
                ' then, or when the error body is empty, the original WebException is rethrown.
                Dim wr As HttpWebResponse = DirectCast(ex.Response, HttpWebResponse)
                If wr IsNot Nothing Then
                    Using sr As New StreamReader(wr.GetResponseStream)
                        Dim response As String = sr.ReadToEnd()
                        If Not String.IsNullOrEmpty(response) Then
                            Throw New YouTubeJSONException(response)
                        End If
                    End Using
                End If
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Same headers and error handling as PostURL, but fetches with DownloadData, a GET, which
        ''' suits the list and tokeninfo endpoints.
        ''' </summary>
        Private Function GetURL(url As String) As XmlDocument
            Try
                Dim client As New WebClient()
                client.Encoding = Encoding.UTF8
                client.Headers("Authorization") = "Bearer " & m_Token
                client.Headers("Accept") = "application/json"
                client.Headers("Content-Type") = "application/json"

                Dim reply As Byte() = client.DownloadData(url)
                Dim sGetResponse As String = Encoding.UTF8.GetString(reply)

                Return JSONHelper.ConvertToXML(sGetResponse)
            Catch ex As WebException
                Dim wr As HttpWebResponse = DirectCast(ex.Response, HttpWebResponse)
                If wr IsNot Nothing Then
                    Using sr As New StreamReader(wr.GetResponseStream)
                        Dim response As String = sr.ReadToEnd()
                        If Not String.IsNullOrEmpty(response) Then
                            Throw New YouTubeJSONException(response)
                        End If
                    End Using
                End If
                Throw ex
            End Try
        End Function

        'https://developers.google.com/youtube/v3/live/docs/liveBroadcasts/insert
        Private Function livebroadcasts_insert(title As String, scheduledStartTime As Date, privacyStatus As YTPrivacyStatus) As XmlDocument
            Dim url As String = "https://www.googleapis.com/youtube/v3/liveBroadcasts?part=snippet%2CcontentDetails%2Cstatus"

            Dim json As New StringBuilder()
            ' The start time is converted to UTC and written in the sortable s pattern, which
            ' carries no offset suffix; a local 14:30 at UTC+2 is sent with the time part
            ' 12:30:00.
            Dim dt As String = scheduledStartTime.ToUniversalTime.ToString("s", Globalization.CultureInfo.InvariantCulture)
            json.AppendLine("{")
            json.AppendLine("""snippet"": {")
            ' Title is escaped for the JSON string, and Nothing becomes an empty title.
            json.AppendLine(" ""title"": """ & JSONHelper.Escape(If(title, "")) & """,")
            json.AppendLine(" ""scheduledStartTime"": """ & dt & """,")
            json.AppendLine("},")
            json.AppendLine("""contentDetails"": {")
            json.AppendLine(" ""enableAutoStart"": true")
            json.AppendLine("},")
            json.AppendLine("""status"": {")
            ' The enum name is sent as text, so YTPrivacyStatus.private becomes "private"; this is
            ' why the enum member names must match the API's words.
            json.AppendLine(" ""privacyStatus"": """ & privacyStatus.ToString & """")
            json.AppendLine("}")
            json.AppendLine("}")

            Return PostURL(url, json.ToString)
        End Function

        'https://developers.google.com/youtube/v3/live/docs/liveStreams/insert
        Private Function livestreams_insert(title As String) As XmlDocument
            ' Creates an RTMP ingest stream with variable frame rate and resolution; the reply
            ' carries cdn/ingestionInfo, which GetStream requires.
            Dim url As String = "https://www.googleapis.com/youtube/v3/liveStreams?part=snippet%2Ccdn"

            Dim json As New StringBuilder()
            json.AppendLine("{")
            json.AppendLine("""snippet"": {")
            json.AppendLine(" ""title"": """ & JSONHelper.Escape(If(title, "")) & """,")
            json.AppendLine("},")
            json.AppendLine("""cdn"": {")
            json.AppendLine(" ""frameRate"": ""variable"",")
            json.AppendLine(" ""ingestionType"": ""rtmp"",")
            json.AppendLine(" ""resolution"": ""variable"",")
            json.AppendLine("}")
            json.AppendLine("}")

            Return PostURL(url, json.ToString)
        End Function

        'https://developers.google.com/youtube/v3/live/docs/liveBroadcasts/bind
        Private Function livebroadcasts_bind(broadcastId As String, streamId As String) As XmlDocument
            ' Both ids are concatenated into the query without URL encoding, and the call posts an
            ' empty body.
            Dim url As String = "https://www.googleapis.com/youtube/v3/liveBroadcasts/bind?id=" & broadcastId & "&streamId=" & streamId

            Return PostURL(url, "")
        End Function

        'https://developers.google.com/youtube/v3/live/docs/liveBroadcasts/list
        Private Function livebroadcasts_list(broadcastStatus As YTBroadcastStatus, maxResults As Integer, pageToken As String) As XmlDocument
            ' maxResults and the status name go into the query; pageToken is added only when not
            ' empty, so an empty token asks for the first page.
            Dim url As String = "https://www.googleapis.com/youtube/v3/liveBroadcasts?maxResults=" & maxResults & "&broadcastStatus=" & broadcastStatus.ToString & "&part=id%2Csnippet%2CcontentDetails%2Cstatus"
            If Not String.IsNullOrEmpty(pageToken) Then
                url &= "&pageToken=" & pageToken
            End If

            Return GetURL(url)
        End Function

        'https://developers.google.com/youtube/v3/live/docs/liveBroadcasts/list
        Private Function livebroadcasts_list(broadcastId As String) As XmlDocument
            Dim url As String = "https://www.googleapis.com/youtube/v3/liveBroadcasts?id=" & broadcastId & "&part=id%2Csnippet%2CcontentDetails%2Cstatus"

            Return GetURL(url)
        End Function

        'https://developers.google.com/youtube/v3/live/docs/liveStreams/list
        Private Function livestreams_list(streamId As String) As XmlDocument
            ' Requests the cdn part along with snippet so that GetStream can find the ingestion
            ' fields.
            Dim url As String = "https://www.googleapis.com/youtube/v3/liveStreams?id=" & streamId & "&part=id%2Csnippet%2Ccdn"

            Return GetURL(url)
        End Function

        'https://developers.google.com/youtube/v3/live/docs/liveChatMessages/list
        Private Function livechatmessages_list(liveChatId As String) As XmlDocument
            ' Requests authorDetails along with snippet so that YouTubeLiveChatMessage can read
            ' the author's name and picture.
            Dim url As String = "https://www.googleapis.com/youtube/v3/liveChat/messages?liveChatId=" & liveChatId & "&part=id%2Csnippet%2CauthorDetails"

            Return GetURL(url)
        End Function

        Public Function GetLiveChatMessages(chatId As String) As YouTubeLiveChatMessage()
            Dim list As New List(Of YouTubeLiveChatMessage)
            Dim x As XmlDocument = livechatmessages_list(chatId)
            ' root/items/item follows the shape the JSON reader produces: the reply object is
            ' root, and each entry of the items array is an item element.
            For Each node As XmlNode In x.SelectNodes("root/items/item")
                list.Add(New YouTubeLiveChatMessage(node))
            Next
            Return list.ToArray
        End Function

        ''' <summary>
        ''' Reads one page, or up to 20 pages when more is True. Each pass reads totalResults and
        ''' nextPageToken and adds every item. It stops once the list holds at least totalResults
        ''' entries or no token is left. With 45 results, maxResults 20 and more True, the passes
        ''' collect 20, 40 and 45 items, and the third pass stops. A missing totalResults leaves
        ''' total at 0, which ends the loop after the first page.
        ''' </summary>
        Public Function GetBroadcasts(broadcastStatus As YTBroadcastStatus, maxResults As Integer, more As Boolean) As YouTubeBroadcast()
            Dim list As New List(Of YouTubeBroadcast)
            Dim x As XmlDocument = livebroadcasts_list(broadcastStatus, maxResults, "")

            Dim max As Integer = 1
            If more Then max = 20

            For count As Integer = 1 To max
                Dim total As Integer = 0
                Dim nextPageToken As String = ""
                Dim n As XmlNode
                ' The "//" queries search the whole reply, so nested fields such as the one under
                ' pageInfo are found without a full path.
                n = x.SelectSingleNode("//totalResults")
                If n IsNot Nothing Then
                    Integer.TryParse(n.InnerText, total)
                End If
                n = x.SelectSingleNode("//nextPageToken")
                If n IsNot Nothing Then
                    nextPageToken = n.InnerText
                End If

                For Each node As XmlNode In x.SelectNodes("//item")
                    Dim b As YouTubeBroadcast = GetBroadcast(node)
                    list.Add(b)
                Next
                If total <= list.Count Or String.IsNullOrEmpty(nextPageToken) Then
                    Exit For
                End If
                x = livebroadcasts_list(broadcastStatus, maxResults, nextPageToken)
            Next
            Return list.ToArray
        End Function

        ''' <summary>
        ''' Maps the first item of the reply, or returns Nothing when the id matched no stream.
        ''' </summary>
        Public Function GetStream(streamId As String) As YouTubeStream
            Dim x As XmlDocument = livestreams_list(streamId)
            For Each node As XmlNode In x.SelectNodes("//item")
                Return GetStream(node)
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Maps the first item of the reply, or returns Nothing when the id matched no broadcast.
        ''' </summary>
        Public Function GetBroadcast(broadcastId As String) As YouTubeBroadcast
            Dim x As XmlDocument = livebroadcasts_list(broadcastId)
            For Each node As XmlNode In x.SelectNodes("//item")
                Return GetBroadcast(node)
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Asks the OAuth tokeninfo endpoint about the current token and returns its email field,
        ''' or an empty string when the reply has none.
        ''' </summary>
        Public Function GetEmail() As String
            Dim url As String = "https://www.googleapis.com/oauth2/v3/tokeninfo"
            Dim x As XmlDocument = GetURL(url)
            If x IsNot Nothing Then
                Dim n As XmlNode = x.SelectSingleNode("//email")
                If n IsNot Nothing Then
                    Return n.InnerText
                End If
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Id, title, privacyStatus and lifeCycleStatus are required and throw YouTubeException
        ''' when missing; start time, chat id and bound stream id are optional. A start time that
        ''' fails Date.TryParse leaves StartTime at Date.MinValue, which YouTubeBroadcast.ToString
        ''' then omits.
        ''' </summary>
        Private Function GetBroadcast(x As XmlNode) As YouTubeBroadcast
            Dim result As New YouTubeBroadcast()
            Dim n As XmlNode
            n = x.SelectSingleNode("id")
            If n Is Nothing Then Throw New YouTubeException("Could not find id.")
            result.BroadcastId = n.InnerText

            n = x.SelectSingleNode("snippet/title")
            If n Is Nothing Then Throw New YouTubeException("Could not find title.")
            result.Title = n.InnerText

            n = x.SelectSingleNode("snippet/scheduledStartTime")
            If n IsNot Nothing Then Date.TryParse(n.InnerText, result.StartTime)

            n = x.SelectSingleNode("snippet/liveChatId")
            If n IsNot Nothing Then result.LiveChatId = n.InnerText

            n = x.SelectSingleNode("status/privacyStatus")
            If n Is Nothing Then Throw New YouTubeException("Could not find privacyStatus")
            ' Matches the reply text against each enum name exactly; when none matches, the field
            ' keeps its zero value, which is unlisted here and complete for the lifecycle status
            ' below.
            For Each p As YTPrivacyStatus In [Enum].GetValues(GetType(YTPrivacyStatus))
                If p.ToString = n.InnerText Then
                    result.PrivacyStatus = p
                End If
            Next

            n = x.SelectSingleNode("status/lifeCycleStatus")
            If n Is Nothing Then Throw New YouTubeException("Could not find lifeCycleStatus")
            For Each s As YTLifeCycleStatus In [Enum].GetValues(GetType(YTLifeCycleStatus))
                If s.ToString = n.InnerText Then
                    result.LifeCycleStatus = s
                End If
            Next

            n = x.SelectSingleNode("contentDetails/boundStreamId")
            If n IsNot Nothing Then result.BoundStreamId = n.InnerText

            Return result
        End Function

        Private Function GetStream(x As XmlNode) As YouTubeStream
            Dim result As New YouTubeStream()
            Dim n As XmlNode
            n = x.SelectSingleNode("cdn/ingestionInfo/streamName")
            If n Is Nothing Then Throw New YouTubeException("Could not find streamName")
            result.StreamName = n.InnerText

            n = x.SelectSingleNode("cdn/ingestionInfo/ingestionAddress")
            If n Is Nothing Then Throw New YouTubeException("Could not find ingestionAddress")
            result.IngestionAddress = n.InnerText

            n = x.SelectSingleNode("id")
            If n Is Nothing Then Throw New YouTubeException("Could not find streamId")
            result.StreamId = n.InnerText

            Return result
        End Function

        ''' <summary>
        ''' Order matters: the stream is created first, then the broadcast, and the bind call needs
        ''' both ids. Each insert reply is the resource object itself, so its DocumentElement is
        ''' mapped directly. If a later step throws, the exception propagates after the earlier
        ''' inserts were already sent, and the bind reply is not read.
        ''' </summary>
        Public Function CreateBroadcast(title As String, startTime As Date, privacy As YTPrivacyStatus) As YouTubeBroadcastAndStream
            Dim x As XmlDocument
            x = livestreams_insert(title)
            Dim stream As YouTubeStream = GetStream(x.DocumentElement)
            x = livebroadcasts_insert(title, startTime, privacy)
            Dim broadcast As YouTubeBroadcast = GetBroadcast(x.DocumentElement)
            x = livebroadcasts_bind(broadcast.BroadcastId, stream.StreamId)

            Return New YouTubeBroadcastAndStream() With {.Broadcast = broadcast, .Stream = stream}
        End Function

        ''' <summary>
        ''' Transitions the broadcast to complete with an empty POST; the reply is discarded, and
        ''' errors surface as PostURL throws them.
        ''' </summary>
        Public Sub StopBroadcast(broadcastId As String)
            Dim url As String = "https://www.googleapis.com/youtube/v3/liveBroadcasts/transition?id=" & broadcastId & "&broadcastStatus=complete"

            PostURL(url, "")
        End Sub

    End Class


End Namespace
