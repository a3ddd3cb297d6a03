''' <summary>
''' Settings dialog whose OK and Cancel buttons close it, and the ShowDialog caller reads which was
''' chosen.
''' </summary>
Public Class frmDataSourceSettings

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' On a modal form, assigning DialogResult closes the dialog.
        DialogResult = DialogResult.OK
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        DialogResult = DialogResult.Cancel
    End Sub

End Class
