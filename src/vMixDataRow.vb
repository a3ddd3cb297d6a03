Imports System.Web
Imports System.Xml

''' <summary>
''' One entry of a data source: named items such as FromName, Message, Created and FromPhoto.
''' </summary>
Public Class vMixDataRow

    Private m_Source As vMixDataSource
    Private m_SourceName As String
    Private m_ID As String
    Private m_Items As New Dictionary(Of String, Object)

    Public Sub New(source As vMixDataSource, id As String)
        m_Source = source
        m_SourceName = source.Name
        m_ID = id
    End Sub

    ''' <summary>
    ''' Restores a row written by SaveToNode. The source is Nothing when it is not loaded; the row
    ''' keeps its name so that it is saved again.
    ''' </summary>
    Public Sub New(source As vMixDataSource, n As XmlNode)
        m_Source = source
        m_SourceName = n.SelectSingleNode("source").InnerText
        m_ID = n.Attributes("id").Value
        For Each i As XmlNode In n.SelectNodes("item")
            If i.Attributes("date") IsNot Nothing Then
                m_Items(i.Attributes("name").Value) = Date.Parse(i.InnerText, Nothing, System.Globalization.DateTimeStyles.RoundtripKind)
            Else
                m_Items(i.Attributes("name").Value) = i.InnerText
            End If
        Next
    End Sub

    Public ReadOnly Property ID As String
        Get
            Return m_ID
        End Get
    End Property

    Public ReadOnly Property Source As vMixDataSource
        Get
            Return m_Source
        End Get
    End Property

    ''' <summary>
    ''' "Source" gives the URL of the source's logo on this program's web server.
    ''' </summary>
    Default Public Property Item(name As String) As Object
        Get
            If name = "Source" Then Return If(m_Source Is Nothing, Nothing, vMixMain.LocalURL & "/" & m_Source.SourceName)
            If m_Items.ContainsKey(name) Then Return m_Items(name)
            Return Nothing
        End Get
        Set(value As Object)
            m_Items(name) = value
        End Set
    End Property

    Public Function IsImage(name As String) As Boolean
        Return name = "Source" Or name = "FromPhoto" Or name = "FromPhotoLarge" Or name = "Photo"
    End Function

    ''' <summary>
    ''' The web page's filter, "*text*": true when any item holds the text, whatever its case.
    ''' </summary>
    Public Function Match(filter As String) As Boolean
        Dim text As String = filter.Trim("*"c)
        For Each v As Object In m_Items.Values
            If v IsNot Nothing AndAlso v.ToString().IndexOf(text, StringComparison.OrdinalIgnoreCase) >= 0 Then Return True
        Next
        Return False
    End Function

    Public Overridable Function GetPreview() As String
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine("<blockquote>")
        sb.AppendLine("<table>")
        sb.AppendLine("<tr>")
        If Item("FromPhoto") IsNot Nothing Then sb.AppendLine("<td><img width=""64"" height=""64"" src=""" & HttpUtility.HtmlEncode(Item("FromPhoto")) & """/></td>")
        sb.AppendLine("<td>" & HttpUtility.HtmlEncode(Item("FromName")) & "</td>")
        sb.AppendLine("<td>" & HttpUtility.HtmlEncode(Item("Created")) & "</td>")
        sb.AppendLine("</tr>")
        sb.AppendLine("</table>")
        sb.AppendLine("<p>" & HttpUtility.HtmlEncode(Item("Message")) & "</p>")
        If Item("Photo") IsNot Nothing Then sb.AppendLine("<img style=""max-width: 500px;"" src=""" & HttpUtility.HtmlEncode(Item("Photo")) & """ />")
        sb.AppendLine("</blockquote>")
        Return sb.ToString
    End Function

    Public Overridable Function GetMessagePrefix() As String
        Return ""
    End Function

    Public Function DownloadImage(name As String) As Byte()
        Using c As New UserAgentWebClient
            Return c.DownloadData(CStr(Item(name)))
        End Using
    End Function

    ''' <summary>
    ''' Writes &lt;row id&gt; with a &lt;source&gt; child, as LoadQueue reads, and an &lt;item&gt;
    ''' for each item; dates are marked so that they come back as dates.
    ''' </summary>
    Public Sub SaveToNode(parent As XmlNode)
        Dim doc As XmlDocument = parent.OwnerDocument
        Dim r As XmlElement = doc.CreateElement("row")
        r.SetAttribute("id", m_ID)
        r.AppendChild(doc.CreateElement("source")).InnerText = m_SourceName
        For Each kv As KeyValuePair(Of String, Object) In m_Items
            If kv.Value Is Nothing Then Continue For
            Dim i As XmlElement = doc.CreateElement("item")
            i.SetAttribute("name", kv.Key)
            If TypeOf kv.Value Is Date Then
                i.SetAttribute("date", "1")
                i.InnerText = CDate(kv.Value).ToString("o")
            Else
                i.InnerText = kv.Value.ToString()
            End If
            r.AppendChild(i)
        Next
        parent.AppendChild(r)
    End Sub

End Class

''' <summary>
''' Sorts rows newest Created first.
''' </summary>
Public Class vMixDataRowComparer
    Implements IComparer(Of vMixDataRow)

    Public Function Compare(x As vMixDataRow, y As vMixDataRow) As Integer Implements IComparer(Of vMixDataRow).Compare
        Dim dx As Date = If(TypeOf x("Created") Is Date, x("Created"), Date.MinValue)
        Dim dy As Date = If(TypeOf y("Created") Is Date, y("Created"), Date.MinValue)
        Return dy.CompareTo(dx)
    End Function

End Class
