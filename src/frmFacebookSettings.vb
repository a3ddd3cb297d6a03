''' <summary>
''' Lets the user sign in to Facebook through an OAuth client and then pick a page and either a post
''' or a URL. Clicking login replaces any existing client with a fresh one. When it completes, its
''' token is stored on the shared Provider, and both the Completed and Failed events queue a refresh
''' of the enabled state and page list onto the form's thread. Provider must be assigned before the
''' form loads, because Load reads its token. The client is disposed before each new login and when
''' the form closes.
''' </summary>
Public Class frmFacebookSettings
    Public Provider As FacebookDataSource
    Private WithEvents m_Client As calneRelCloud.OAuthClient

    Private Sub cmdLogin_Click(sender As Object, e As EventArgs) Handles cmdLogin.Click
        Try
            ClearClient()
            m_Client = New calneRelCloud.OAuthClient("FacebookSocial")
            m_Client.BeginLogin()
        Catch ex As Exception
            vMixMain.ShowError(ex, "Facebook.Login")
        End Try
    End Sub
    ''' <summary>
    ''' Disposing and dropping the old client means only one login is active, and the old one's
    ''' events stop reaching this form.
    ''' </summary>
    Private Sub ClearClient()
        If m_Client IsNot Nothing Then
            m_Client.Dispose()
            m_Client = Nothing
        End If
    End Sub

    ''' <summary>
    ''' BeginInvoke queues the refresh onto the form's own thread, so the controls are touched only
    ''' from the thread that owns them.
    ''' </summary>
    Private Sub m_Client_Completed(sender As Object, e As EventArgs) Handles m_Client.Completed
        Provider.Token = m_Client.Token
        Me.BeginInvoke(New MethodInvoker(
                       Sub() _SetEnabled()))
    End Sub
    Private Sub m_Client_Failed(sender As Object, e As EventArgs) Handles m_Client.Failed
        Me.BeginInvoke(New MethodInvoker(
                       Sub() _SetEnabled()))
    End Sub
    Private Sub _SetEnabled()
        ' An empty or missing token disables the login-dependent panel. With a token, the page
        ' list is refilled, and any fill error is shown to the user rather than raised.
        If Not String.IsNullOrEmpty(Provider.Token) Then
            pLogin.Enabled = True
            Try
                Provider.FillPages(cboPages)
            Catch ex As Exception
                vMixMain.ShowError(ex, "Facebook.FillPages")
            End Try
        Else
            pLogin.Enabled = False
        End If
    End Sub


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub frmFacebookSettings_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ClearClient()
    End Sub

    Private Sub frmFacebookSettings_Load(sender As Object, e As EventArgs) Handles Me.Load
        _SetEnabled()
    End Sub

    ''' <summary>
    ''' Both radio buttons share this handler. The URL panel is moved into the post panel's parent
    ''' and position, so the two panels swap in the same spot.
    ''' </summary>
    Private Sub rPost_CheckedChanged(sender As Object, e As EventArgs) Handles rPost.CheckedChanged, rURL.CheckedChanged
        If rPost.Checked Then
            pPost.Visible = True
            pURL.Visible = False
        Else
            pPost.Visible = False
            pURL.Visible = True
            pURL.Parent = pPost.Parent
            pURL.Location = pPost.Location
        End If
    End Sub

    Private Sub cmdFindPosts_Click(sender As Object, e As EventArgs) Handles cmdFindPosts.Click
        Try
            ' When nothing is selected, DirectCast gives Nothing, which the check below catches.
            ' An item of any other type raises a cast error, which the Catch shows.
            Dim page As FacebookPageEntry = DirectCast(cboPages.SelectedItem, FacebookPageEntry)
            If page Is Nothing Then
                Throw New Exception("Please select a Page from the list first.")
            End If
            Provider.FillPosts(page, cboPost)
            ' The post list is enabled only after it has been filled without error.
            cboPost.Enabled = True
        Catch ex As Exception
            vMixMain.ShowError(ex, "FaceBook.FindPosts")
        End Try
    End Sub
End Class
