' Turns one post node from an XML form of a feed item into a read-only object. The constructor
' reads each field by a relative XPath and leaves absent fields as Nothing, and it gathers the
' full-size image URLs into an array. The properties return those values, with CreatedString
' building a short age label at each read. RemoveURLs rewrites the stored text in place, so Text
' returns the stripped version after it has been called.
Imports System.Xml
Imports System.Text.RegularExpressions

Public Class BlueskyPost
    Private m_Handle As String
    Private m_Text As String
    Private m_Created As DateTime
    Private m_ID As String
    Private m_ProfileImage As String
    Private m_MediaImages() As String
    Private m_Name As String
    Private m_URI As String

    Public Sub New(ByVal x As XmlNode)
        Dim o As XmlNode = x.SelectSingleNode("record/text")
        Dim h As XmlNode = x.SelectSingleNode("author/handle")
        Dim c As XmlNode = x.SelectSingleNode("record/createdAt")
        Dim p As XmlNode = x.SelectSingleNode("author/avatar")
        Dim i As XmlNode = x.SelectSingleNode("cid")
        Dim n As XmlNode = x.SelectSingleNode("author/displayName")
        Dim u As XmlNode = x.SelectSingleNode("uri")

        If u IsNot Nothing Then m_URI = u.InnerText
        If i IsNot Nothing Then m_ID = i.InnerText
        If o IsNot Nothing Then m_Text = o.InnerText
        If h IsNot Nothing Then m_Handle = h.InnerText
        If p IsNot Nothing Then m_ProfileImage = p.InnerText
        If n IsNot Nothing Then m_Name = n.InnerText

        If c IsNot Nothing Then
            ' On a missing or unparsable createdAt, TryParse leaves m_Created at
            ' DateTime.MinValue, which CreatedString then shows as a day and month. A value ending
            ' in Z is converted to local time, which matches the Now used there.
            DateTime.TryParse(c.InnerText, m_Created)
        End If

        Dim images As New List(Of String)
        ' Items without a fullsize child are skipped. With no images, the array is empty rather
        ' than Nothing.
        For Each m As XmlNode In x.SelectNodes("embed/images/item")
            Dim mu As XmlNode = m.SelectSingleNode("fullsize")
            If mu IsNot Nothing Then
                images.Add(mu.InnerText)
            End If
        Next

        m_MediaImages = images.ToArray()
    End Sub

    Public ReadOnly Property URI() As String
        Get
            Return m_URI
        End Get
    End Property
    Public ReadOnly Property ID() As String
        Get
            Return m_ID
        End Get
    End Property

    Public ReadOnly Property Handle() As String
        Get
            Return m_Handle
        End Get
    End Property
    Public ReadOnly Property Text() As String
        Get
            Return m_Text
        End Get
    End Property

    Public ReadOnly Property Created() As DateTime
        Get
            Return m_Created
        End Get
    End Property

    Public ReadOnly Property CreatedString() As String
        Get
            Dim sReturn As String
            ' The label is recomputed from the current local clock each time it is read. A
            ' creation time ahead of the clock gives a negative span, which falls into the seconds
            ' branch.
            Dim tsDiff As TimeSpan = Now.Subtract(m_Created)
            If tsDiff.TotalMinutes < 1 Then
                ' Rounding happens after the branch is chosen, so 59.6 seconds gives "60s". 90
                ' seconds is 1.5 minutes, which rounds to "2 m", with a space that the other units
                ' lack.
                sReturn = Math.Round(tsDiff.TotalSeconds) & "s"
            ElseIf tsDiff.TotalHours < 1 Then
                sReturn = Math.Round(tsDiff.TotalMinutes) & " m"
            ElseIf tsDiff.TotalDays < 1 Then
                sReturn = Math.Round(tsDiff.TotalHours) & "h"
            Else
                ' Spans of a day or more show the day and abbreviated month in the current
                ' culture, with no year.
                sReturn = m_Created.ToString("dd MMM")
            End If
            Return sReturn
        End Get
    End Property
    Public ReadOnly Property ProfileImage() As String
        Get
            Return m_ProfileImage
        End Get
    End Property
    Public ReadOnly Property ProfileImageLarge() As String
        Get
            ' Only the "_normal." marker is removed. Any other URL, or Nothing, is returned
            ' unchanged.
            If Not String.IsNullOrEmpty(m_ProfileImage) AndAlso m_ProfileImage.Contains("_normal.") Then
                Return m_ProfileImage.Replace("_normal.", ".")
            Else
                Return m_ProfileImage
            End If
        End Get
    End Property
    Public ReadOnly Property MediaImages() As String()
        Get
            Return m_MediaImages
        End Get
    End Property


    Public ReadOnly Property Name As String
        Get
            Return m_Name
        End Get
    End Property

    Public Sub RemoveURLs()
        If m_Text IsNot Nothing Then
            m_Text = Regex.Replace(m_Text, "(https|http)?:\/\/(\w|\.|\/|\?|\=|\&|\%)*", "", RegexOptions.IgnoreCase Or RegexOptions.Multiline)
        End If
    End Sub
End Class
