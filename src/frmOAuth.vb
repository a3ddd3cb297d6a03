''' <summary>
''' Begins the login of Auth when shown and waits: Completed closes it with OK, Failed with Cancel.
''' Both events come on another thread.
''' </summary>
Public Class frmOAuth

    Public WithEvents Auth As calneRelCloud.IOAuthClient

    Private Sub frmOAuth_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Auth.BeginLogin()
        Catch ex As Exception
            ShowError(ex, "Login")
            DialogResult = DialogResult.Cancel
        End Try
    End Sub

    Private Sub Auth_Completed(sender As Object, e As EventArgs) Handles Auth.Completed
        BeginInvoke(Sub() DialogResult = DialogResult.OK)
    End Sub

    Private Sub Auth_Failed(sender As Object, e As EventArgs) Handles Auth.Failed
        BeginInvoke(Sub() DialogResult = DialogResult.Cancel)
    End Sub

End Class
