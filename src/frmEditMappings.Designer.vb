<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditMappings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pMappings = New System.Windows.Forms.FlowLayoutPanel()
        Me.cmdOK = New lanviNix.UIButton()
        Me.cmdCancel = New lanviNix.UIButton()
        Me.SuspendLayout()
        '
        'pMappings
        '
        Me.pMappings.AutoScroll = True
        Me.pMappings.Location = New System.Drawing.Point(12, 12)
        Me.pMappings.Name = "pMappings"
        Me.pMappings.Size = New System.Drawing.Size(460, 300)
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.Color.DarkGreen
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(280, 320)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(93, 39)
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.Color.DarkRed
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(379, 320)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(93, 39)
        Me.cmdCancel.Text = "Cancel"
        '
        'frmEditMappings
        '
        Me.AcceptButton = Me.cmdOK
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(484, 368)
        Me.Controls.Add(Me.pMappings)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEditMappings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Edit Title Mappings"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pMappings As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents cmdOK As lanviNix.UIButton
    Friend WithEvents cmdCancel As lanviNix.UIButton
End Class
