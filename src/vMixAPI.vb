' Client for a remote server's HTTP API rooted at /API/ on the given base address. GetStateXML
' reads the state as XML, which is checked for a major version of at least 12 and parsed into
' vMixInput and vMixOverlay wrappers. Every query downloads the state again rather than caching
' it. Commands are GET requests whose query string names a Function, and _Execute treats any
' response not containing "success" as a failure. All requests share one vMixWebClient with UTF-8
' encoding and its timeout.
Imports System.Net
Imports System.Text
Imports System.Web
Imports System.Xml

Public Class vMixAPI

    Private m_URL As Uri
    Private m_Client As WebClient

    Public Const BASE_PATH As String = "/API/"

    Public Sub New(url As Uri)

        m_URL = url
        m_Client = New vMixWebClient() With {
            .Encoding = System.Text.Encoding.UTF8
        }

    End Sub

    Private Function _GetXML() As XmlDocument

        Dim stateXML As String = GetStateXML()
        Dim doc As New XmlDocument()
        doc.LoadXml(stateXML)

        Dim versionNode = doc.SelectSingleNode("//version")
        ' A missing version element also fails; "12.0" passes and "11.5" raises vMixException.
        If versionNode IsNot Nothing AndAlso New Version(versionNode.InnerText).Major >= 12 Then
            Return doc
        Else
            Throw New vMixException("Unsupported Version")
        End If

    End Function

    Public Function GetStateXML() As String

        ' BASE_PATH starts with a slash, so it replaces any path in m_URL and keeps only the
        ' scheme, host and port.
        Return m_Client.DownloadString(New Uri(m_URL, BASE_PATH))

    End Function

    Public Function GetInputs() As vMixInput()

        Dim doc As XmlDocument = _GetXML()
        Dim result As New List(Of vMixInput)
        For Each inputNode As XmlNode In doc.SelectNodes("//input")
            result.Add(New vMixInput(inputNode))
        Next
        Return result.ToArray()

    End Function

    Public Function GetOverlays() As vMixOverlay()

        Dim doc As XmlDocument = _GetXML()
        Dim result As New List(Of vMixOverlay)
        For Each overlayNode As XmlNode In doc.SelectNodes("//overlays/overlay")
            result.Add(New vMixOverlay(overlayNode))
        Next
        Return result.ToArray()

    End Function

    Private Function _Execute(u As Uri) As String

        Dim result As String = m_Client.DownloadString(u)
        ' Case-insensitive substring test, so a body such as "Function completed successfully."
        ' passes; otherwise the response body becomes the exception message.
        If Not result.ToLower().Contains("success") Then
            Throw New vMixException(result)
        End If
        Return result

    End Function

    Public Function IsOverlayVisible(number As Integer) As Boolean

        Dim xml As XmlDocument = _GetXML()
        For Each overlayNode As XmlNode In xml.SelectNodes("//overlay")
            ' The string attribute is compared numerically with the Integer argument. An overlay
            ' counts as visible when its element has any text.
            If overlayNode.Attributes.GetNamedItem("number").InnerText = number Then
                If Not String.IsNullOrEmpty(overlayNode.InnerText) Then
                    Return True
                End If
            End If
        Next

        Return False

    End Function

    Public Sub SetText(inp As vMixInput, selectedIndex As Integer, value As String)

        ' The value is UTF-8 URL-encoded so spaces and symbols survive the query string.
        Dim u As New Uri(m_URL, "/API/?Function=SetText&Input=" & inp.Key &
                         "&SelectedIndex=" & selectedIndex &
                         "&Value=" & HttpUtility.UrlEncode(value, System.Text.Encoding.UTF8))

        Try
            _Execute(u)
        Catch ex As Exception
            ' Rewraps any failure as a plain Exception whose message ends with the request URL, so
            ' callers see no vMixException type here.
            Throw New Exception(ex.Message & ": " & u.ToString())
        End Try

    End Sub

    Public Sub SetText(inp As vMixInput, selectedName As String, value As String)

        Dim u As New Uri(m_URL, "/API/?Function=SetText&Input=" & inp.Key &
                         "&SelectedName=" & HttpUtility.UrlEncode(selectedName, System.Text.Encoding.UTF8) &
                         "&Value=" & HttpUtility.UrlEncode(value, System.Text.Encoding.UTF8))

        Try
            _Execute(u)
        Catch ex As Exception
            Throw New Exception(ex.Message & ": " & u.ToString())
        End Try

    End Sub

    Public Sub SetImage(inp As vMixInput, selectedName As String, value As String)

        Dim u As New Uri(m_URL, "/API/?Function=SetImage&Input=" & inp.Key &
                         "&SelectedName=" & HttpUtility.UrlEncode(selectedName, System.Text.Encoding.UTF8) &
                         "&Value=" & HttpUtility.UrlEncode(value, System.Text.Encoding.UTF8))

        Try
            _Execute(u)
        Catch ex As Exception
            Throw New Exception(ex.Message & ": " & u.ToString())
        End Try

    End Sub

    Public Sub PauseRender(inp As vMixInput)

        Dim u As New Uri(m_URL, "/API/?Function=PauseRender&Input=" & inp.Key)
        ' Unlike SetText and SetImage, failures propagate unwrapped.
        _Execute(u)

    End Sub

    Public Sub ResumeRender(inp As vMixInput)

        Dim u As New Uri(m_URL, "/API/?Function=ResumeRender&Input=" & inp.Key)
        _Execute(u)

    End Sub

    Public Sub SetOverlay(number As Integer, inp As vMixInput)

        Dim u As New Uri(m_URL, "/API/?Function=OverlayInput" & number & "&Input=" & inp.Key)
        ' Sends OverlayInputN only when overlay N has no text; number 2 sends OverlayInput2. The
        ' visibility check downloads the state first.
        If Not IsOverlayVisible(number) Then
            _Execute(u)
        End If

    End Sub

    Public Sub OverlayInputIn(number As Integer, inp As vMixInput)

        ' Always sends OverlayInputNIn, such as OverlayInput1In for number 1, without checking
        ' visibility.
        Dim u As New Uri(m_URL, "/API/?Function=OverlayInput" & number & "In&Input=" & inp.Key)
        _Execute(u)

    End Sub

End Class
