Imports System.Net
Imports System.Web
Imports System.Xml

''' <summary>
''' Posts from the public Bluesky API, found by a search query or read from one handle's feed. No
''' login is needed. The settings are read on each update, so a change applies at once.
''' </summary>
Public Class BlueskyDataSource
    Inherits vMixDataSource

    Private Const API_URL As String = "https://public.api.bsky.app/xrpc/"

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Bluesky"
        End Get
    End Property

    Public Overrides ReadOnly Property Icon As Bitmap
        Get
            Return My.Resources.bluesky64
        End Get
    End Property

    Public Overrides ReadOnly Property Source As Bitmap
        Get
            Return My.Resources.bluesky256
        End Get
    End Property

    Public Overrides ReadOnly Property ItemNames As String()
        Get
            ' These keys must match the ones BlueskyDataRow sets.
            Return {"FromPhoto", "FromPhotoLarge", "FromName", "FromUsername", "Message", "Created", "Photo", "FromFullName"}
        End Get
    End Property

    Public Overrides ReadOnly Property VisibleItemNames As String()
        Get
            Return {"FromPhoto", "FromName", "Message", "Created"}
        End Get
    End Property

    Private ReadOnly Property FeedType As BlueskyFeedType
        Get
            Return CInt(_GetSetting("FeedType", 0))
        End Get
    End Property

    Public Overrides Sub ShowDialog()
        Using f As New frmBlueskySettings
            ' Items are added in enum order, so the selected index is the feed type.
            For Each t As BlueskyFeedType In [Enum].GetValues(GetType(BlueskyFeedType))
                f.cboFeedType.Items.Add(t.ToString)
            Next
            f.cboFeedType.SelectedIndex = FeedType
            f.txtSearch.Text = _GetSetting("Search", "")
            f.txtScreenName.Text = _GetSetting("ScreenName", "")
            f.chkPhotosOnly.Checked = _GetSetting("PhotosOnly", 0) = 1
            f.chkRemoveURLs.Checked = _GetSetting("RemoveURLs", 1) = 1

            If f.ShowDialog() = DialogResult.OK Then
                Dim changed As Boolean = f.cboFeedType.SelectedIndex <> FeedType Or
                    f.txtSearch.Text <> _GetSetting("Search", "") Or f.txtScreenName.Text <> _GetSetting("ScreenName", "")
                _SetSetting("FeedType", f.cboFeedType.SelectedIndex)
                _SetSetting("Search", f.txtSearch.Text)
                _SetSetting("ScreenName", f.txtScreenName.Text)
                _SetSetting("PhotosOnly", If(f.chkPhotosOnly.Checked, 1, 0))
                _SetSetting("RemoveURLs", If(f.chkRemoveURLs.Checked, 1, 0))
                ' Rows of the old feed are dropped only when the clear box is ticked.
                If changed And f.chkClear.Checked Then Clear()
            End If
        End Using
    End Sub

    Public Overrides Sub Connect()
        If FeedType = BlueskyFeedType.Search AndAlso String.IsNullOrEmpty(_GetSetting("Search", "")) Then
            Throw New vMixException("Bluesky Search Query has not been configured")
        End If
        If FeedType = BlueskyFeedType.AuthorFeed AndAlso String.IsNullOrEmpty(_GetSetting("ScreenName", "")) Then
            Throw New vMixException("Bluesky Handle has not been configured")
        End If
        MyBase.Connect()
    End Sub

    Public Overrides Sub Update()
        Try
            Dim nodes As XmlNodeList
            If FeedType = BlueskyFeedType.Search Then
                nodes = _GetData("app.bsky.feed.searchPosts?q=" & HttpUtility.UrlEncode(_GetSetting("Search", ""))).SelectNodes("root/posts/item")
            Else
                ' "@username" and "username" name the same handle.
                nodes = _GetData("app.bsky.feed.getAuthorFeed?actor=" & HttpUtility.UrlEncode(_GetSetting("ScreenName", "").TrimStart("@"c))).SelectNodes("root/feed/item/post")
            End If
            Dim removeURLs As Boolean = _GetSetting("RemoveURLs", 1) = 1
            Dim photosOnly As Boolean = _GetSetting("PhotosOnly", 0) = 1
            ' The reply is newest first and each post is inserted at 0, so the list is walked
            ' backwards to leave the newest on top.
            For i As Integer = nodes.Count - 1 To 0 Step -1
                Dim p As New BlueskyPost(nodes(i))
                If removeURLs Then p.RemoveURLs()
                If (Not photosOnly OrElse p.MediaImages.Length > 0) AndAlso Not Exists(p.ID) Then
                    Insert(0, New BlueskyDataRow(Me, p))
                End If
            Next
            MyBase.Update()
        Catch ex As Exception
            SetStatus(calneRelDataSourceStatus.Update_Error)
            Throw
        End Try
    End Sub

    Private Function _GetData(path As String) As XmlDocument
        Try
            Dim c As New WebClient With {.Encoding = System.Text.Encoding.UTF8}
            Dim x As XmlDocument = JSON.ConvertToXML(c.DownloadString(API_URL & path))
            ParseJSONError(x)
            Return x
        Catch ex As WebException
            ParseWebException(ex)
            Throw
        End Try
    End Function

End Class
