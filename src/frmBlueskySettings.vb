' Settings dialog for a Bluesky feed: OK and Cancel set the dialog result and close the form, and
' the feed-type combo decides which input box is shown.
Imports System.Windows.Forms

Public Class frmBlueskySettings

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cboFeedType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFeedType.SelectedIndexChanged

        ' Index 0 means a search query and index 1 a handle, and any other index hides the label
        ' and both boxes. The label text is switched so that one label serves both boxes.
        If cboFeedType.SelectedIndex = 0 Then
            lblSearch.Visible = True
            txtSearch.Visible = True
            txtScreenName.Visible = False
            lblSearch.Text = "Type in a Bluesky search query below. This can be one or more keywords or #tags etc"
        ElseIf cboFeedType.SelectedIndex = 1 Then
            lblSearch.Visible = True
            txtSearch.Visible = False
            txtScreenName.Visible = True
            lblSearch.Text = "Type in the Bluesky Handle below. For example @username"
        Else
            lblSearch.Visible = False
            txtSearch.Visible = False
            txtScreenName.Visible = False
        End If

    End Sub


End Class
