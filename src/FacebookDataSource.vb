' Collects comments on one chosen post from the Facebook Graph API into a data source, using both
' polling and a live stream. Connect loads per-page access tokens from /me/accounts, and Update
' then polls the post's comments under the streaming lock and starts a background thread that
' reads server-sent events from the streaming endpoint. Both paths build FacebookComment objects
' from JSON converted to XML and pass them to _AddComment, which skips repeated IDs and adds
' FacebookDataRow entries at the top. The settings dialog uses FillPages and FillPosts to pick the
' post, whose ID and page ID are then saved as settings.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading
Imports System.Web
Imports System.Xml

Public Class FacebookDataSource

    Inherits vMixDataSource
    ''' <summary>
    ''' Prefix for every Graph API path built in this class, so one change moves all calls to
    ''' another API version.
    ''' </summary>
    Public Const API_VERSION As String = "v15.0"
    Private m_Token As String = ""
    Private m_ObjectID As String = ""
    Private m_PhotosOnly As Boolean = False
    Private m_PageTokens As New Dictionary(Of String, FacebookPageEntry)
    Private m_ObjectPageID As String = "" 'the page associated with the m_ObjectID

#Region "Streaming"

    Const TOKEN_NAME = "Token2"

    ''' <summary>
    ''' The result is used for the streaming URL and for the first poll attempt, for example
    ''' "111_222" becomes "222", and an ID without an underscore passes through unchanged.
    ''' </summary>
    Private Function GetStreamingID() As String
        Dim ObjID = m_ObjectID

        'If the m_ObjectID contains an underscore, drop the page ID portion.
        'Facebook recommends using the PostID instead of the PageID_PostID combination for streaming
        If ObjID.Contains("_") Then
            ObjID = ObjID.Split("_")(1)
        End If

        Return ObjID

    End Function

    ''' <summary>
    ''' The thread holds m_StreamingThreadLock for as long as it streams, which is how Update knows
    ''' a stream is live.
    ''' </summary>
    Private m_StreamingThread As Thread
    Private m_StreamingThreadLock As New Object
    ''' <summary>
    ''' Set by Update before the thread starts and cleared by Disconnect or by a failed attempt. The
    ''' read loop checks it between lines.
    ''' </summary>
    Private m_StreamingThreadStarted As Boolean
    ''' <summary>
    ''' Counts failed stream attempts since the last success. While it is below
    ''' MAX_STREAMING_THREAD_RETRY, a failure clears the started flag so the next Update starts a
    ''' new thread. From that count on, the flag stays set until Disconnect.
    ''' </summary>
    Private m_StreamingThreadRetry As Integer = 0
    Private m_StreamingCommentsReceived As Integer = 0
    Const MAX_STREAMING_THREAD_RETRY = 4
    ''' <summary>
    ''' Set when polling works only with the full page_post ID. While it is set, Update starts no
    ''' stream and polling uses the full ID.
    ''' </summary>
    Private m_StreamingDisabled As Boolean = False
    Private m_AddCommentLock As New Object
    ''' <summary>
    ''' Reads the stream as server-sent events: a line starting with "data:" opens an event, later
    ''' non-blank lines are added to it, and a blank line ends it and parses the collected JSON as
    ''' one comment.
    ''' </summary>
    Private Sub _StreamingThread()

        SyncLock m_StreamingThreadLock
            If Not String.IsNullOrEmpty(m_ObjectID) Then
                Try
                    Dim ObjID = GetStreamingID()
                    Dim pageToken = GetPageToken(m_ObjectPageID)
                    ' Uses the page token for the saved page, and the request blocks in
                    ' GetResponse until the server answers or fails.
                    Dim req As HttpWebRequest = Net.WebRequest.Create("https://streaming-graph.facebook.com" &
                                                                      "/" & ObjID & "/live_comments?" &
                                                                      "access_token=" & pageToken &
                                                                      "&comment_rate=ten_per_second&" &
                                                                      "fields=attachment,id,from,message,created_time")
                    Dim sb As New Text.StringBuilder

                    Dim addData As Boolean = False
                    Using res = req.GetResponse()
                        Using sr = New StreamReader(res.GetResponseStream(), Text.Encoding.UTF8)
                            WriteLog(LogType.Info, "Started", "FacebookStreamingComments")
                            ' A connection that opens resets the failure count, so only
                            ' consecutive failures use up retries.
                            m_StreamingThreadRetry = 0

                            While (m_StreamingThreadStarted)
                                Dim l As String = sr.ReadLine()
                                ' When the server closes the stream, the loop ends. The started
                                ' flag stays set, so Update starts no new thread, but the lock is
                                ' free again and polling resumes.
                                If l Is Nothing Then Exit While 'end of stream
                                If String.IsNullOrEmpty(l) Then
                                    If addData Then
                                        Dim data = sb.ToString
                                        Try

                                            ' A malformed event is logged and dropped, and the
                                            ' following events on the same connection are still
                                            ' read.
                                            Dim xd = JSON.ConvertToXML(data)
                                            Dim n = xd.DocumentElement
                                            Dim c As New FacebookComment(Me, n)
                                            _AddComment(c)
                                            m_StreamingCommentsReceived += 1
                                        Catch ex As Exception
                                            'Ignore JSON parsing errors and reset the connection
                                            WriteError(ex, "FacebookStreamingComment: " & data)
                                        End Try
                                    End If
                                    ' Any blank line resets the buffer, so text outside a "data:"
                                    ' event never reaches the parser.
                                    addData = False
                                    sb = New Text.StringBuilder
                                Else
                                    If l.StartsWith("data:") Then
                                        addData = True
                                        sb.AppendLine(l.Substring(5))
                                    ElseIf addData Then
                                        sb.AppendLine(l)
                                    End If
                                End If
                            End While
                        End Using
                    End Using
                Catch ex As Exception
                    ' The failure is logged on every attempt, but a restart is allowed only while
                    ' retries remain.
                    If m_StreamingThreadRetry < MAX_STREAMING_THREAD_RETRY Then
                        m_StreamingThreadStarted = False
                        m_StreamingThreadRetry += 1
                    End If
                    WriteError(ex, "FacebookStreamingComments.Failed")
                End Try
            End If
        End SyncLock

        WriteLog(LogType.Info, "Exited", "FacebookStreamingComments")
    End Sub

#End Region

    ''' <summary>
    ''' The token comes from the credential store, and the post and page IDs come from settings
    ''' saved by ShowDialog. Connect refuses to run until all three are present.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        m_Token = CredentialsAPI.ReadCredential("lanviNixFacebookToken")
        m_ObjectID = _GetSetting("ObjectID", "")
        m_ObjectPageID = _GetSetting("ObjectPageID", "")

        If _GetSetting("PhotosOnly", 0) = 1 Then
            m_PhotosOnly = True
        Else
            m_PhotosOnly = False
        End If

    End Sub

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Facebook"
        End Get
    End Property

    ''' <summary>
    ''' The dialog changes state only when it closes with OK. Choosing a different post clears the
    ''' existing rows only if the user also ticks the clear box.
    ''' </summary>
    Public Overrides Sub ShowDialog()

        Dim clear As Boolean = False
        Dim d As New frmFacebookSettings

        With d
            .Provider = Me
            .txtObjectURL.Text = _GetSetting("ObjectURL", "")
            .chkPhotosOnly.Checked = m_PhotosOnly

            Dim current = _GetSetting("ObjectName", "")
            ' A stored name of "URL" is not shown as the current post.
            If current <> "URL" Then
                .lblCurrentPost.Text = current
            End If
            .rPost.Checked = True
        End With


        If d.ShowDialog = Windows.Forms.DialogResult.OK Then
            If d.cboPost.SelectedItem IsNot Nothing Then
                Dim pe = CType(d.cboPost.SelectedItem, FacebookPost)

                If pe.ID <> m_ObjectID Then
                    clear = True
                End If

                m_ObjectPageID = pe.Page.ID
                m_ObjectID = pe.ID
                _SetSetting("ObjectName", pe.DisplayName)
                ' The saved URL is built from the post ID, not taken from what was typed into the
                ' dialog.
                _SetSetting("ObjectURL", "https://www.facebook.com/" & pe.ID)
                _SetSetting("ObjectID", m_ObjectID)
                _SetSetting("ObjectPageID", m_ObjectPageID)

            End If
            m_PhotosOnly = d.chkPhotosOnly.Checked
            If m_PhotosOnly Then
                _SetSetting("PhotosOnly", 1)
            Else
                _SetSetting("PhotosOnly", 0)
            End If

            ' The chosen page name is saved so that FillPages can select the same page next time.
            Dim pg = CType(d.cboPages.SelectedItem, FacebookPageEntry)
            If pg IsNot Nothing Then
                _SetSetting("PageName", pg.Name)
            End If

            If clear And d.chkClear.Checked Then
                Me.Clear()
            End If

        End If
        d.Dispose()
    End Sub

    ''' <summary>
    ''' Checks the token and both IDs before any network call, then reloads page tokens, because
    ''' every later request looks up its token in m_PageTokens.
    ''' </summary>
    Public Overrides Sub Connect()
        If String.IsNullOrEmpty(m_Token) Then
            Throw New vMixException("Facebook Login has not been configured, click the Facebook Icon to begin")
        End If

        If String.IsNullOrEmpty(m_ObjectID) Or String.IsNullOrEmpty(m_ObjectPageID) Then
            Throw New vMixException("Facebook has not been configured")
        End If
        ' Resets the retry count and the disabled state, so a new connection can try the stream
        ' again. The started flag is not touched.
        Me.m_StreamingThreadRetry = 0
        m_StreamingDisabled = False
        GetPageTokens()
        MyBase.Connect()
    End Sub

    Public Overrides Sub Disconnect()
        MyBase.Disconnect()
        Try
            ' Clearing the flag stops the read loop only at its next line. A read that stays
            ' blocked is ended by Abort after one second.
            If m_StreamingThreadStarted Then
                m_StreamingThreadStarted = False
                If m_StreamingThread IsNot Nothing Then
                    If Not m_StreamingThread.Join(1000) Then
                        m_StreamingThread.Abort()
                    End If
                End If
                m_StreamingThreadRetry = 0
                m_StreamingDisabled = False
            End If
        Catch ex As Exception
            WriteError(ex, "FacebookStreamingComments.Disconnect")
        End Try
    End Sub

    Protected Overrides Sub _DisposeManaged()
        Me.Disconnect()
        MyBase._DisposeManaged()
    End Sub
    ''' <summary>
    ''' Rebuilds the page list from scratch under a lock on the dictionary itself, which
    ''' GetPageToken also takes. Entries missing a token, ID or name are skipped. Any failure,
    ''' including a repeated page ID rejected by Add, is reported as a login error.
    ''' </summary>
    Private Sub GetPageTokens()
        Try
            Dim x As XmlDocument
            SyncLock m_PageTokens
                m_PageTokens.Clear()
                x = _GetData(API_VERSION & "/me/accounts", "limit=250", m_Token)
                Dim nl = x.SelectNodes("root/data/item")
                For Each n As XmlNode In nl
                    Dim tokenNode = n.SelectSingleNode("access_token")
                    Dim idNode = n.SelectSingleNode("id")
                    Dim nameNode = n.SelectSingleNode("name")

                    If tokenNode IsNot Nothing And idNode IsNot Nothing And nameNode IsNot Nothing Then

                        If Not String.IsNullOrEmpty(tokenNode.InnerText) And Not String.IsNullOrEmpty(idNode.InnerText) And Not String.IsNullOrEmpty(nameNode.InnerText) Then
                            Dim pe As New FacebookPageEntry
                            pe.ID = idNode.InnerText
                            pe.Token = tokenNode.InnerText
                            pe.Name = nameNode.InnerText
                            m_PageTokens.Add(idNode.InnerText, pe)
                        End If
                    End If
                Next
            End SyncLock
        Catch ex As Exception
            Throw New vMixException("Unable to login to Facebook, please try logging in again." & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Asks the Graph API for the object's "from" field and returns that owner's ID. A missing ID
    ''' and a request failure both come back as the same permission message.
    ''' </summary>
    Private Function GetObjectFromID(id As String, token As String) As String
        Dim x As XmlNode
        Try
            x = _GetData(API_VERSION & "/" & id, "fields=from", token)
            Dim nl = x.SelectSingleNode("root/from/id")
            If nl IsNot Nothing Then
                Return nl.InnerText
            Else
                Throw New vMixException("ID not found")
            End If
        Catch ex As Exception
            Throw New vMixException("Could not find entry on Facebook, check to make sure you have the correct permissions and try again." & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The new value is written to the credential store before the field is set, so it is also used
    ''' after a restart.
    ''' </summary>
    Public Property Token As String
        Get
            Return m_Token
        End Get
        Set(value As String)
            CredentialsAPI.WriteCredential("lanviNixFacebookToken", value)
            m_Token = value
        End Set
    End Property

    Public Overrides ReadOnly Property ItemNames As String()
        Get
            Return {"FromPhoto", "FromName", "FromUsername", "Message", "Created", "Photo", "FromFullName"}
        End Get
    End Property

    Public Overrides ReadOnly Property VisibleItemNames As String()
        Get
            Return {"FromPhoto", "FromName", "Message", "Created"}
        End Get
    End Property

    Public Overrides ReadOnly Property Icon As Bitmap
        Get
            Return My.Resources.facebook64
        End Get
    End Property

    ''' <summary>
    ''' Tries the post-only ID first and falls back once to the full ID. A fallback that works sets
    ''' m_StreamingDisabled, and a later success clears it again, so the next call tries the short
    ''' ID first. When the flag is already set, a failure is rethrown.
    ''' </summary>
    Private Sub _UpdateComments()
        Dim ObjID = GetStreamingID()
        If m_StreamingDisabled Then
            ObjID = m_ObjectID
        End If
        Dim x As XmlDocument = Nothing
        Try
            x = _GetData(API_VERSION & "/" & ObjID & "/comments", "filter=stream&limit=800&fields=attachment,id,from,message,created_time&order=reverse_chronological", Me.GetPageToken(m_ObjectPageID))
            m_StreamingDisabled = False
        Catch ex As Exception
            If Not m_StreamingDisabled Then
                ObjID = m_ObjectID
                ' If this fallback also fails, its exception leaves the method from inside the
                ' catch block.
                x = _GetData(API_VERSION & "/" & ObjID & "/comments", "filter=stream&limit=800&fields=attachment,id,from,message,created_time&order=reverse_chronological", Me.GetPageToken(m_ObjectPageID))
                m_StreamingDisabled = True
            Else
                Throw ex
            End If
        End Try
        'Create comments from the xml feed
        Dim nl As XmlNodeList = x.SelectNodes("root/data/item")
        ' The feed arrives newest first and each row is inserted at index 0, so walking backwards
        ' keeps the newest on top. For feed [C,B,A], the inserts run A, B, C and the list ends as
        ' C,B,A.
        For n = nl.Count - 1 To 0 Step -1
            Dim i As XmlNode = nl.Item(n)
            Dim c As New FacebookComment(Me, i)
            _AddComment(c)
        Next
    End Sub

    ''' <summary>
    ''' Polls only when the streaming lock is free, meaning no stream is active.
    ''' </summary>
    Public Overrides Sub Update()
        Try


            If Not String.IsNullOrEmpty(m_ObjectID) Then
                If Monitor.TryEnter(m_StreamingThreadLock) Then
                    Try
                        _UpdateComments()
                    Finally
                        Monitor.Exit(m_StreamingThreadLock)
                    End Try
                Else
                    'the call to _updatecomments is not blocking until
                    'the streaming function is dced or disabled.
                    'This avoids a race condition.
                    If Me.m_StreamingCommentsReceived = 0 Then _UpdateComments()
                End If

                ' Starts the stream at most once per started flag. The thread is a background
                ' thread, so it does not keep the process alive.
                If Not m_StreamingThreadStarted And Not m_StreamingDisabled Then
                    m_StreamingThreadStarted = True
                    m_StreamingThread = New Thread(New ThreadStart(AddressOf _StreamingThread))
                    m_StreamingThread.IsBackground = True
                    m_StreamingThread.Start()
                End If
            End If
            MyBase.Update()
        Catch ex As Exception
            ' Marks the source as failed before rethrowing the original exception to the caller.
            Me.SetStatus(calneRelDataSourceStatus.Update_Error)
            Throw
        End Try
    End Sub

    Private Sub _AddComment(c As FacebookComment)
        ' Polled and streamed comments overlap, and the two threads can add at once. The check by
        ' comment ID, under one lock with the insert, keeps each one to a single row.
        SyncLock m_AddCommentLock
            If Not Exists(c.ID) Then
                ' In photos-only mode, comments without an image attachment are dropped, and all
                ' others pass.
                If Not Me.m_PhotosOnly OrElse Not String.IsNullOrEmpty(c.Photo) Then
                    Dim dr As New FacebookDataRow(Me, c)
                    Insert(0, dr)
                End If
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Returns an empty string when no page is chosen. FacebookComment uses this public form to
    ''' build picture URLs.
    ''' </summary>
    Public Function GetPageToken() As String
        If Not String.IsNullOrEmpty(m_ObjectPageID) Then
            Return GetPageToken(m_ObjectPageID)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Returns an empty string for an empty ID or for a page not in the last loaded list.
    ''' </summary>
    Private Function GetPageToken(pageID As String) As String
        Dim r As String = ""
        If Not String.IsNullOrEmpty(pageID) Then
            SyncLock m_PageTokens
                If m_PageTokens.ContainsKey(pageID) Then
                    r = m_PageTokens.Item(pageID).Token
                End If
            End SyncLock
        End If
        Return r
    End Function

    ''' <summary>
    ''' Always puts the token first in the query string and adds the caller's query after an
    ''' ampersand. The JSON reply is converted to XML and passed to ParseJSONError before it is
    ''' returned.
    ''' </summary>
    Private Function _GetData(path As String, queryString As String, token As String) As XmlDocument
        Try
            Dim qs As String
            If String.IsNullOrEmpty(queryString) Then
                qs = "?access_token=" & token
            Else
                qs = "?access_token=" & token & "&" & queryString
            End If

            Dim uri As New Uri("https://graph.facebook.com/" & path & qs)

            Dim WebClient As New WebClient
            Dim x = JSON.ConvertToXML(WebClient.DownloadString(uri))
            ParseJSONError(x)
            Return x
        Catch ex As WebException
            ' A web error is first passed to ParseWebException, and then the original exception is
            ' rethrown.
            ParseWebException(ex)
            Throw
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reloads tokens from the network on each call. The page whose name matches the saved
    ''' PageName, ignoring case, is selected, with the last match winning. With no match, the first
    ''' page is selected.
    ''' </summary>
    Public Sub FillPages(cbo As Windows.Forms.ComboBox)
        GetPageTokens()
        Dim def = _GetSetting("PageName", "")
        cbo.Items.Clear()
        For Each p In m_PageTokens.Values
            cbo.Items.Add(p)
            If p.Name.ToLower = def.ToLower Then
                cbo.SelectedIndex = cbo.Items.Count - 1
            End If
        Next
        If cbo.Items.Count > 0 Then
            If cbo.SelectedIndex = -1 Then
                cbo.SelectedIndex = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' Lists the page's posts with that page's own token, newest first. A page with no token stops
    ''' with a permission message.
    ''' </summary>
    Public Sub FillPosts(pe As FacebookPageEntry, cbo As Windows.Forms.ComboBox)
        Dim id = pe.ID
        Dim t = pe.Token

        If String.IsNullOrEmpty(t) Then
            Throw New vMixException("You do not have permission to access this page. Confirm you are a page admin for " & pe.Name & " and try logging in again.")
        End If
        cbo.Items.Clear()
        cbo.DisplayMember = "DisplayName"
        Dim l As New List(Of FacebookPost)
        Dim xd As XmlDocument = Nothing
        xd = _GetData(API_VERSION & "/" & id & "/posts", "fields=id,message,created_time", t)
        For Each i As XmlNode In xd.SelectNodes("root/data/item")
            Dim p As New FacebookPost(i, pe)
            ' DisplayName is empty only when the message starts with a line break, for example
            ' "\nHello" gives an empty first line, so such posts are left out of the list.
            If Not String.IsNullOrEmpty(p.DisplayName) Then
                l.Add(p)
            End If
        Next
        l.Sort(New FacebookPostSorter)
        For Each p In l
            cbo.Items.Add(p)
        Next

        If cbo.Items.Count > 0 Then
            cbo.SelectedIndex = 0
        End If
    End Sub

End Class

''' <summary>
''' Shared base for posts and comments. It reads the ID and a creation time, taking "created_time"
''' first and "creation_time" when the first is absent.
''' </summary>
Public Class FacebookObject
    Private m_ID As String = ""
    Private m_CreatedTime As Date = Date.MinValue
    Public Sub New(x As XmlNode)
        Dim n = x.SelectSingleNode("id")
        If n IsNot Nothing Then
            m_ID = n.InnerText
        End If

        n = x.SelectSingleNode("created_time")
        If n IsNot Nothing Then
            ' If the text does not parse, TryParse leaves Date.MinValue, the same value as when no
            ' time node exists.
            Date.TryParse(n.InnerText, m_CreatedTime)
        Else
            n = x.SelectSingleNode("creation_time")
            If n IsNot Nothing Then
                Date.TryParse(n.InnerText, m_CreatedTime)
            End If
        End If
    End Sub

    Public ReadOnly Property ID As String
        Get
            Return m_ID
        End Get
    End Property


    Public ReadOnly Property CreatedTime As Date
        Get
            Return m_CreatedTime
        End Get
    End Property

End Class

Public Class FacebookPostSorter
    Implements Collections.Generic.IComparer(Of FacebookPost)
    ''' <summary>
    ''' Orders later times first. When either side is Nothing, the pair counts as equal.
    ''' </summary>
    Public Function Compare(x As FacebookPost, y As FacebookPost) As Integer Implements IComparer(Of FacebookPost).Compare
        If x IsNot Nothing And y IsNot Nothing Then
            If x.CreatedTime > y.CreatedTime Then Return -1
            If x.CreatedTime < y.CreatedTime Then Return 1
        End If
        Return 0
    End Function

End Class
''' <summary>
''' Reads the sender, text and first attached image from one comment node. A missing node leaves
''' that field as an empty string.
''' </summary>
Public Class FacebookComment
    Inherits FacebookObject
    Private m_FromName As String = ""
    Private m_Message As String = ""
    Private m_FromID As String = ""
    Private m_Photo As String = ""
    Private m_FromUsername As String = ""
    Private m_Source As FacebookDataSource

    Public Sub New(f As FacebookDataSource, x As XmlNode)
        MyBase.New(x)
        m_Source = f

        Dim n = x.SelectSingleNode("from/name")
        If n IsNot Nothing Then
            m_FromName = n.InnerText
        End If

        n = x.SelectSingleNode("from/username")
        If n IsNot Nothing Then
            m_FromUsername = n.InnerText
        End If

        n = x.SelectSingleNode("message")
        If n IsNot Nothing Then
            m_Message = n.InnerText
        End If

        n = x.SelectSingleNode("from/id")

        If n IsNot Nothing Then
            m_FromID = n.InnerText
        End If

        ' Only the image source of the attachment is kept, and an attachment without an image
        ' leaves Photo empty.
        n = x.SelectSingleNode("attachment/media/image/src")

        If n IsNot Nothing Then
            m_Photo = n.InnerText
        End If

    End Sub


    ''' <summary>
    ''' Built on each read from the sender ID and the page token current at that moment, so it is a
    ''' Graph picture URL, not stored data.
    ''' </summary>
    Public ReadOnly Property FromPhoto As String
        Get
            Return "https://graph.facebook.com/" & m_FromID & "/picture?access_token=" & Me.m_Source.GetPageToken
        End Get
    End Property

    ''' <summary>
    ''' Adds the "type=large" parameter to the same URL.
    ''' </summary>
    Public ReadOnly Property FromPhotoLarge As String
        Get
            Return FromPhoto & "&type=large"
        End Get
    End Property


    Public ReadOnly Property FromName As String
        Get
            Return m_FromName
        End Get
    End Property

    Public ReadOnly Property FromUsername As String
        Get
            Return m_FromUsername
        End Get
    End Property


    Public ReadOnly Property Message As String
        Get
            Return m_Message
        End Get
    End Property

    Public ReadOnly Property Photo As String
        Get
            Return m_Photo
        End Get
    End Property


End Class

''' <summary>
''' Holds one page from /me/accounts. ToString returns the name, which is the text a ComboBox shows.
''' </summary>
Public Class FacebookPageEntry
    Public ID As String
    Public Token As String
    Public Name As String
    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class

''' <summary>
''' Post used as a ComboBox item. Page keeps the entry it was loaded under, and ShowDialog saves
''' that page's ID with the post.
''' </summary>
Public Class FacebookPost
    Inherits FacebookObject
    Private m_Message As String = ""
    Private m_Status As String = ""
    Private m_Page As FacebookPageEntry

    Public Sub New(x As XmlNode, p As FacebookPageEntry)

        MyBase.New(x)
        m_Page = p
        Dim n = x.SelectSingleNode("message")
        If n IsNot Nothing Then
            m_Message = n.InnerText
        End If
        n = x.SelectSingleNode("status")
        If n IsNot Nothing Then
            m_Status = n.InnerText
        End If

    End Sub

    Public ReadOnly Property Page As FacebookPageEntry
        Get
            Return m_Page
        End Get
    End Property
    Public ReadOnly Property Status As String
        Get
            Return m_Status
        End Get
    End Property

    Public ReadOnly Property Message As String
        Get
            Return m_Message
        End Get
    End Property

    ''' <summary>
    ''' Returns only the first line of the message, for example "Sale today\nDetails" shows "Sale
    ''' today". An empty message gives "UnnamedPost".
    ''' </summary>
    Public ReadOnly Property DisplayName As String
        Get
            If Not String.IsNullOrEmpty(m_Message) Then
                Using sr = New StringReader(m_Message)
                    Dim s = sr.ReadLine
                    If s IsNot Nothing Then
                        Return s
                    End If
                End Using
            End If
            Return "UnnamedPost"
        End Get
    End Property

End Class

''' <summary>
''' Row keyed by the comment ID, which is what _AddComment checks with Exists to keep each comment
''' to one row.
''' </summary>
Public Class FacebookDataRow
    Inherits vMixDataRow
    Private m_Comment As FacebookComment
    Public Sub New(source As vMixDataSource, c As FacebookComment)
        MyBase.New(source, c.ID)
        m_Comment = c
        ' Fills each named item from the comment. FromPhotoLarge is stored as well, although it is
        ' not among ItemNames.
        Me("FromPhoto") = c.FromPhoto
        Me("FromPhotoLarge") = c.FromPhotoLarge
        Me("FromName") = c.FromName
        Me("FromUsername") = c.FromUsername
        Me("Message") = c.Message
        Me("Created") = c.CreatedTime
        Me("Photo") = c.Photo
        ' Joins name and username with a space, so a blank username leaves a trailing space, as in
        ' "Ann ".
        Me("FromFullName") = c.FromName & " " & c.FromUsername
    End Sub

    ''' <summary>
    ''' Builds an HTML preview, encoding every text value and URL from the comment before it is
    ''' placed in markup.
    ''' </summary>
    Public Overrides Function GetPreview() As String
        ' A row restored from stored XML has no comment, so it gets the preview built from its items.
        If m_Comment Is Nothing Then Return MyBase.GetPreview()
        Dim sb As New Text.StringBuilder
        sb.AppendLine("<blockquote>")

        sb.AppendLine("<table>")

        sb.AppendLine("<tr>")
        sb.AppendLine("<td><img src=""" & WebUtility.HtmlEncode(m_Comment.FromPhoto) & """/></td>")
        sb.AppendLine("<td>" & WebUtility.HtmlEncode(m_Comment.FromName) & "</td>")
        ' Formats the time as, for example, "05-Mar-2024 14:07:09 PM". "HH" is a 24-hour hour, so
        ' "tt" follows it.
        sb.AppendLine("<td>" & m_Comment.CreatedTime.ToString("dd-MMM-yyyy HH:mm:ss tt") & "</td>")
        sb.AppendLine("</tr>")
        sb.AppendLine("</table>")
        sb.AppendLine("<p>")
        sb.AppendLine(WebUtility.HtmlEncode(m_Comment.Message))

        sb.AppendLine("<br /><br />")

        If Not String.IsNullOrEmpty(m_Comment.Photo) Then
            sb.AppendLine("<img src=""" & WebUtility.HtmlEncode(m_Comment.Photo) & """ />")
        End If

        sb.AppendLine("</p>")
        sb.AppendLine("</blockquote>")
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Builds the row from a stored XML node through the base class, leaving m_Comment unset.
    ''' </summary>
    Public Sub New(source As FacebookDataSource, n As XmlNode)
        MyBase.New(source, n)
    End Sub

End Class
