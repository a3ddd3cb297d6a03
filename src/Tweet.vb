Imports System.Text.RegularExpressions
Imports System.Xml

''' <summary>
''' Holds one status read from XML produced by JSON.ConvertToXML; all fields are set in the
''' constructor, and elements missing from the XML leave them Nothing.
''' </summary>
Public Class Tweet

    Private m_ScreenName As String
    Private m_Text As String
    Private m_Created As Date
    Private m_ID As String
    Private m_ProfileImage As String
    Private m_MediaImages() As String
    Private m_Name As String
    ''' <summary>
    ''' The retweeted status, parsed by this same constructor, or Nothing.
    ''' </summary>
    Private m_Original As Tweet

    Public Sub New(x As XmlNode)
        Dim ntext As XmlNode = x.SelectSingleNode("full_text")
        If ntext Is Nothing Then ntext = x.SelectSingleNode("text")
        Dim nscreenname As XmlNode = x.SelectSingleNode("user/screen_name")
        Dim ndate As XmlNode = x.SelectSingleNode("created_at")
        Dim nimage As XmlNode = x.SelectSingleNode("user/profile_image_url")
        Dim nid As XmlNode = x.SelectSingleNode("id")
        Dim nname As XmlNode = x.SelectSingleNode("user/name")
        Dim noriginal As XmlNode = x.SelectSingleNode("retweeted_status")


        If Not nid Is Nothing Then
            m_ID = nid.InnerText
        End If
        If Not ntext Is Nothing Then
            m_Text = ntext.InnerText
        End If
        If Not nscreenname Is Nothing Then
            m_ScreenName = nscreenname.InnerText
        End If
        If Not nimage Is Nothing Then
            m_ProfileImage = nimage.InnerText
        End If
        If Not nname Is Nothing Then
            m_Name = nname.InnerText
        End If
        If Not noriginal Is Nothing Then
            m_Original = New Tweet(noriginal)
        End If

        If Not ndate Is Nothing Then
            'Twitter date format: Wed Nov 18 23:03:46 +0000 2020
            'Standard date format: Sun, 06 Nov 1994 08:49:37 GMT
            Dim ds() As String = ndate.InnerText.Split(" ")
            ' The six parts (weekday, month, day, time, offset, year) are reordered to month, day,
            ' year, time, offset for TryParse, which converts to local time; any other shape or a
            ' failed parse leaves the default Date.
            If ds.Length = 6 Then 'Twitter date format assumed
                Date.TryParse(ds(1) & " " & ds(2) & " " & ds(5) & " " & ds(3) & " " & ds(4), m_Created)
            End If
        End If

        Dim media As New List(Of String)
        ' The JSON-to-XML mapping turns each media array entry into an item element, so each photo
        ' URL sits at item/media_url; entries of other types are skipped.
        For Each nm As XmlNode In x.SelectNodes("entities/media")
            Dim t As XmlNode = nm.SelectSingleNode("item/type")
            If Not t Is Nothing Then
                If t.InnerText = "photo" Then
                    Dim i As XmlNode = nm.SelectSingleNode("item/media_url")
                    If Not i Is Nothing Then
                        media.Add(i.InnerText)
                    End If
                End If
            End If
        Next
        ' Always an array, empty when there are no photos.
        m_MediaImages = media.ToArray()
    End Sub

    Public ReadOnly Property Original As Tweet
        Get
            Return m_Original
        End Get
    End Property

    Public ReadOnly Property ID As String
        Get
            Return m_ID
        End Get
    End Property

    Public ReadOnly Property ScreenName As String
        Get
            Return m_ScreenName
        End Get
    End Property

    Public ReadOnly Property Text As String
        Get
            Return m_Text
        End Get
    End Property

    Public ReadOnly Property Created As Date
        Get
            Return m_Created
        End Get
    End Property

    ''' <summary>
    ''' Age against the local clock: under a minute gives seconds, so 42.6 s gives "43s"; under an
    ''' hour minutes, so 90 s gives "2 m"; under a day hours; otherwise day and short month. An
    ''' unparsed date is the default Date, so it falls to the last case.
    ''' </summary>
    Public ReadOnly Property CreatedString As String
        Get
            Dim ts As TimeSpan = Now.Subtract(m_Created)
            If ts.TotalMinutes < 1 Then
                Return Math.Round(ts.TotalSeconds) & "s"
            ElseIf ts.TotalHours < 1 Then
                Return Math.Round(ts.TotalMinutes) & " m"
            ElseIf ts.TotalDays < 1 Then
                Return Math.Round(ts.TotalHours) & "h"
            Else
                Return m_Created.ToString("dd MMM")
            End If
        End Get
    End Property

    Public ReadOnly Property ProfileImage As String
        Get
            Return m_ProfileImage
        End Get
    End Property

    ''' <summary>
    ''' Drops the _normal size marker, so "x_normal.jpg" becomes "x.jpg"; other values are returned
    ''' unchanged.
    ''' </summary>
    Public ReadOnly Property ProfileImageLarge As String
        Get
            If Not String.IsNullOrEmpty(m_ProfileImage) AndAlso m_ProfileImage.Contains("_normal.") Then
                Return m_ProfileImage.Replace("_normal.", ".")
            Else
                Return m_ProfileImage
            End If
        End Get
    End Property

    Public ReadOnly Property MediaImages As String()
        Get
            Return m_MediaImages
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Return m_Name
        End Get
    End Property

    ''' <summary>
    ''' Deletes each http or https link; a match covers only word characters and . / ? = &amp; %, so
    ''' it stops at the first other character, such as a hyphen or space, and that character and the
    ''' rest are kept.
    ''' </summary>
    Public Sub RemoveURLs()
        If Not m_Text Is Nothing Then
            m_Text = Regex.Replace(m_Text, "(https|http)?:\/\/(\w|\.|\/|\?|\=|\&|\%)*", "", RegexOptions.IgnoreCase Or RegexOptions.Multiline)
        End If
    End Sub

End Class
