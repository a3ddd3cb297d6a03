<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInstagramLogin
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.w = New System.Windows.Forms.WebBrowser()
        Me.SuspendLayout()
        '
        'w
        '
        Me.w.Dock = System.Windows.Forms.DockStyle.Fill
        Me.w.Location = New System.Drawing.Point(0, 0)
        Me.w.MinimumSize = New System.Drawing.Size(20, 20)
        Me.w.Name = "w"
        Me.w.Size = New System.Drawing.Size(928, 488)
        Me.w.TabIndex = 0
        '
        'frmInstagramLogin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(928, 488)
        Me.Controls.Add(Me.w)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInstagramLogin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Instagram Login"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents w As System.Windows.Forms.WebBrowser
End Class
