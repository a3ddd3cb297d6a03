''' <summary>
''' Dialog for editing the InstagramDataSource in Provider. Provider must be assigned before the
''' form loads, because Load and login both read it. Login shows a modal login form with cookies
''' disabled and stores the returned token. pLogin is enabled only while that token is non-empty.
''' The feed-type choice switches between the user-name and tag inputs.
''' </summary>
Public Class frmInstagramSettings

    Public Provider As InstagramDataSource

    Private Sub cmdLogin_Click(sender As Object, e As EventArgs) Handles cmdLogin.Click
        Using frm As New frmInstagramLogin()
            BrowserHelper.DisableCookies()
            If (frm.ShowDialog() = DialogResult.OK) Then
                ' The token is replaced only on OK, so a cancelled login keeps the previous token.
                Provider.Token = frm.AccessToken

            End If
        End Using
        ' Runs after either dialog result, so pLogin always matches the current token.
        _SetEnabled()
    End Sub

    Private Sub _SetEnabled()
        If (Not String.IsNullOrEmpty(Provider.Token)) Then
            pLogin.Enabled = True
        Else
            pLogin.Enabled = False
        End If
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub frmInstagramSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        _SetEnabled()
    End Sub

    Private Sub cboFeedType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFeedType.SelectedIndexChanged
        ' Index 1 shows the user-name box; any other index, including -1, shows the tag box.
        If (cboFeedType.SelectedIndex = 1) Then
            lblSearch.Text = "Type in the User Name of the account to search such as vmixhd"
            txtUserName.Visible = True
            txtTagName.Visible = False
        Else
            lblSearch.Text = "Type in the Instagram Tag or Hash Tag to search such as #calnerel"
            txtUserName.Visible = False
            txtTagName.Visible = True
        End If

    End Sub
End Class
