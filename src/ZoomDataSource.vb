' Pulls Zoom meeting chat from a local HTTP endpoint and adds each new message as a row. Update is
' marked fast and fetches the XML. It passes each Chat element that has every needed attribute to
' _AddChat, which skips IDs already present and inserts new rows at index 0. Connect empties the
' list first.
Imports System.IO
Imports System.Text

Public Class ZoomDataSource : Inherits vMixDataSource

    Private m_Client As New vMixWebClient With {.Encoding = Encoding.UTF8}
    Private m_XML As New Xml.XmlDocument

    ''' <summary>
    ''' The source counts as available only when a zoomsdk folder exists inside the vMix folder
    ''' under common application data.
    ''' </summary>
    Shared Function IsEnabled() As Boolean
        If Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\vMix\zoomsdk") Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Overrides ReadOnly Property Icon As Bitmap
        Get
            Return My.Resources.zoom64
        End Get
    End Property

    Public Overrides ReadOnly Property IsFastUpdate As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides Sub ShowDialog()
        MsgBox("No settings required, this source will automatically bring in chat messages when a Zoom meeting is active in vMix", MsgBoxStyle.Information)
    End Sub

    Public Overrides Sub Connect()
        Clear()
        MyBase.Connect()
    End Sub

    Public Overrides ReadOnly Property Name As String
        Get
            Return "ZoomChat"
        End Get
    End Property

    Public Overrides ReadOnly Property ItemNames As String()
        Get
            Return {"FromPhoto", "FromName", "Message", "Created"}
        End Get
    End Property

    Public Overrides Sub Update()
        Try
            ' An empty reply is treated as no new chat, though the base update still runs.
            Dim response As String = m_Client.DownloadString("http://127.0.0.1:8088/zoomchat")
            If Not String.IsNullOrEmpty(response) Then
                m_XML.LoadXml(response)
                ' A Chat element is used only if its ID parses as a Long, Received parses as a
                ' date, and UserName and Avatar are both present. The element's text becomes the
                ' message, and elements failing any check are skipped silently.
                For Each c As Xml.XmlNode In m_XML.SelectNodes("//Chat")
                    Dim attrID As Xml.XmlNode = c.Attributes.GetNamedItem("ID")
                    If attrID IsNot Nothing Then
                        Dim msgID As Long = 0
                        If Long.TryParse(attrID.InnerText, msgID) Then
                            Dim attrReceived As Xml.XmlNode = c.Attributes.GetNamedItem("Received")
                            Dim msgReceived As DateTime
                            If attrReceived IsNot Nothing AndAlso DateTime.TryParse(attrReceived.InnerText, msgReceived) Then
                                Dim attrUserName As Xml.XmlNode = c.Attributes.GetNamedItem("UserName")
                                If attrUserName IsNot Nothing Then
                                    Dim attrAvatar As Xml.XmlNode = c.Attributes.GetNamedItem("Avatar")
                                    If attrAvatar IsNot Nothing Then
                                        _AddChat(msgID, attrAvatar.InnerText, attrUserName.InnerText, c.InnerText, msgReceived)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If

            MyBase.Update()
        Catch ex As Exception
            ' Download or XML parse failures set the error status and rethrow.
            SetStatus(calneRelDataSourceStatus.Update_Error)
            Throw
        End Try
    End Sub

    Private Sub _AddChat(id As Long, fromPhoto As String, fromName As String, message As String, created As Date)
        ' IDs are compared as strings, so 42 matches the key "42" that ZoomDataRow stores.
        If Exists(id.ToString) Then Return

        Dim r As New ZoomDataRow(Me, id, fromPhoto, fromName, message, created)
        Insert(0, r)
    End Sub

End Class
