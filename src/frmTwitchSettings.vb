''' <summary>
''' Settings dialog that gets a Twitch token through TwitchChatClient.Login and checks that a token
''' and a channel name exist before closing with OK. The token sits in the public Token field for
''' the caller to read afterwards, and UpdateUI enables pLogin only once a token is set.
''' </summary>
Public Class frmTwitchSettings

    Public Token As String

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click

        Try
            ' Validation failures are thrown and caught below, so they reach ShowError and the
            ' dialog stays open.
            If String.IsNullOrEmpty(Token) Then
                Throw New TwitchException("Please login to Twitch first.")
            End If

            If String.IsNullOrEmpty(txtChannelName.Text) Then
                Throw New TwitchException("Please enter in a Channel name.")
            End If

            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception

            vMixMain.ShowError(ex, "TwitchSettings")

        End Try


    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub UpdateUI()

        If Not String.IsNullOrEmpty(Token) Then
            pLogin.Enabled = True
        Else
            pLogin.Enabled = False
        End If

    End Sub

    Private Sub cmdLogin_Click(sender As Object, e As EventArgs) Handles cmdLogin.Click

        Try

            Dim szToken As String = TwitchChatClient.Login()

            ' Login returns an empty string when the OAuth dialog is not confirmed or no token
            ' comes back, so the previous token is kept.
            If Not String.IsNullOrEmpty(szToken) Then
                Me.Token = szToken

                UpdateUI()

            End If

        Catch ex As Exception

            vMixMain.ShowError(ex, "TwitchLogin")

        End Try

    End Sub

    Private Sub frmTwitchSettings_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' A Token assigned before the form is shown is reflected here.
        UpdateUI()

    End Sub
End Class
