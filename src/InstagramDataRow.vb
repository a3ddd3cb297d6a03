' Turns one Instagram image into a data row. The constructor copies the image's fields into named
' items. The preview renders the kept image as HTML, or falls back to the base preview when the
' row was rebuilt from stored XML.
Imports System.Text
Imports System.Web

Public Class InstagramDataRow : Inherits vMixDataRow

    Private m_Image As InstagramImage

    ''' <summary>
    ''' The image ID becomes the row key, which the data source checks before creating a row.
    ''' FromFullName gets only the display name, and the image already substitutes the username when
    ''' that is empty.
    ''' </summary>
    Public Sub New(source As vMixDataSource, c As InstagramImage)
        MyBase.New(source, c.ID)

        Me.m_Image = c
        MyBase.Item("FromPhoto") = c.FromPhoto
        MyBase.Item("FromPhotoLarge") = c.FromPhotoLarge
        MyBase.Item("FromName") = c.FromName
        MyBase.Item("FromUsername") = c.FromUsername
        MyBase.Item("Message") = c.Message
        MyBase.Item("Created") = c.CreatedTime
        MyBase.Item("Photo") = c.Photo

        MyBase.Item("FromFullName") = c.FromName

    End Sub

    Public Overrides Function GetPreview() As String

        ' A row restored from stored XML has no image, so it gets the preview built from its items.
        If m_Image Is Nothing Then Return MyBase.GetPreview()
        Dim sb As New StringBuilder
        sb.AppendLine("<table>")
        sb.AppendLine("<tr>")
        sb.AppendLine("<td><img src=""" & HttpUtility.HtmlEncode(m_Image.FromPhoto) & """/></td>")

        sb.AppendLine("<td>" & HttpUtility.HtmlEncode(m_Image.FromName) & "</td>")

        sb.AppendLine("<td>" & m_Image.CreatedTime.ToString("dd-MMM-yyyy HH:mm:ss tt") & "</td>")
        sb.AppendLine("</tr>")
        sb.AppendLine("</table>")
        sb.AppendLine("<p>")

        sb.AppendLine(HttpUtility.HtmlEncode(m_Image.Message))
        sb.AppendLine("<br /><br />")

        ' Posts without a photo URL get no picture, and every text value written into the HTML
        ' goes through HtmlEncode.
        If Not String.IsNullOrEmpty(m_Image.Photo) Then
            sb.AppendLine("<img style=""max-width: 500px;"" src=""" & HttpUtility.HtmlEncode(m_Image.Photo) & """ />")
        End If
        sb.AppendLine("</p>")

        Return sb.ToString
    End Function
    Public Sub New(source As FacebookDataSource, n As System.Xml.XmlNode)
        MyBase.New(source, n)
    End Sub

End Class
