''' <summary>
''' Runs Instagram's OAuth sign-in in the embedded browser w and asks for the token to come back in
''' the redirect URL. Each completed navigation is checked for "access_token=". Once it is found,
''' the rest of the URL after it is stored in AccessToken, DialogResult is set to OK and the form
''' hides, so the caller reads AccessToken after ShowDialog returns OK.
''' </summary>
Public Class frmInstagramLogin

    Public AccessToken As String = ""

    Private Sub frmInstagramLogin_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim orig As String = "http%3A%2F%2Fwww.studio-redirect.example%2F"
        Dim url As String = "https://api.instagram.com/oauth/authorize/?client_id=YOUR_INSTAGRAM_CLIENT_ID&scope=public_content&response_type=token&redirect_uri=" & orig

        w.Navigate(url)
    End Sub

    Private Sub w_LocationChanged(sender As System.Object, e As System.EventArgs) Handles w.LocationChanged

    End Sub

    Private Sub w_Navigated(sender As System.Object, e As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles w.Navigated
        Dim t As String = e.Url.ToString()
        Dim param_access_token As String = "access_token="
        If t.Contains(param_access_token) Then
            t = t.Substring(t.IndexOf(param_access_token) + param_access_token.Length)
            AccessToken = t
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Hide()
        End If
    End Sub

    Private Sub w_Navigating(sender As System.Object, e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles w.Navigating

    End Sub
End Class
