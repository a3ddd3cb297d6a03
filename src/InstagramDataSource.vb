' Polls Instagram for recent images, either by hashtag or by one user, and adds each new one as a
' row. Settings are loaded once in the constructor and written back when the Token setter or the
' dialog changes them. Update picks an endpoint from the search type and fetches it through
' _GetData, which adds the token and converts the JSON reply to XML. Update then keeps only items
' typed "image". User search needs a user ID, which _UpdateUserID looks up from the entered name
' when the dialog is saved.
Imports System.Xml
Imports System.Web

Public Class InstagramDataSource : Inherits vMixDataSource

    Private Enum InstagramSearchType
        TagName
        UserName
    End Enum

    Private m_Token As String = ""
    Private m_TagName As String = ""
    Private m_SearchType As InstagramSearchType = InstagramSearchType.TagName
    Private m_UserName As String = ""
    Private m_UserID As String = ""

    Public Sub New()
        m_Token = _GetSetting("Token", "")
        m_TagName = _GetSetting("TagName", "")
        ' The stored integer converts to the enum, with 0 as TagName and 1 as UserName, matching
        ' the combo box index used in ShowDialog.
        m_SearchType = _GetSetting("SearchType", 0)
        m_UserName = _GetSetting("UserName", "")
        m_UserID = _GetSetting("UserID", "")
    End Sub

    Public Property Token As String
        Get
            Return m_Token
        End Get
        Set(value As String)
            _SetSetting("Token", value)
            m_Token = value
        End Set
    End Property

    Public Overrides ReadOnly Property Icon As Bitmap
        Get
            Return My.Resources.instagram64
        End Get
    End Property

    ''' <summary>
    ''' The access token is always the first query parameter, and extra parameters follow an
    ''' ampersand. For example, "users/search" with "q=abc" requests
    ''' .../v1/users/search?access_token=TOKEN&amp;q=abc. Web errors go to ParseWebException and are
    ''' then rethrown, so callers still see the failure.
    ''' </summary>
    Private Function _GetData(path As String, queryString As String) As XmlDocument
        Try
            If String.IsNullOrEmpty(queryString) Then
                queryString = "?access_token=" & m_Token
            Else
                queryString = "?access_token=" & m_Token & "&" & queryString
            End If

            Dim ep As New Uri("https://api.instagram.com/v1/" & path & queryString)

            Using c As New Net.WebClient
                Dim xmlResponse As XmlDocument = JSON.ConvertToXML(c.DownloadString(ep))
                ParseJSONError(xmlResponse)
                Return xmlResponse
            End Using

        Catch ex As Net.WebException
            ParseWebException(ex)
            Throw
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Overrides Sub Update()
        Try
            Dim xmlImages As XmlDocument = Nothing

            ' Tag search strips every "#", so "#news" queries tags/news. In any other case,
            ' including tag search with no tag set, the stored user ID is used if present. With
            ' neither set, no request is made, but the base update still runs.
            If m_SearchType = InstagramSearchType.TagName AndAlso Not String.IsNullOrEmpty(m_TagName) Then
                Dim tagName As String = m_TagName.Replace("#", "")
                xmlImages = _GetData("tags/" & tagName & "/media/recent", "count=1000")
            ElseIf Not String.IsNullOrEmpty(m_UserID) Then
                xmlImages = _GetData("users/" & m_UserID & "/media/recent", "count=1000")
            End If

            If xmlImages IsNot Nothing Then
                Dim nodes As XmlNodeList = xmlImages.SelectNodes("root/data/item")
                For i As Integer = 0 To nodes.Count - 1
                    Dim n As XmlNode = nodes.Item(i)
                    Dim o As New InstagramObject(n)
                    If o.Type = "image" Then
                        Dim img As New InstagramImage(n)
                        _AddImage(img)
                    End If
                Next
            End If

            MyBase.Update()
        Catch ex As Exception
            ' Any failure marks the source with the update-error status before the exception
            ' propagates.
            SetStatus(calneRelDataSourceStatus.Update_Error)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Images without a photo URL, and IDs already present, are dropped. Each new row is inserted
    ''' at index 0, so later-processed items end up ahead of earlier ones.
    ''' </summary>
    Private Sub _AddImage(c As InstagramImage)
        If String.IsNullOrEmpty(c.Photo) Then Return
        If Exists(c.ID) Then Return
        Dim r As New InstagramDataRow(Me, c)
        Insert(0, r)
    End Sub

    Private Sub _UpdateUserID()
        If String.IsNullOrEmpty(m_UserName) = False Then
            Dim xmlResponse As XmlDocument = _GetData("users/search", "q=" & m_UserName)
            For Each itemNode As XmlNode In xmlResponse.SelectNodes("root/data/item")
                Dim usernameNode As XmlNode = itemNode.SelectSingleNode("username")
                If usernameNode IsNot Nothing Then
                    If usernameNode.InnerText.ToLower = m_UserName.ToLower.Replace("@", "") Then
                        Dim idNode As XmlNode = itemNode.SelectSingleNode("id")
                        If idNode IsNot Nothing Then
                            m_UserID = idNode.InnerText
                            _SetSetting("UserID", m_UserID)
                        End If
                    End If
                End If
            Next
        Else
            m_UserID = ""
            _SetSetting("UserID", m_UserID)
        End If
    End Sub

    Overrides Sub ShowDialog()
        Dim changed As Boolean = False

        Dim f As New frmInstagramSettings
        f.Provider = Me
        f.cboFeedType.SelectedIndex = m_SearchType
        f.txtUserName.Text = m_UserName
        f.txtTagName.Text = m_TagName
        If f.ShowDialog = Windows.Forms.DialogResult.OK Then

            ' All three settings are saved together when any one of them changed. The user ID is
            ' then looked up again and the existing rows cleared, so the next update starts from
            ' the new feed.
            If m_TagName <> f.txtTagName.Text Or m_UserName <> f.txtUserName.Text Or (f.cboFeedType.SelectedIndex <> m_SearchType) Then
                _SetSetting("SearchType", f.cboFeedType.SelectedIndex)
                m_SearchType = f.cboFeedType.SelectedIndex

                _SetSetting("TagName", f.txtTagName.Text)
                m_TagName = f.txtTagName.Text

                _SetSetting("UserName", f.txtUserName.Text)
                m_UserName = f.txtUserName.Text

                _UpdateUserID()

                changed = True
            End If

            If changed Then Clear()
        End If
    End Sub

    Public Overrides Sub Connect()
        If String.IsNullOrEmpty(m_Token) Then Throw New vMixException("Instagram Login has not been configured, click the Instagram Icon to begin")
        MyBase.Connect()
    End Sub

End Class
