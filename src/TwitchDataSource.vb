' Feeds Twitch chat into vMix data rows. Token and channel are read from settings when the source
' is created and saved again when changed in frmTwitchSettings. Connect creates a TwitchChatClient
' from the current values and Disconnect disposes it. Each Update drains the client's pending
' chats, pairs each one with its sender's login details, and inserts it as a TwitchDataRow at the
' top before calling the base Update.
Imports System.Xml
Imports System.ComponentModel

Public Class TwitchDataSource
    Inherits vMixDataSource


    Private m_Token As String
    Private m_Channel As String
    Private WithEvents m_Client As TwitchChatClient
    ''' <summary>
    ''' Set by CancelUpdate and polled once per chat in Update; it is reset after the loop so the
    ''' next Update runs in full.
    ''' </summary>
    Private m_CancelUpdate As Boolean = False
    ''' <summary>
    ''' Shared by every instance and incremented before each new row, so row IDs keep rising from
    ''' the starting tick count.
    ''' </summary>
    Private Shared m_UniqueID As Long = Environment.TickCount

    Public Overrides Sub CancelUpdate()
        m_CancelUpdate = True
    End Sub

    Public Overrides ReadOnly Property Icon As System.Drawing.Bitmap
        Get
            Return My.Resources.twitch64
        End Get
    End Property

    Public Overrides ReadOnly Property Source As System.Drawing.Bitmap
        Get
            Return My.Resources.twitch256
        End Get
    End Property

    Public Overrides Sub ShowDialog()
        Using f As New frmTwitchSettings

            f.Token = Me.m_Token
            f.txtChannelName.Text = Me.m_Channel
            If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If m_Token <> f.Token Or
                    m_Channel <> f.txtChannelName.Text Then

                    ' Only a channel change clears existing rows; a new token on its own keeps
                    ' them.
                    If m_Channel <> f.txtChannelName.Text Then
                        MyBase.Clear()
                    End If
                    m_Token = f.Token
                    m_Channel = f.txtChannelName.Text
                    _SetSetting("Token", m_Token)
                    _SetSetting("Channel", m_Channel)
                    ' Connect reuses an existing client, so the client is rebuilt here to pick up
                    ' the new token and channel; a disconnected source stays disconnected.
                    If IsConnected() Then
                        Disconnect()
                        Connect()
                    End If
                End If
            End If
        End Using
    End Sub

    Public Overrides ReadOnly Property ItemNames As String()
        Get
            Return {"FromPhoto", "FromName", "Message", "Created"}
        End Get
    End Property

    Public Overrides ReadOnly Property VisibleItemNames As String()
        Get
            Return {"FromPhoto", "FromName", "Message", "Created"}
        End Get
    End Property

    Public Overrides Sub Connect()
        If m_Client Is Nothing Then
            m_Client = New TwitchChatClient(Me.m_Token, Me.m_Channel)
        End If
        MyBase.Connect()
    End Sub

    Public Overrides Sub Disconnect()
        If m_Client IsNot Nothing Then
            m_Client.Dispose()
            m_Client = Nothing
        End If
        MyBase.Disconnect()
    End Sub


    Public Sub New()
        m_Token = _GetSetting("Token", "")
        m_Channel = _GetSetting("Channel", "")
    End Sub

    Public Overrides ReadOnly Property IsFastUpdate As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides Sub Update()
        If m_Client IsNot Nothing Then
            If m_Client.Connected Then
                Do While m_CancelUpdate = False
                    Dim c As TwitchChatItem = m_Client.GetNextChat()
                    If c Is Nothing Then Exit Do
                    ' A failed login lookup is logged and only that chat is dropped; the loop goes
                    ' on with the next one.
                    Try
                        Dim l As TwitchChatLogin = m_Client.GetLogin(c.Login)
                        m_UniqueID += 1
                        Dim tr As New TwitchDataRow(Me, m_UniqueID.ToString(), c, l)
                        ' Index 0 keeps the newest chat first.
                        Me.Insert(0, tr)
                    Catch ex As Exception
                        vMixMain.WriteError(ex, "Twitch.GetLogin: " & c.Login)
                    End Try

                Loop
                m_CancelUpdate = False
            Else
                ' A client that has lost its connection is disposed, and the base Update is
                ' skipped for this call.
                Me.Disconnect()
                Exit Sub
            End If
        End If

        MyBase.Update()
    End Sub

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Twitch"
        End Get
    End Property

End Class

Public Class TwitchDataRow
    Inherits vMixDataRow

    Public Sub New(t As TwitchDataSource, id As String, i As TwitchChatItem, l As TwitchChatLogin)
        MyBase.New(t, id)
        ' Name and photo come from the login lookup, while the text and time come from the chat
        ' item.
        Item("FromName") = l.DisplayName
        Item("Created") = i.Created
        Item("Message") = i.Message
        Item("FromPhoto") = l.ProfileImageURL
    End Sub

    Public Sub New(source As TwitchDataSource, n As XmlNode)
        MyBase.New(source, n)
    End Sub

End Class
