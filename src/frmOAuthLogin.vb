' Dialog that watches an embedded browser for a redirect carrying an access token, keeps the token
' and closes with OK.
Imports System.Runtime.InteropServices
Public Class frmOAuthLogin

    Public AccessToken As String = ""

    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted

        If e.Url.ToString() = "about:blank" And Not String.IsNullOrEmpty(AccessToken) Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If

    End Sub

    Private Sub WebBrowser1_Navigated(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles WebBrowser1.Navigated

        Dim url As String = e.Url.ToString()

        ' From "...#access_token=abc&expires_in=3600" this takes "abc"; a token with no "&" after
        ' it is not stored.
        Dim param_access_token As String = "access_token="
        If url.Contains(param_access_token) Then
            url = url.Substring(url.IndexOf(param_access_token) + param_access_token.Length)
            If url.Contains("&") Then
                url = url.Substring(0, url.IndexOf("&"))
                AccessToken = url
                ' Leaving the page leads to a DocumentCompleted for about:blank, which closes the
                ' dialog once AccessToken is set.
                WebBrowser1.Navigate("about:blank")
            End If
        End If

    End Sub

    Public Sub DisableCookies()

        ' Through WinINet with a null handle, this sets the suppress behavior option to
        ' INTERNET_SUPPRESS_COOKIE_PERSIST for the process, passing the value in a four-byte
        ' unmanaged buffer freed afterwards; the Boolean result is ignored.
        Const INTERNET_OPTION_SUPPRESS_BEHAVIOR As Integer = 81
        Const INTERNET_SUPPRESS_COOKIE_PERSIST As Integer = 3
        Dim optionPtr As IntPtr = Marshal.AllocCoTaskMem(4)
        Try
            Marshal.WriteInt32(optionPtr, INTERNET_SUPPRESS_COOKIE_PERSIST)
            InternetSetOption(IntPtr.Zero, INTERNET_OPTION_SUPPRESS_BEHAVIOR, optionPtr, 4)
        Finally
            Marshal.FreeCoTaskMem(optionPtr)
        End Try

    End Sub

    <DllImport("wininet.dll", SetLastError:=True, CharSet:=CharSet.Auto)>
    Private Shared Function InternetSetOption(ByVal hInternet As IntPtr, ByVal dwOption As Integer, ByVal lpBuffer As IntPtr, ByVal dwBufferLength As Integer) As Boolean
    End Function

End Class
