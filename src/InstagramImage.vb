' Reads one Instagram media item's user details, caption and standard-resolution image URL from
' the converted XML node. These sit on top of the ID, time and type that InstagramObject reads
' from the same node.
Imports System.Xml

Public Class InstagramImage : Inherits InstagramObject

    Private m_FromName As String = ""
    Private m_Message As String = ""
    Private m_FromID As String = ""
    Private m_Photo As String = ""
    Private m_FromUsername As String = ""
    Private m_FromPhoto As String = ""

    Public Sub New(x As XmlNode)
        MyBase.New(x)

        Dim n As XmlNode
        ' Each path is optional, and a missing node leaves its field as an empty string rather
        ' than Nothing.
        n = x.SelectSingleNode("user/full_name") : If n IsNot Nothing Then m_FromName = n.InnerText
        n = x.SelectSingleNode("user/username") : If n IsNot Nothing Then m_FromUsername = n.InnerText
        n = x.SelectSingleNode("caption/text") : If n IsNot Nothing Then m_Message = n.InnerText
        n = x.SelectSingleNode("user/id") : If n IsNot Nothing Then m_FromID = n.InnerText
        n = x.SelectSingleNode("user/profile_picture") : If n IsNot Nothing Then m_FromPhoto = n.InnerText
        n = x.SelectSingleNode("images/standard_resolution/url") : If n IsNot Nothing Then m_Photo = n.InnerText

        ' Users without a full name are shown by their username instead.
        If String.IsNullOrEmpty(m_FromName) Then m_FromName = m_FromUsername

    End Sub

    Public ReadOnly Property FromPhoto As String
        Get
            Return m_FromPhoto
        End Get
    End Property

    ''' <summary>
    ''' Returns the same URL as FromPhoto, because only one profile picture size is read from the
    ''' node.
    ''' </summary>
    Public ReadOnly Property FromPhotoLarge As String
        Get
            Return FromPhoto
        End Get
    End Property

    Public ReadOnly Property FromName As String
        Get
            Return Me.m_FromName
        End Get
    End Property

    Public ReadOnly Property FromUsername As String
        Get
            Return Me.m_FromUsername
        End Get
    End Property

    Public ReadOnly Property Message As String
        Get
            Return Me.m_Message
        End Get
    End Property

    ''' <summary>
    ''' Empty when the item has no standard-resolution URL, in which case the data source does not
    ''' add the item as a row.
    ''' </summary>
    Public ReadOnly Property Photo As String
        Get
            Return Me.m_Photo
        End Get
    End Property

End Class
