''' <summary>
''' Settings dialog whose OK and Cancel buttons set DialogResult and close it. Choosing the second
''' entry of the filter-type list shows an animated picture above the other controls, choosing any
''' other entry hides it, and clicking the picture also hides it. The m_Loaded flag is set only in
''' Load, so selection changes raised before the form has loaded never show or hide the picture.
''' </summary>
Public Class frmAffirmatronSettings
    Private m_Loaded As Boolean = False
    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cboFilterType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFilterType.SelectedIndexChanged
        If m_Loaded Then
            If cboFilterType.SelectedIndex = 1 Then
                ShowGreeblo()
            Else
                HideGreeblo()
            End If
        End If
    End Sub

    Private Sub ShowGreeblo()
        pctAnimation.Visible = True
        pctAnimation.Image = My.Resources.greblo
        ' BringToFront is needed because the picture box could otherwise be drawn beneath other
        ' controls.
        pctAnimation.BringToFront()
    End Sub
    Private Sub HideGreeblo()
        ' The image is cleared as well as hidden, so it is set again from resources on every show.
        pctAnimation.Image = Nothing
        pctAnimation.Visible = False
    End Sub
    Private Sub pctAnimation_Click(sender As Object, e As EventArgs) Handles pctAnimation.Click
        HideGreeblo()
    End Sub

    Private Sub frmAffirmatronSettings_Load(sender As Object, e As EventArgs) Handles Me.Load
        m_Loaded = True
    End Sub
End Class
