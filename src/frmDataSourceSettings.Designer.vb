<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmDataSourceSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        cmdOK = New UIButton()
        cmdCancel = New UIButton()
        pSettings = New FlowLayoutPanel()
        SuspendLayout()
        ' 
        ' cmdOK
        ' 
        cmdOK.BackColor = Color.DarkGreen
        cmdOK.ExtraText = Nothing
        cmdOK.FlatAppearance.MouseDownBackColor = Color.FromArgb(CByte(0), CByte(150), CByte(0))
        cmdOK.FlatAppearance.MouseOverBackColor = Color.FromArgb(CByte(0), CByte(150), CByte(0))
        cmdOK.FlatStyle = FlatStyle.Flat
        cmdOK.ForeColor = Color.White
        cmdOK.Location = New Point(377, 199)
        cmdOK.Name = "cmdOK"
        cmdOK.PaletteMode = PaletteMode.Inherit
        cmdOK.Size = New Size(93, 39)
        cmdOK.TabIndex = 1
        cmdOK.Text = "OK"
        cmdOK.UseVisualStyleBackColor = False
        ' 
        ' cmdCancel
        ' 
        cmdCancel.BackColor = Color.DarkRed
        cmdCancel.DialogResult = DialogResult.Cancel
        cmdCancel.ExtraText = Nothing
        cmdCancel.FlatAppearance.MouseDownBackColor = Color.FromArgb(CByte(208), CByte(0), CByte(0))
        cmdCancel.FlatAppearance.MouseOverBackColor = Color.FromArgb(CByte(208), CByte(0), CByte(0))
        cmdCancel.FlatStyle = FlatStyle.Flat
        cmdCancel.ForeColor = Color.White
        cmdCancel.Location = New Point(476, 199)
        cmdCancel.Name = "cmdCancel"
        cmdCancel.PaletteMode = PaletteMode.Inherit
        cmdCancel.Size = New Size(134, 39)
        cmdCancel.TabIndex = 2
        cmdCancel.Text = "Cancel"
        cmdCancel.UseVisualStyleBackColor = False
        ' 
        ' pSettings
        ' 
        pSettings.AutoScroll = True
        pSettings.Location = New Point(12, 12)
        pSettings.Name = "pSettings"
        pSettings.Size = New Size(598, 181)
        pSettings.TabIndex = 3
        ' 
        ' frmDataSourceSettings
        ' 
        AcceptButton = cmdOK
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = Color.White
        CancelButton = cmdCancel
        ClientSize = New Size(622, 245)
        Controls.Add(pSettings)
        Controls.Add(cmdCancel)
        Controls.Add(cmdOK)
        Font = New Font("Segoe UI", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        Name = "frmDataSourceSettings"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Data Source Settings"
        ResumeLayout(False)
    End Sub

    Friend WithEvents pSettings As FlowLayoutPanel
    Friend WithEvents cmdOK As UIButton
    Friend WithEvents cmdCancel As UIButton
End Class
