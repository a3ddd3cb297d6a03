' Holds one Zoom chat message as a row and renders it as HTML from its stored items.
Imports System.Web

Public Class ZoomDataRow : Inherits vMixDataRow

    ''' <summary>
    ''' The numeric chat ID becomes the string row key, which ZoomDataSource checks before adding a
    ''' row.
    ''' </summary>
    Public Sub New(source As vMixDataSource, id As Long, fromPhoto As String, fromName As String, message As String, created As Date)
        MyBase.New(source, id.ToString)

        MyBase.Item("FromPhoto") = fromPhoto
        MyBase.Item("FromName") = fromName
        MyBase.Item("Message") = message
        MyBase.Item("Created") = created

    End Sub

    ''' <summary>
    ''' Builds everything from the items rather than fields, so a row rebuilt from XML previews the
    ''' same way. Text values are HTML-encoded, and an empty message leaves the paragraph blank.
    ''' </summary>
    Public Overrides Function GetPreview() As String
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine("<blockquote>")
        sb.AppendLine("<table>")
        sb.AppendLine("<tr>")
        sb.AppendLine("<td><img width=""64"" height=""64"" src=""" & HttpUtility.HtmlEncode(Me.Item("FromPhoto")) & """/></td>")

        sb.AppendLine("<td>" & HttpUtility.HtmlEncode(Me.Item("FromName")) & "</td>")
        Dim created As Date = Me.Item("Created")

        sb.AppendLine("<td>" & created.ToString("dd-MMM-yyyy HH:mm:ss tt") & "</td>")
        sb.AppendLine("</tr>")
        sb.AppendLine("</table>")
        sb.AppendLine("<p>")

        Dim msg As String = Item("Message")
        If Not String.IsNullOrEmpty(msg) Then sb.AppendLine(HttpUtility.HtmlEncode(msg))

        sb.AppendLine("</p>")
        sb.AppendLine("</blockquote>")
        Return sb.ToString
    End Function

    Public Sub New(ByVal source As ZoomDataSource, n As System.Xml.XmlNode)
        MyBase.New(source, n)
    End Sub

End Class
