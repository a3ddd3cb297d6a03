' Reads the fields that every Instagram media item carries: its ID, creation time and type.
Imports System.Xml

Public Class InstagramObject
    Private m_ID As String = ""
    Private m_CreatedTime As Date = Nothing
    Private m_Type As String = ""

    Public Sub New(x As XmlNode)
        Dim n As XmlNode : Dim l As Long = 0

        n = x.SelectSingleNode("id") : If n IsNot Nothing Then m_ID = n.InnerText
        ' created_time is Unix seconds stored as text, so 86400 becomes 2 Jan 1970 00:00 UTC,
        ' which is then converted to local time. A missing or non-numeric value leaves the date at
        ' its default.
        n = x.SelectSingleNode("created_time") : If n IsNot Nothing Then
            If Long.TryParse(n.InnerText, l) Then
                Dim d As New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)
                d = d.AddSeconds(l)
                m_CreatedTime = d.ToLocalTime
            End If
        End If
        n = x.SelectSingleNode("type") : If n IsNot Nothing Then m_Type = n.InnerText

    End Sub

    Public ReadOnly Property ID As String
        Get
            Return Me.m_ID
        End Get
    End Property

    Public ReadOnly Property CreatedTime As DateTime
        Get
            Return Me.m_CreatedTime
        End Get
    End Property

    Public ReadOnly Property Type As String
        Get
            Return m_Type
        End Get
    End Property
End Class
