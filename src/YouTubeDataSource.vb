Imports lanviNix.YouTube

''' <summary>
''' The live chat of the account's active YouTube broadcast. The access token from the login is
''' kept in the settings.
''' </summary>
Public Class YouTubeDataSource
    Inherits vMixDataSource

    Private m_API As YouTubeLiveAPI2
    Private m_ChatID As String

    Public Overrides ReadOnly Property Name As String
        Get
            Return "YouTube"
        End Get
    End Property

    Public Overrides ReadOnly Property Icon As Bitmap
        Get
            Return My.Resources.youtube64
        End Get
    End Property

    Public Overrides ReadOnly Property ItemNames As String()
        Get
            Return {"FromPhoto", "FromName", "Message", "Created"}
        End Get
    End Property

    Public Overrides ReadOnly Property IsFastUpdate As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Logs in through the calneRel cloud as the Twitch login does, and keeps the token.
    ''' </summary>
    Public Overrides Sub ShowDialog()
        Dim token As String = TwitchChatClient.GetToken("YouTube")
        If Not String.IsNullOrEmpty(token) Then _SetSetting("Token", token)
    End Sub

    Public Overrides Sub Connect()
        Dim token As String = _GetSetting("Token", "")
        If String.IsNullOrEmpty(token) Then
            Throw New vMixException("YouTube Login has not been configured, click the YouTube Icon to begin")
        End If
        m_API = New YouTubeLiveAPI2(token)
        m_ChatID = ""
        For Each b As YouTubeBroadcast In m_API.GetBroadcasts(YTBroadcastStatus.active, 50, False)
            If Not String.IsNullOrEmpty(b.LiveChatId) Then
                m_ChatID = b.LiveChatId
                Exit For
            End If
        Next
        If String.IsNullOrEmpty(m_ChatID) Then
            Throw New vMixException("No active YouTube live broadcast was found")
        End If
        MyBase.Connect()
    End Sub

    Public Overrides Sub Update()
        Try
            ' The reply is oldest first, so inserting each new message at 0 leaves the newest on top.
            For Each m As YouTubeLiveChatMessage In m_API.GetLiveChatMessages(m_ChatID)
                If (m.IsTextMessage Or m.IsSuperChatMessage) AndAlso Not Exists(m.SafeID) Then
                    Dim r As New vMixDataRow(Me, m.SafeID)
                    r("FromPhoto") = m.ProfileImageUrl
                    r("FromName") = m.DisplayName
                    r("Message") = m.DisplayMessage
                    Dim created As Date
                    r("Created") = If(Date.TryParse(m.PublishedAt, created), created, Now)
                    Insert(0, r)
                End If
            Next
            MyBase.Update()
        Catch ex As Exception
            SetStatus(calneRelDataSourceStatus.Update_Error)
            Throw
        End Try
    End Sub

End Class
