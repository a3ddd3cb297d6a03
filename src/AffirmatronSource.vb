Imports System.IO
Imports System.Xml

''' <summary>
''' One comment of the database: who says it, the name of its picture and the text.
''' </summary>
Friend Class AffirmatronComment
    Public Name As String
    Public ImageFilename As String
    Public Comment As String
    Public Unhinged As Boolean
End Class

''' <summary>
''' Reads the comments and their JPEG pictures from the database resource, one XML document:
''' &lt;comment name image unhinged&gt;text&lt;/comment&gt; and &lt;image name&gt;base64&lt;/image&gt;.
''' </summary>
Friend Class AffirmatronSource

    Private m_Comments As New List(Of AffirmatronComment)
    Private m_Images As New Dictionary(Of String, Byte())(StringComparer.OrdinalIgnoreCase)
    Private m_Random As New Random

    Public Sub New(database As Byte())
        Dim doc As New XmlDocument
        doc.Load(New MemoryStream(database))
        For Each n As XmlNode In doc.SelectNodes("database/image")
            m_Images(n.Attributes("name").Value) = Convert.FromBase64String(n.InnerText)
        Next
        For Each n As XmlNode In doc.SelectNodes("database/comment")
            m_Comments.Add(New AffirmatronComment With {
                .Name = n.Attributes("name").Value,
                .ImageFilename = n.Attributes("image").Value,
                .Comment = n.InnerText,
                .Unhinged = n.Attributes("unhinged") IsNot Nothing AndAlso n.Attributes("unhinged").Value = "true"})
        Next
    End Sub

    Public Function GetRandomEntry(filter As AffirmatronFilterType) As AffirmatronComment
        Dim l As New List(Of AffirmatronComment)
        For Each c As AffirmatronComment In m_Comments
            If filter = AffirmatronFilterType.ShowAll OrElse c.Unhinged = (filter = AffirmatronFilterType.ShowOnlyUnhinged) Then l.Add(c)
        Next
        Return l(m_Random.Next(l.Count))
    End Function

    ''' <summary>
    ''' Nothing when no entry has that picture.
    ''' </summary>
    Public Function GetJpegByFilename(name As String) As Byte()
        If m_Images.ContainsKey(name) Then Return m_Images(name)
        Return Nothing
    End Function

End Class
