' Pulls posts from the Twitter REST API over OAuth and keeps them as rows, newest first.
' ShowDialog edits the stored settings and finishes the PIN handshake that the shared Login
' starts. Connect reads the settings back, checks them and builds the OAuth client that every
' request needs, so it must run before Update. Update throttles fetches with _CheckRateLimit;
' _Update then picks an endpoint by feed type and walks the items oldest to newest, handing each
' to _AddTweet, which filters, removes duplicates and inserts at the top. TwitterDataRow maps one
' Tweet onto named items.
Imports System.Web
Imports System.Xml.XPath
Imports System.Text
Imports System.Xml
''' <summary>
''' ShowDialog fills the combo in GetValues order and saves its SelectedIndex as the type, so each
''' member's implicit value must equal its position; reordering or giving explicit values breaks
''' that mapping.
''' </summary>
Public Enum TwitterFeedType
    Search
    HomeTimeline
    UserTimeline
    Favorites
End Enum
Public Class TwitterDataSource
    Inherits vMixDataSource
    ''' <summary>
    ''' Set only in Connect; until then it is Nothing and _GetData throws "Not Authenticated".
    ''' </summary>
    Private m_OAuth As OAuthClient
    Private m_Search As String
    Private m_ScreenName As String
    Private m_Type As TwitterFeedType = TwitterFeedType.Search
    ''' <summary>
    ''' Starts at Date.MinValue, so the first Update always passes the rate check.
    ''' </summary>
    Private m_LastUpdate As Date
    Private m_Original As Boolean = False
    Private m_Retweet As Boolean = False
    Private m_PhotosOnly As Boolean = False
    ''' <summary>
    ''' Shared constants, because the shared Login needs them without an instance.
    ''' </summary>
    Private Const m_Key As String = "YOUR_CONSUMER_KEY"
    Private Const m_Secret As String = "YOUR_CONSUMER_SECRET"
    Private m_LogoBlue As Boolean = False
    Private m_RemoveURLs As Boolean = True
    ''' <summary>
    ''' Every value lands in the collection as a string, flags as "0"/"1" and Type as its enum
    ''' number, so Connect converts them back.
    ''' </summary>
    Protected Overrides Function _GetDialogCredentials() As System.Collections.Specialized.NameValueCollection
        Dim _NameValue As New System.Collections.Specialized.NameValueCollection

        _NameValue.Item("Token") = _GetSetting("Token", "")
        _NameValue.Item("Secret") = _GetSetting("Secret", "")
        _NameValue.Item("Search") = _GetSetting("Search", "examplechannel")
        _NameValue.Item("Type") = _GetSetting("Type", TwitterFeedType.Search)
        _NameValue.Item("Original") = _GetSetting("Original", 0)
        _NameValue.Item("Retweet") = _GetSetting("Retweet", 0)
        _NameValue.Item("PhotosOnly") = _GetSetting("PhotosOnly", 0)
        _NameValue.Item("LogoBlue") = _GetSetting("LogoBlue", 0)
        _NameValue.Item("ScreenName") = _GetSetting("ScreenName", "@examplechannel")
        _NameValue.Item("RemoveURLs") = _GetSetting("RemoveURLs", 1)

        _GetDialogCredentials = _NameValue

    End Function
    Public Overrides Sub Connect()
        Dim _NameValue As System.Collections.Specialized.NameValueCollection = _GetDialogCredentials()
        Dim _Token As String = _NameValue.Item("Token")
        Dim _Secret As String = _NameValue.Item("Secret")
        Dim _Search As String = _NameValue.Item("Search")
        Dim _ScreenName As String = _NameValue.Item("ScreenName")
        ' Implicit string-to-Integer conversion; a stored value that is not numeric throws
        ' InvalidCastException here.
        Dim _Original As Integer = _NameValue.Item("Original")
        Dim _Retweet As Integer = _NameValue.Item("Retweet")
        Dim _PhotosOnly As Integer = _NameValue.Item("PhotosOnly")
        Dim _LogoBlue As Integer = _NameValue.Item("LogoBlue")
        Dim _Type As TwitterFeedType = _NameValue.Item("Type")
        Dim _RemoveURLs As Integer = _NameValue.Item("RemoveURLs")
        ' Token and secret are checked first, then the one field the chosen feed type needs; both
        ' Or operands are evaluated.
        If String.IsNullOrEmpty(_Token) Or String.IsNullOrEmpty(_Secret) Then
            Throw New vMixException("Twitter Login has not been configured, click the Twitter icon to begin")
        End If
        If _Type = TwitterFeedType.Search AndAlso String.IsNullOrEmpty(_Search) Then
            Throw New vMixException("Twitter Search Query has not been configured")
        End If
        If _Type = TwitterFeedType.UserTimeline AndAlso String.IsNullOrEmpty(_ScreenName) Then
            Throw New vMixException("Twitter Screen Name for User Timeline has not been configured")
        End If

        ' All checks run before any field changes, so a failed Connect leaves the previous state
        ' untouched.
        m_OAuth = New OAuthClient(m_Key, m_Secret)
        m_OAuth.SetToken(_Token, _Secret)
        m_Search = _Search
        m_Type = _Type
        m_ScreenName = _ScreenName

        ' Only exactly 1 counts as set; any other stored value reads as False.
        If _Original = 1 Then
            m_Original = True
        Else
            m_Original = False
        End If
        If _Retweet = 1 Then
            m_Retweet = True
        Else
            m_Retweet = False
        End If
        If _PhotosOnly = 1 Then
            m_PhotosOnly = True
        Else
            m_PhotosOnly = False
        End If

        If _LogoBlue = 1 Then
            m_LogoBlue = True
        Else
            m_LogoBlue = False
        End If

        If _RemoveURLs = 1 Then
            m_RemoveURLs = True
        Else
            m_RemoveURLs = False
        End If

        ' Called last, after every field holds the new settings.
        MyBase.Connect()
    End Sub
    Public Overrides Sub ShowDialog()
        Dim frmTwitterSettings As New frmTwitterSettings
        Dim _RequireReset As Boolean = False

        ' Kept in a local for comparison with the combo's index after the dialog closes.
        Dim _Type As TwitterFeedType = _GetSetting("Type", TwitterFeedType.Search)
        If _GetSetting("Original", 0) = 1 Then
            frmTwitterSettings.chkOriginal.Checked = True
        Else
            frmTwitterSettings.chkOriginal.Checked = False
        End If
        If _GetSetting("Retweet", 0) = 1 Then
            frmTwitterSettings.chkRetweets.Checked = True
        Else
            frmTwitterSettings.chkRetweets.Checked = False
        End If
        If _GetSetting("PhotosOnly", 0) = 1 Then
            frmTwitterSettings.chkPhotosOnly.Checked = True
        Else
            frmTwitterSettings.chkPhotosOnly.Checked = False
        End If

        ' The two radio buttons stand in for one flag; white is checked whenever the stored value
        ' is not 1.
        If _GetSetting("LogoBlue", 0) = 1 Then
            frmTwitterSettings.rBlue.Checked = True
        Else
            frmTwitterSettings.rWhite.Checked = True
        End If

        If _GetSetting("RemoveURLs", 1) = 1 Then
            frmTwitterSettings.chkRemoveURLs.Checked = True
        Else
            frmTwitterSettings.chkRemoveURLs.Checked = False
        End If

        frmTwitterSettings.txtPin.Text = _GetSetting("Pin", "")
        frmTwitterSettings.txtSearch.Text = _GetSetting("Search", "examplechannel")
        frmTwitterSettings.txtScreenName.Text = _GetSetting("ScreenName", "@examplechannel")

        frmTwitterSettings.cboFeedType.Items.Clear()
        ' Adding items in enum order makes the item index equal to the enum value.
        For Each _E As TwitterFeedType In [Enum].GetValues(GetType(TwitterFeedType))
            frmTwitterSettings.cboFeedType.Items.Add(_E.ToString)
            If _E = _Type Then
                frmTwitterSettings.cboFeedType.SelectedIndex = frmTwitterSettings.cboFeedType.Items.Count - 1
            End If
        Next
        ' A stored type with no matching member would leave nothing selected, so the first entry
        ' (Search) is chosen.
        If frmTwitterSettings.cboFeedType.SelectedIndex < 0 Then
            frmTwitterSettings.cboFeedType.SelectedIndex = 0
        End If

        If frmTwitterSettings.ShowDialog() = DialogResult.OK Then
            ' The token exchange happens only when the form holds an OAuth client and the PIN
            ' differs from the stored one, so reopening the dialog with the same PIN skips it.
            If frmTwitterSettings.Auth IsNot Nothing Then
                Dim _Pin As String = frmTwitterSettings.txtPin.Text
                If _Pin <> _GetSetting("Pin", "") Then
                    ' The PIN is sent as oauth_verifier; the access token and secret that come
                    ' back replace the stored ones, and the PIN is saved so it is not exchanged
                    ' twice.
                    Dim _NameValue = frmTwitterSettings.Auth.GetResponseNameValue(New Uri("https://api.twitter.com/oauth/access_token?oauth_verifier=" & _Pin), "POST")
                    Dim _Token As String = _NameValue.Item("oauth_token")
                    Dim _Secret As String = _NameValue.Item("oauth_token_secret")
                    _SetSetting("Token", _Token)
                    _SetSetting("Secret", _Secret)
                    _SetSetting("Pin", _Pin)

                End If
            End If

            ' Compared with the stored values, since the fields hold their defaults until Connect.
            If frmTwitterSettings.chkRetweets.Checked <> (_GetSetting("Retweet", 0) = 1) Then
                m_Retweet = frmTwitterSettings.chkRetweets.Checked
                _WriteBoolean("Retweet", m_Retweet)
                _RequireReset = True
            End If

            If frmTwitterSettings.chkPhotosOnly.Checked <> (_GetSetting("PhotosOnly", 0) = 1) Then
                m_PhotosOnly = frmTwitterSettings.chkPhotosOnly.Checked
                _WriteBoolean("PhotosOnly", m_PhotosOnly)
                _RequireReset = True
            End If


            If frmTwitterSettings.txtSearch.Text <> _GetSetting("Search", "examplechannel") Then
                m_Search = frmTwitterSettings.txtSearch.Text
                _SetSetting("Search", m_Search)
                _RequireReset = True
            End If
            If frmTwitterSettings.txtScreenName.Text <> _GetSetting("ScreenName", "@examplechannel") Then
                m_ScreenName = frmTwitterSettings.txtScreenName.Text
                _SetSetting("ScreenName", m_ScreenName)
                _RequireReset = True
            End If
            ' Works because the combo index equals the enum value; see TwitterFeedType.
            If frmTwitterSettings.cboFeedType.SelectedIndex <> _Type Then
                ' The fields change here too, but Connect later reloads them from the settings
                ' anyway.
                m_Type = frmTwitterSettings.cboFeedType.SelectedIndex
                _SetSetting("Type", m_Type)
                _RequireReset = True
            End If
            If frmTwitterSettings.chkOriginal.Checked <> (_GetSetting("Original", 0) = 1) Then
                m_Original = frmTwitterSettings.chkOriginal.Checked
                _WriteBoolean("Original", m_Original)
                _RequireReset = True
            End If

            If frmTwitterSettings.rBlue.Checked <> (_GetSetting("LogoBlue", 0) = 1) Then
                m_LogoBlue = frmTwitterSettings.rBlue.Checked
                _WriteBoolean("LogoBlue", m_LogoBlue)
                _RequireReset = True
            End If

            If frmTwitterSettings.chkRemoveURLs.Checked <> (_GetSetting("RemoveURLs", 1) = 1) Then
                m_RemoveURLs = frmTwitterSettings.chkRemoveURLs.Checked
                _WriteBoolean("RemoveURLs", m_RemoveURLs)
                _RequireReset = True
            End If

            ' Rows are cleared only when a feed setting changed and chkClear is ticked; a new PIN
            ' alone never clears.
            If _RequireReset And frmTwitterSettings.chkClear.Checked Then
                Me.Clear()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Flags are stored as 1/0 so that the "= 1" checks elsewhere read them back.
    ''' </summary>
    Private Sub _WriteBoolean(ByVal name As String, ByVal value As Boolean)
        If value Then
            _SetSetting(name, 1)
        Else
            _SetSetting(name, 0)
        End If
    End Sub
    ''' <summary>
    ''' First step of the PIN flow: obtains a request token, attaches it to a new client and opens
    ''' the authorize page in the browser. The returned client carries that token for the
    ''' access_token exchange in ShowDialog.
    ''' </summary>
    Public Shared Function Login() As OAuthClient
        Dim _OAuth As New OAuthClient(m_Key, m_Secret)
        Dim _NameValue = _OAuth.GetResponseNameValue(New Uri("https://api.twitter.com/oauth/request_token"), "POST")
        Dim _Token As String = _NameValue.Item("oauth_token")
        Dim _Secret As String = _NameValue.Item("oauth_token_secret")
        _OAuth.SetToken(_Token, _Secret)
        System.Diagnostics.Process.Start("https://api.twitter.com/oauth/authorize?oauth_token=" & _Token)
        Return _OAuth
    End Function
    Private Function _Search(ByVal query As String) As XmlDocument
        ' Asks for up to 100 recent posts with full-length text; the query is URL-encoded before
        ' being appended.
        Return _GetData(New Uri("https://api.twitter.com/1.1/search/tweets.json?count=100&q=" & m_OAuth.URLEncode(query) & "&result_type=recent&tweet_mode=extended"))
    End Function
    Private Function _UserTimeline(ByVal screenName As String) As XmlDocument
        ' The default screen name carries an "@", e.g. "@examplechannel" becomes "examplechannel";
        ' only one leading "@" is removed.
        If screenName.StartsWith("@") Then
            screenName = screenName.Substring(1)
        End If
        Return _GetData(New Uri("https://api.twitter.com/1.1/statuses/user_timeline.json?count=100&screen_name=" & m_OAuth.URLEncode(screenName) & "&tweet_mode=extended"))
    End Function

    Private Function _HomeTimeline() As XmlDocument
        Return _GetData(New Uri("https://api.twitter.com/1.1/statuses/home_timeline.json?count=100&tweet_mode=extended"))
    End Function
    Private Function _Favorites() As XmlDocument
        Return _GetData(New Uri("https://api.twitter.com/1.1/favorites/list.json?count=100&tweet_mode=extended"))
    End Function
    ''' <summary>
    ''' The client returns the JSON response as an XmlDocument, which _Update queries with XPath.
    ''' </summary>
    Private Function _GetData(ByVal u As Uri) As XmlDocument
        If m_OAuth Is Nothing Then Throw New vMixException("Not Authenticated")
        Try
            Return m_OAuth.GetResponseJSON(u, "GET")
        Catch ex As System.Net.WebException
            ' The WebException goes to ParseWebException, then the bare Throw rethrows it with its
            ' stack intact.
            ParseWebException(ex)
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Each Tweet goes through three filters (retweet handling, photos only, duplicate ID) before
    ''' insertion.
    ''' </summary>
    Private Sub _AddTweet(t As Tweet)
        ' A non-Nothing Original marks a retweet; with m_Original set it is swapped for the post
        ' it repeats.
        If t.Original IsNot Nothing Then
            If m_Original Then
                t = t.Original
            End If
        Else
            ' With m_Retweet set, posts that are not retweets are dropped here.
            If m_Retweet Then Exit Sub
        End If
        If m_PhotosOnly Then
            ' A missing image array and an empty one are both treated as having no photo.
            If Not t.MediaImages Is Nothing Then
                If t.MediaImages.Length = 0 Then
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        End If
        ' Checked after any swap, so one original post retweeted by several accounts appears once.
        If Me.Exists(t.ID) Then
            Exit Sub
        End If
        Me.Insert(0, New TwitterDataRow(Me, t))
    End Sub
    Private Sub _Update()
        Dim _XML As XmlDocument = Nothing
        Dim _Nodes As XmlNodeList = Nothing
        ' Search wraps its results in a statuses object; the timeline and favourites responses are
        ' a top-level array, hence the different XPath.
        Select Case m_Type
            Case TwitterFeedType.HomeTimeline
                _XML = _HomeTimeline()
                _Nodes = _XML.SelectNodes("root/item")
            Case TwitterFeedType.UserTimeline
                _XML = _UserTimeline(m_ScreenName)
                _Nodes = _XML.SelectNodes("root/item")
            Case TwitterFeedType.Favorites
                _XML = _Favorites()
                _Nodes = _XML.SelectNodes("root/item")
            Case Else
                _XML = _Search(m_Search)
                _Nodes = _XML.SelectNodes("root/statuses/item")
        End Select
        ' Responses list newest first; walking backwards while inserting at index 0 keeps the
        ' newest on top, e.g. [C,B,A]: A is inserted, then B above it, then C, giving [C,B,A].
        For _Indx As Integer = _Nodes.Count - 1 To 0 Step -1
            Dim _Node As XmlNode = _Nodes.Item(_Indx)
            Dim _Tweet As New Tweet(_Node)
            ' URLs are stripped before filtering, so the Message item never includes them.
            If m_RemoveURLs Then
                _Tweet.RemoveURLs()
            End If
            _AddTweet(_Tweet)
        Next
        ' Set only after the whole batch is processed; if a fetch throws, the timestamp stays put
        ' and the next Update retries at once.
        m_LastUpdate = Now
    End Sub
    Public Overrides Sub Update()
        Try
            ' 5 seconds between fetches for Search and UserTimeline, 60 seconds for HomeTimeline
            ' and Favorites.
            Dim _MinTime As TimeSpan = TimeSpan.FromSeconds(5)
            Select Case m_Type
                Case TwitterFeedType.HomeTimeline, TwitterFeedType.Favorites
                    _MinTime = TimeSpan.FromSeconds(60)
                Case Else
            End Select
            ' Last fetch at time T with Search means no new fetch before T+5s; earlier calls skip
            ' the request but still run the base Update.
            If _CheckRateLimit(_MinTime) Then
                _Update()
            End If
            MyBase.Update()
        Catch ex As Exception
            ' The error status is set before rethrowing, so the caller still sees the exception.
            Me.SetStatus(calneRelDataSourceStatus.Update_Error)
            Throw
        End Try

    End Sub
    Private Function _CheckRateLimit(ByVal r As TimeSpan) As Boolean
        ' The "<=" lets a call made exactly at the interval boundary fetch.
        If m_LastUpdate.Add(r) <= Now Then
            Return True
        End If
        Return False
    End Function
    Public Overrides ReadOnly Property Icon As Drawing.Bitmap
        Get
            Return My.Resources.twitter64
        End Get
    End Property
    Public Overrides ReadOnly Property Source As Drawing.Bitmap
        Get
            ' Source and SourceName branch on the same flag so the bitmap and its file name always
            ' match.
            If m_LogoBlue Then
                Return My.Resources.twitterblue256
            Else
                Return My.Resources.twitterwhite256
            End If
        End Get
    End Property
    Public Overrides ReadOnly Property [SourceName] As String
        Get
            If m_LogoBlue Then
                Return "twitterblue256.png"
            Else
                Return "twitterwhite256.png"
            End If
        End Get

    End Property

    Public Overrides ReadOnly Property ItemNames As String()
        Get
            ' Column names for the data source; each matches a key that TwitterDataRow fills.
            Return {"FromPhoto", "FromName", "FromUsername", "Message", "Created", "Photo", "FromFullName"}
        End Get
    End Property
    Public Overrides ReadOnly Property VisibleItemNames As String()
        Get
            Return {"FromPhoto", "FromName", "Message", "Created"}
        End Get
    End Property
    Public Overrides ReadOnly Property Name As String
        Get
            Return "Twitter"
        End Get
    End Property
End Class
''' <summary>
''' One row per post, keyed by the post ID, which _AddTweet's Exists check relies on.
''' </summary>
Public Class TwitterDataRow
    Inherits vMixDataRow
    Public Sub New(ByVal source As TwitterDataSource, ByVal t As Tweet)
        ' The Tweet ID becomes the row ID used for duplicate checks and for GetPreview's status
        ' link.
        MyBase.New(source, t.ID)
        Me.Item("FromPhoto") = t.ProfileImage
        Me.Item("FromPhotoLarge") = t.ProfileImageLarge
        Me.Item("FromName") = t.Name
        ' Screen names come without the "@", which is added for display.
        Me.Item("FromUsername") = "@" & t.ScreenName
        ' Post text can hold HTML entities such as &amp;, which are decoded before display.
        Me.Item("Message") = HttpUtility.HtmlDecode(t.Text)
        Me.Item("Created") = t.Created
        ' Only the first attached image is shown; with none, Photo is never set.
        If t.MediaImages IsNot Nothing Then
            If t.MediaImages.Length > 0 Then
                Me.Item("Photo") = t.MediaImages(0)
            End If
        End If
        ' E.g. name "Example" and screen name "example" give "Example @example".
        Me.Item("FromFullName") = t.Name & " @" & t.ScreenName
    End Sub
    ''' <summary>
    ''' Returns an embed snippet: Twitter's widgets script replaces the blockquote with the rendered
    ''' post whose ID matches this row.
    ''' </summary>
    Public Overrides Function GetPreview() As String
        Dim _SB As New StringBuilder
        _SB.AppendLine("<blockquote class=""twitter-tweet""><a href=""https://twitter.com/twitterapi/statuses/" & Me.ID & """>Loading Tweet</a></blockquote>")
        _SB.AppendLine("<script async src=""//platform.twitter.com/widgets.js"" charset=""utf-8""></script>")
        Return _SB.ToString
    End Function
    ''' <summary>
    ''' Builds a row straight from an XmlNode through the base constructor, without a Tweet.
    ''' </summary>
    Public Sub New(ByVal source As TwitterDataSource, ByVal n As XmlNode)
        MyBase.New(source, n)
    End Sub
End Class
