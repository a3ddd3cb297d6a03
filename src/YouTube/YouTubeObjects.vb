' Holds the data the YouTube live code passes around. YouTubeBroadcast, YouTubeStream and their
' pair are plain field holders filled by YouTubeLiveAPI2. The YouTubeObject classes instead keep a
' copy of one reply item node and answer each property by querying it when read. Nothing is parsed
' up front, and a missing field simply yields Nothing.
Imports System.Text
Imports System.Xml

Namespace YouTube

    Public Class YouTubeBroadcast
        Public BroadcastId As String
        Public Title As String
        Public StartTime As Date
        Public PrivacyStatus As YTPrivacyStatus
        Public BoundStreamId As String
        Public LifeCycleStatus As YTLifeCycleStatus
        Public LiveChatId As String

        ''' <summary>
        ''' A StartTime more than ten years before now is treated as unset, which covers
        ''' Date.MinValue from a failed or absent parse, so only the title is shown; otherwise the
        ''' time is appended in year-month-day hour:minute:second form.
        ''' </summary>
        Public Overrides Function ToString() As String
            If StartTime < Now.AddYears(-10) Then
                Return Title
            Else
                Return Title & " - " & StartTime.ToString("yyyy-MM-dd HH:mm:ss")
            End If
        End Function

    End Class

    ''' <summary>
    ''' Returned by CreateBroadcast so callers get both the broadcast and the ingest details of the
    ''' stream bound to it.
    ''' </summary>
    Public Class YouTubeBroadcastAndStream
        Public Broadcast As YouTubeBroadcast
        Public Stream As YouTubeStream
    End Class

    Public Class YouTubeStream
        Public StreamId As String
        Public IngestionAddress As String
        Public StreamName As String
    End Class

    Public MustInherit Class YouTubeObject

        Private m_XML As XmlNode

        Public Sub New(x As XmlNode)
            ' The clone is deep and has no parent, so the "//" queries in GetValue search only
            ' this item rather than the whole reply it came from.
            m_XML = x.Clone()
        End Sub

        ''' <summary>
        ''' Returns the InnerText of the first match at any depth in document order, or Nothing; a
        ''' name with a slash, such as status/lifeCycleStatus, matches that parent-child pair
        ''' anywhere in the item.
        ''' </summary>
        Protected Function GetValue(name As String) As String
            Dim n As XmlNode = m_XML.SelectSingleNode("//" & name)
            If n Is Nothing Then Return Nothing
            Return n.InnerText
        End Function

        Public ReadOnly Property ID As String
            Get
                Return GetValue("id")
            End Get
        End Property

    End Class

    Public Class YouTubeLiveBroadcast
        Inherits YouTubeObject

        Public Sub New(x As XmlNode)
            MyBase.New(x)
        End Sub

        Public ReadOnly Property DisplayName As String
            Get
                Return Title
            End Get
        End Property

        Public ReadOnly Property BoundStreamID As String
            Get
                Return GetValue("boundStreamId")
            End Get
        End Property

        Public ReadOnly Property Title As String
            Get
                Return GetValue("title")
            End Get
        End Property

        Public ReadOnly Property LifeCycleStatus As String
            Get
                Return GetValue("status/lifeCycleStatus")
            End Get
        End Property

        Public ReadOnly Property PublishedAt As String
            Get
                Return GetValue("snippet/publishedAt")
            End Get
        End Property

        ''' <summary>
        ''' False when the field is missing, empty or not accepted by Boolean.TryParse, which takes
        ''' true or false in any letter case.
        ''' </summary>
        Public ReadOnly Property IsDefaultBroadcast As Boolean
            Get
                Dim s As String = GetValue("isDefaultBroadcast")
                If Not String.IsNullOrEmpty(s) Then
                    Dim b As Boolean = False
                    If Boolean.TryParse(s, b) Then
                        Return b
                    End If
                End If
                Return False
            End Get
        End Property

        Public ReadOnly Property LiveChatId As String
            Get
                Return GetValue("liveChatId")
            End Get
        End Property

    End Class

    Public Class YouTubeLiveStream
        Inherits YouTubeObject

        Public Sub New(x As XmlNode)
            MyBase.New(x)
        End Sub

        Public ReadOnly Property StreamName As String
            Get
                Return GetValue("streamName")
            End Get
        End Property

        Public ReadOnly Property IngestionAddress As String
            Get
                Return GetValue("ingestionAddress")
            End Get
        End Property
    End Class

    Public Class YouTubeLiveChatMessage
        Inherits YouTubeObject

        Private m_SafeID As String

        ''' <summary>
        ''' SafeID keeps only the letters and digits of ID, so an id such as Ab.c-1 becomes Abc1;
        ''' Nothing or an empty id is stored as it is.
        ''' </summary>
        Public Sub New(x As XmlNode)
            MyBase.New(x)

            Dim s As String = ID
            If Not String.IsNullOrEmpty(s) Then
                Dim sb As New StringBuilder()
                For Each c As Char In s
                    If Char.IsLetterOrDigit(c) Then
                        sb.Append(c)
                    End If
                Next
                s = sb.ToString()
            End If
            m_SafeID = s
        End Sub

        Public ReadOnly Property MessageType As String
            Get
                Return GetValue("snippet/type")
            End Get
        End Property

        ''' <summary>
        ''' False for a missing or empty type; otherwise the type must equal textMessageEvent
        ''' exactly, case included.
        ''' </summary>
        Public Function IsTextMessage() As Boolean
            Dim s As String = MessageType
            If Not String.IsNullOrEmpty(s) Then
                Return s = "textMessageEvent"
            End If
            Return False
        End Function

        Public Function IsSuperChatMessage() As Boolean
            Dim s As String = MessageType
            If Not String.IsNullOrEmpty(s) Then
                Return s = "superChatEvent"
            End If
            Return False
        End Function

        Public ReadOnly Property DisplayMessage As String
            Get
                Return GetValue("snippet/displayMessage")
            End Get
        End Property

        Public ReadOnly Property DisplayName As String
            Get
                Return GetValue("authorDetails/displayName")
            End Get
        End Property

        Public ReadOnly Property ProfileImageUrl As String
            Get
                Return GetValue("authorDetails/profileImageUrl")
            End Get
        End Property

        ''' <summary>
        ''' Queried by bare name, so it returns the first publishedAt element found anywhere in the
        ''' message item.
        ''' </summary>
        Public ReadOnly Property PublishedAt As String
            Get
                Return GetValue("publishedAt")
            End Get
        End Property

        Public ReadOnly Property SafeID As String
            Get
                Return m_SafeID
            End Get
        End Property

    End Class

End Namespace
