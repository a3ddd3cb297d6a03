' Runs a browser login against a cloud OAuth service, then polls that service for the resulting
' token. The constructor reads the product key from an XML file in the common application data
' folder and creates a random state value. BeginLogin opens the system browser with key, type and
' state, then starts a background thread that asks for the token under that state once a second.
' When the service answers with anything other than NO_STATE, Completed or Failed is raised on
' that thread. RefreshToken and RevokeToken are separate synchronous calls, and CancelLogin or
' Dispose stop the polling.
Imports System.Threading
Imports System.Xml
Imports System.Web

Imports System.Net.Sockets
Imports System.Text
Imports System.Net

Namespace calneRelCloud
Public Class OAuthClient
    Implements IOAuthClient, IDisposable

    ''' <summary>
    ''' WebClient whose requests time out after the given milliseconds and whose downloaded strings
    ''' are decoded as UTF-8.
    ''' </summary>
    Private Class WebClientTimeout : Inherits Net.WebClient

        ' Timeout in milliSeconds 
        Dim m_Timeout As Integer = 0

        Protected Overrides Function GetWebRequest(ByVal address As Uri) As WebRequest

            Dim request As System.Net.WebRequest = MyBase.GetWebRequest(address)
            ' Set on every request the client builds, so a stalled DownloadString call throws
            ' instead of blocking.
            request.Timeout = m_Timeout
            Return request

        End Function

        Public Sub New(ByVal timeoutMs As Integer)

            m_Timeout = timeoutMs
            Me.Encoding = Encoding.UTF8

        End Sub
    End Class

    Dim m_Key As String
    Dim m_TypeName As String
    Dim m_State As String

    Dim m_Token As String
    Dim m_ExitThread As Boolean = False
    Dim m_Thread As Thread

    Public Event Completed(ByVal sender As Object, ByVal e As EventArgs) Implements IOAuthClient.Completed
    Public Event Failed(ByVal sender As Object, ByVal e As EventArgs) Implements IOAuthClient.Failed

    Public Sub New(ByVal typeName As String)

        Dim config As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\calneRel\es.xml"
        If Not System.IO.File.Exists(config) Then
            Throw New Exception("calneRel Registration could not be found.")
        End If
        Dim doc As New XmlDocument
        doc.LoadXml(System.IO.File.ReadAllText(config))
        Dim productKey As XmlNode = doc.SelectSingleNode("//productKey")
        If productKey Is Nothing Then
            Throw New Exception("calneRel Registration is invalid")
        End If
        m_TypeName = typeName
        ' One state per instance: it ties the browser login to the polling requests, and repeated
        ' logins on this instance reuse it.
        m_State = Guid.NewGuid.ToString
        m_Key = productKey.InnerText

    End Sub

    Protected Sub OnCompleted()
        RaiseEvent Completed(Me, EventArgs.Empty)
    End Sub

    Protected Sub OnFailed()
        RaiseEvent Failed(Me, EventArgs.Empty)
    End Sub

    Public ReadOnly Property Token As String
        Get
            Return m_Token
        End Get
    End Property


    Public Sub BeginLogin() Implements IOAuthClient.BeginLogin

        ' The thread field stays set after polling ends, so a second login on this instance needs
        ' CancelLogin first.
        If Not m_Thread Is Nothing Then Throw New Exception("Login already in progress")

        Dim url As String = "https://www.mediacloud.example/oauth/?key=" & m_Key & "&type=" & m_TypeName & "&state=" & m_State
        BrowseURL(url)

        ' Cleared so Token reads empty until the service gives a new answer.
        m_Token = ""
        m_ExitThread = False
        m_Thread = New Thread(AddressOf CheckToken)
        m_Thread.IsBackground = True
        m_Thread.Start()

    End Sub

    Public Function RefreshToken(ByVal refresh_token As String) As OAuthToken

        Dim url As String = "https://www.mediacloud.example/oauth/api.ashx?cmd=RefreshToken&type=" & m_TypeName & "&refresh_token=" & refresh_token
        Dim client As New WebClientTimeout(5000)
        Dim response As String = client.DownloadString(url)
        ' The response is "seconds,token" split at the first comma: "3600,abc" gives
        ' ExpiresSeconds 3600 and Token "abc"; an unparsable count leaves ExpiresSeconds 0, and a
        ' reply without a comma returns Nothing.
        If Not String.IsNullOrEmpty(response) AndAlso response.Contains(",") Then
            Dim expires_seconds As String = response.Substring(0, response.IndexOf(","))
            Dim token As New OAuthToken
            token.Token = response.Substring(response.IndexOf(",") + 1)
            Long.TryParse(expires_seconds, token.ExpiresSeconds)
            Return token
        End If
        Return Nothing

    End Function

    Public Sub RevokeToken(ByVal refresh_token As String)

        Dim url As String = "https://www.mediacloud.example/oauth/api.ashx?cmd=RevokeToken&type=" & m_TypeName & "&refresh_token=" & refresh_token
        Dim client As New WebClientTimeout(5000)
        Dim response As String = client.DownloadString(url)

    End Sub

    Private Sub CheckToken()

        While Not m_ExitThread
            Try
                ' GetToken writes into m_Token through its ByRef parameter before the events fire,
                ' so handlers can read Token.
                If GetToken(m_Token) Then
                    Try
                        ' An empty answer counts as a finished but failed login; handler
                        ' exceptions are swallowed and the thread ends either way, and handlers
                        ' run on this background thread, not the UI thread.
                        If String.IsNullOrEmpty(m_Token) Then
                            OnFailed()
                        Else
                            OnCompleted()
                        End If
                    Catch ex As Exception
                    End Try
                    Exit Sub
                End If
            Catch ex As Exception
            End Try
            ' Network errors and timeouts from GetToken are swallowed, so polling retries one
            ' second later until m_ExitThread is set.
            Thread.Sleep(1000)
        End While

    End Sub


    Private Function GetToken(ByRef token As String) As Boolean

        Dim client As New WebClientTimeout(5000)
        Dim response As String = client.DownloadString("https://www.mediacloud.example/oauth/api.ashx?cmd=GetToken&state=" & m_State)

        ' NO_STATE means no result yet for this state; any other text, even an empty one, ends
        ' polling.
        If response = "NO_STATE" Then
            Return False
        End If

        token = response
        Return True

    End Function

    Private Sub BrowseURL(ByVal url As String)
        Try
            Dim browser As New Process
            With browser.StartInfo
                .FileName = url
                .UseShellExecute = True
            End With
            browser.Start()
        Catch ex As Exception
            Throw New Exception("Web Browser not found.")
        End Try
    End Sub

    Public Sub CancelLogin()

        If m_Thread Is Nothing Then Exit Sub
        m_ExitThread = True
        ' One loop pass can take the 5-second request timeout plus the 1-second sleep, so six
        ' seconds lets a normal pass see m_ExitThread before the thread is aborted.
        If Not m_Thread.Join(6000) Then
            m_Thread.Abort()
        End If
        m_Thread = Nothing

    End Sub


#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' CancelLogin errors are ignored so disposal still marks the object disposed, and a second
        ' Dispose does nothing.
        If Not Me.disposedValue Then
            Try
                CancelLogin()
            Catch ex As Exception
            End Try
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub

#End Region


End Class
End Namespace
