' Runs a browser login whose result comes back through a loopback callback instead of polling.
' BeginLogin registers this instance in the shared m_Instance slot, opens the caller's URL with a
' random state added, and starts a background thread that waits on an AutoResetEvent. Whatever
' receives the callback calls LoopbackReceived, which stores the code and signals the event only
' when the state matches, and the thread then raises Completed or Failed. CancelLogin clears the
' registration, stops the thread and closes the wait handle.
Imports System.Threading
Imports System.Web

Imports System.Net.Sockets

Namespace calneRelCloud
Public Class OAuthClientLoopback
    Implements IOAuthClient, IDisposable

    Private m_URL As String
    Private m_State As String

    Private m_Code As String
    Private m_ExitThread As Boolean = False
    Private m_Thread As Thread
    Public Event Completed(ByVal sender As Object, ByVal e As EventArgs) Implements IOAuthClient.Completed
    Public Event Failed(ByVal sender As Object, ByVal e As EventArgs) Implements IOAuthClient.Failed

    Private m_Completed As New AutoResetEvent(False)
    ''' <summary>
    ''' Shared, so a newer BeginLogin replaces the registration and callbacks carrying an older
    ''' state are dropped.
    ''' </summary>
    Private Shared m_Instance As OAuthClientLoopback

    Public Sub New(ByVal url As String)
        m_URL = url
        m_State = Guid.NewGuid.ToString
    End Sub

    Protected Sub OnCompleted()
        RaiseEvent Completed(Me, EventArgs.Empty)
    End Sub

    Protected Sub OnFailed()
        RaiseEvent Failed(Me, EventArgs.Empty)
    End Sub

    Public ReadOnly Property Code As String
        Get
            Return m_Code
        End Get
    End Property

    ''' <summary>
    ''' Does nothing when no login is registered, for example after CancelLogin, or when the state
    ''' is not the one that login sent.
    ''' </summary>
    Public Shared Sub LoopbackReceived(ByVal code As String, ByVal state As String)

        ' Reads the shared field once so the check and the writes use the same instance even if
        ' another thread replaces or clears it.
        Dim thisInstance As OAuthClientLoopback = m_Instance
        If Not thisInstance Is Nothing AndAlso thisInstance.m_State = state Then
            thisInstance.m_Code = code
            thisInstance.m_Completed.Set()
        End If

    End Sub

    Public Sub BeginLogin() Implements IOAuthClient.BeginLogin

        If Not m_Thread Is Nothing Then Throw New Exception("Login already in progress")
        ' Clears any signal left from an earlier callback so the new wait does not end at once.
        m_Completed.Reset()

        ' Registered before the browser opens so a fast callback is not missed; the URL then gets
        ' "&state=" when it already has a query and "?state=" otherwise, with the state
        ' URL-encoded.
        m_Instance = Me
        m_Code = ""
        m_ExitThread = False

        ' The state goes with the login, and the callback must bring it back.
        BrowseURL(m_URL & If(m_URL.Contains("?"), "&", "?") & "state=" & HttpUtility.UrlEncode(m_State))

        m_Thread = New Thread(AddressOf CheckToken)
        m_Thread.IsBackground = True
        m_Thread.Start()

    End Sub

    Private Sub CheckToken()

        While Not m_ExitThread
            Try
                ' Waits in one-second slices so m_ExitThread is checked at least once a second; a
                ' signal with an empty code raises Failed.
                If m_Completed.WaitOne(1000) Then
                    ' The loop keeps running after raising an event, so each later matching
                    ' callback raises again until CancelLogin.
                    If Not String.IsNullOrEmpty(m_Code) Then
                        OnCompleted()
                    Else
                        OnFailed()
                    End If
                End If
            Catch ex As Exception
                Threading.Thread.Sleep(1000)
            End Try
        End While

    End Sub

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

        ' Only this instance's registration is cleared, so a newer login keeps its own.
        Interlocked.CompareExchange(m_Instance, Nothing, Me)

        If m_Thread Is Nothing Then Exit Sub
        m_ExitThread = True
        ' Six seconds covers a one-second wait plus a one-second sleep after an error before the
        ' thread is aborted.
        If Not m_Thread.Join(6000) Then
            m_Thread.Abort()
        End If
        m_Thread = Nothing

        If Not m_Completed Is Nothing Then
            m_Completed.Close()
            m_Completed = Nothing
        End If

    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            Try
                CancelLogin()
                ' CancelLogin leaves the wait handle open when no login was started.
                If Not m_Completed Is Nothing Then m_Completed.Close()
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
