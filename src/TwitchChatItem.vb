''' <summary>
''' Holds one chat line that TwitchChatClient queues when a user's PRIVMSG arrives: the sender's
''' login (the text before "!" in the source prefix), the message text, and the local time the item
''' was created.
''' </summary>
Public Class TwitchChatItem

    Private m_Message As String
    Private m_Login As String
    Private m_Created As DateTime

    Public Sub New(szLogin As String, szMessage As String)

        m_Login = szLogin
        m_Message = szMessage
        m_Created = Now


    End Sub

    Public ReadOnly Property Login() As String
        Get
            Return m_Login
        End Get
    End Property

    Public ReadOnly Property Message() As String
        Get
            Return m_Message
        End Get
    End Property

    Public ReadOnly Property Created() As DateTime
        Get
            Return m_Created
        End Get
    End Property

End Class
