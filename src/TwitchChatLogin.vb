''' <summary>
''' Profile returned and cached by TwitchChatClient.GetLogin: the login exactly as requested, which
''' is also the cache key, plus the display name and profile image URL read from the helix users
''' reply; all three are set once and read-only.
''' </summary>
Public Class TwitchChatLogin

    Private m_Login As String
    Private m_DisplayName As String
    Private m_ProfileImageURL As String

    Public Sub New(szLogin As String, szDisplayName As String, szProfileImageURL As String)

        m_Login = szLogin
        m_DisplayName = szDisplayName
        m_ProfileImageURL = szProfileImageURL

    End Sub

    Public ReadOnly Property Login() As String
        Get
            Return m_Login
        End Get
    End Property

    Public ReadOnly Property DisplayName() As String
        Get
            Return m_DisplayName
        End Get
    End Property

    Public ReadOnly Property ProfileImageURL() As String
        Get
            Return m_ProfileImageURL
        End Get
    End Property

End Class
