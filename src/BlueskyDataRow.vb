Imports System.Text
Imports System.Web

''' <summary>
''' Row for one Bluesky post. The post is kept so the preview can build the embed from its URI and
''' ID.
''' </summary>
Public Class BlueskyDataRow : Inherits vMixDataRow

    Private m_Post As BlueskyPost
    Public Sub New(source As BlueskyDataSource, t As BlueskyPost)
        MyBase.New(source, t.ID)

        m_Post = t
        MyBase.Item("FromPhoto") = t.ProfileImage
        MyBase.Item("FromPhotoLarge") = t.ProfileImageLarge
        MyBase.Item("FromName") = t.Name
        MyBase.Item("FromUsername") = "@" & t.Handle
        MyBase.Item("Message") = HttpUtility.HtmlDecode(t.Text)
        MyBase.Item("Created") = t.Created

        ' Only the first attached image becomes Photo. A post with no images leaves Photo unset.
        If t.MediaImages IsNot Nothing AndAlso t.MediaImages.Length > 0 Then
            MyBase.Item("Photo") = t.MediaImages(0)
        End If
        MyBase.Item("FromFullName") = t.Name & " @" & t.Handle

    End Sub

    Public Overrides Function GetPreview() As String
        ' A row restored from stored XML has no post, so it gets the preview built from its items.
        If m_Post Is Nothing Then Return MyBase.GetPreview()
        Dim sb As New StringBuilder
        ' Both values are HTML-encoded because they sit inside double-quoted attributes.
        sb.AppendLine("<blockquote class=""bluesky-embed"" data-bluesky-uri=""" & HttpUtility.HtmlEncode(m_Post.URI) & """ data-bluesky-cid=""" & HttpUtility.HtmlEncode(m_Post.ID) & """></blockquote>")
        sb.AppendLine("<script async src=""https://embed.bsky.app/static/embed.js"" charset=""utf-8""></script>")
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Rebuilds a row from a stored XML node. The post field is not assigned on this path, so the
    ''' preview falls back to the items.
    ''' </summary>
    Public Sub New(ByVal source As BlueskyDataSource, n As System.Xml.XmlNode)
        MyBase.New(source, n)
    End Sub

End Class
