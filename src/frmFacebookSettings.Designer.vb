<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFacebookSettings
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
        Me.lblPage = New System.Windows.Forms.Label()
        Me.txtObjectURL = New System.Windows.Forms.TextBox()
        Me.lblStep2 = New System.Windows.Forms.Label()
        Me.lblStep1 = New System.Windows.Forms.Label()
        Me.cmdLogin = New lanviNix.UIButton()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New lanviNix.UIButton()
        Me.Cancel_Button = New lanviNix.UIButton()
        Me.pLogin = New System.Windows.Forms.Panel()
        Me.chkClear = New System.Windows.Forms.CheckBox()
        Me.pPost = New System.Windows.Forms.Panel()
        Me.lblCurrentPost = New System.Windows.Forms.Label()
        Me.cboPost = New System.Windows.Forms.ComboBox()
        Me.cmdFindPosts = New lanviNix.UIButton()
        Me.lblPost = New System.Windows.Forms.Label()
        Me.rPost = New System.Windows.Forms.RadioButton()
        Me.rURL = New System.Windows.Forms.RadioButton()
        Me.chkPhotosOnly = New System.Windows.Forms.CheckBox()
        Me.pURL = New System.Windows.Forms.Panel()
        Me.cboPages = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.pLogin.SuspendLayout()
        Me.pPost.SuspendLayout()
        Me.pURL.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblPage
        '
        Me.lblPage.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblPage.Location = New System.Drawing.Point(3, 11)
        Me.lblPage.Name = "lblPage"
        Me.lblPage.Size = New System.Drawing.Size(346, 19)
        Me.lblPage.TabIndex = 18
        Me.lblPage.Text = "Enter in the full web site address you wish to download comments from."
        '
        'txtObjectURL
        '
        Me.txtObjectURL.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtObjectURL.Location = New System.Drawing.Point(3, 33)
        Me.txtObjectURL.Multiline = True
        Me.txtObjectURL.Name = "txtObjectURL"
        Me.txtObjectURL.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtObjectURL.Size = New System.Drawing.Size(362, 71)
        Me.txtObjectURL.TabIndex = 17
        '
        'lblStep2
        '
        Me.lblStep2.AutoSize = True
        Me.lblStep2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStep2.Location = New System.Drawing.Point(2, 21)
        Me.lblStep2.Name = "lblStep2"
        Me.lblStep2.Size = New System.Drawing.Size(44, 13)
        Me.lblStep2.TabIndex = 16
        Me.lblStep2.Text = "Step 2"
        '
        'lblStep1
        '
        Me.lblStep1.AutoSize = True
        Me.lblStep1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStep1.Location = New System.Drawing.Point(14, 31)
        Me.lblStep1.Name = "lblStep1"
        Me.lblStep1.Size = New System.Drawing.Size(44, 13)
        Me.lblStep1.TabIndex = 15
        Me.lblStep1.Text = "Step 1"
        '
        'cmdLogin
        '
        Me.cmdLogin.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(75, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.cmdLogin.ExtraText = Nothing
        Me.cmdLogin.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.cmdLogin.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.cmdLogin.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdLogin.ForeColor = System.Drawing.Color.White
        Me.cmdLogin.Location = New System.Drawing.Point(107, 15)
        Me.cmdLogin.Name = "cmdLogin"
        Me.cmdLogin.PaletteMode = lanviNix.PaletteMode.Custom
        Me.cmdLogin.Size = New System.Drawing.Size(377, 45)
        Me.cmdLogin.TabIndex = 14
        Me.cmdLogin.Text = "Login to Facebook"
        Me.cmdLogin.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.98361!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 59.01639!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(243, 365)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(244, 49)
        Me.TableLayoutPanel1.TabIndex = 13
        '
        'OK_Button
        '
        Me.OK_Button.BackColor = System.Drawing.Color.DarkGreen
        Me.OK_Button.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OK_Button.ExtraText = Nothing
        Me.OK_Button.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.OK_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.OK_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.OK_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OK_Button.ForeColor = System.Drawing.Color.White
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.PaletteMode = lanviNix.PaletteMode.Custom
        Me.OK_Button.Size = New System.Drawing.Size(94, 43)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        Me.OK_Button.UseVisualStyleBackColor = False
        '
        'Cancel_Button
        '
        Me.Cancel_Button.BackColor = System.Drawing.Color.DarkRed
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel_Button.ExtraText = Nothing
        Me.Cancel_Button.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Cancel_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Cancel_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Cancel_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Cancel_Button.ForeColor = System.Drawing.Color.White
        Me.Cancel_Button.Location = New System.Drawing.Point(103, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.PaletteMode = lanviNix.PaletteMode.Custom
        Me.Cancel_Button.Size = New System.Drawing.Size(138, 43)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.UseVisualStyleBackColor = False
        '
        'pLogin
        '
        Me.pLogin.Controls.Add(Me.chkClear)
        Me.pLogin.Controls.Add(Me.pPost)
        Me.pLogin.Controls.Add(Me.rPost)
        Me.pLogin.Controls.Add(Me.rURL)
        Me.pLogin.Controls.Add(Me.chkPhotosOnly)
        Me.pLogin.Controls.Add(Me.lblStep2)
        Me.pLogin.Enabled = False
        Me.pLogin.Location = New System.Drawing.Point(12, 76)
        Me.pLogin.Name = "pLogin"
        Me.pLogin.Size = New System.Drawing.Size(474, 283)
        Me.pLogin.TabIndex = 23
        '
        'chkClear
        '
        Me.chkClear.AutoSize = True
        Me.chkClear.Checked = True
        Me.chkClear.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkClear.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkClear.Location = New System.Drawing.Point(95, 245)
        Me.chkClear.Name = "chkClear"
        Me.chkClear.Size = New System.Drawing.Size(248, 17)
        Me.chkClear.TabIndex = 28
        Me.chkClear.Text = "Clear previously downloaded comments"
        Me.chkClear.UseVisualStyleBackColor = True
        '
        'pPost
        '
        Me.pPost.Controls.Add(Me.cboPages)
        Me.pPost.Controls.Add(Me.lblCurrentPost)
        Me.pPost.Controls.Add(Me.cboPost)
        Me.pPost.Controls.Add(Me.cmdFindPosts)
        Me.pPost.Controls.Add(Me.lblPost)
        Me.pPost.Location = New System.Drawing.Point(89, 42)
        Me.pPost.Name = "pPost"
        Me.pPost.Size = New System.Drawing.Size(375, 163)
        Me.pPost.TabIndex = 25
        '
        'lblCurrentPost
        '
        Me.lblCurrentPost.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCurrentPost.Location = New System.Drawing.Point(6, 126)
        Me.lblCurrentPost.Name = "lblCurrentPost"
        Me.lblCurrentPost.Size = New System.Drawing.Size(359, 24)
        Me.lblCurrentPost.TabIndex = 22
        '
        'cboPost
        '
        Me.cboPost.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPost.Enabled = False
        Me.cboPost.FormattingEnabled = True
        Me.cboPost.Location = New System.Drawing.Point(6, 94)
        Me.cboPost.Name = "cboPost"
        Me.cboPost.Size = New System.Drawing.Size(359, 21)
        Me.cboPost.TabIndex = 21
        '
        'cmdFindPosts
        '
        Me.cmdFindPosts.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(75, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.cmdFindPosts.ExtraText = Nothing
        Me.cmdFindPosts.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.cmdFindPosts.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.cmdFindPosts.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFindPosts.ForeColor = System.Drawing.Color.White
        Me.cmdFindPosts.Location = New System.Drawing.Point(282, 61)
        Me.cmdFindPosts.Name = "cmdFindPosts"
        Me.cmdFindPosts.PaletteMode = lanviNix.PaletteMode.Custom
        Me.cmdFindPosts.Size = New System.Drawing.Size(83, 27)
        Me.cmdFindPosts.TabIndex = 20
        Me.cmdFindPosts.Text = "Find Posts"
        Me.cmdFindPosts.UseVisualStyleBackColor = False
        '
        'lblPost
        '
        Me.lblPost.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblPost.Location = New System.Drawing.Point(3, 11)
        Me.lblPost.Name = "lblPost"
        Me.lblPost.Size = New System.Drawing.Size(369, 19)
        Me.lblPost.TabIndex = 18
        Me.lblPost.Text = "Select the Facebook Page from the list and then click Find Posts."
        '
        'rPost
        '
        Me.rPost.AutoSize = True
        Me.rPost.Checked = True
        Me.rPost.Location = New System.Drawing.Point(89, 17)
        Me.rPost.Name = "rPost"
        Me.rPost.Size = New System.Drawing.Size(46, 17)
        Me.rPost.TabIndex = 27
        Me.rPost.TabStop = True
        Me.rPost.Text = "Post"
        Me.rPost.UseVisualStyleBackColor = True
        Me.rPost.Visible = False
        '
        'rURL
        '
        Me.rURL.AutoSize = True
        Me.rURL.Location = New System.Drawing.Point(152, 17)
        Me.rURL.Name = "rURL"
        Me.rURL.Size = New System.Drawing.Size(47, 17)
        Me.rURL.TabIndex = 26
        Me.rURL.Text = "URL"
        Me.rURL.UseVisualStyleBackColor = True
        Me.rURL.Visible = False
        '
        'chkPhotosOnly
        '
        Me.chkPhotosOnly.AutoSize = True
        Me.chkPhotosOnly.Location = New System.Drawing.Point(95, 211)
        Me.chkPhotosOnly.Name = "chkPhotosOnly"
        Me.chkPhotosOnly.Size = New System.Drawing.Size(214, 17)
        Me.chkPhotosOnly.TabIndex = 24
        Me.chkPhotosOnly.Text = "Show only comments containing Photos"
        Me.chkPhotosOnly.UseVisualStyleBackColor = True
        '
        'pURL
        '
        Me.pURL.Controls.Add(Me.txtObjectURL)
        Me.pURL.Controls.Add(Me.lblPage)
        Me.pURL.Location = New System.Drawing.Point(570, 118)
        Me.pURL.Name = "pURL"
        Me.pURL.Size = New System.Drawing.Size(375, 115)
        Me.pURL.TabIndex = 24
        '
        'cboPages
        '
        Me.cboPages.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPages.FormattingEnabled = True
        Me.cboPages.Location = New System.Drawing.Point(6, 33)
        Me.cboPages.Name = "cboPages"
        Me.cboPages.Size = New System.Drawing.Size(359, 21)
        Me.cboPages.TabIndex = 23
        '
        'frmFacebookSettings
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(499, 426)
        Me.Controls.Add(Me.pURL)
        Me.Controls.Add(Me.pLogin)
        Me.Controls.Add(Me.lblStep1)
        Me.Controls.Add(Me.cmdLogin)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFacebookSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Facebook Settings"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.pLogin.ResumeLayout(False)
        Me.pLogin.PerformLayout()
        Me.pPost.ResumeLayout(False)
        Me.pURL.ResumeLayout(False)
        Me.pURL.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblPage As System.Windows.Forms.Label
    Friend WithEvents txtObjectURL As System.Windows.Forms.TextBox
    Friend WithEvents lblStep2 As System.Windows.Forms.Label
    Friend WithEvents lblStep1 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pLogin As System.Windows.Forms.Panel
    Friend WithEvents chkPhotosOnly As System.Windows.Forms.CheckBox
    Friend WithEvents cmdLogin As UIButton
    Friend WithEvents OK_Button As UIButton
    Friend WithEvents Cancel_Button As UIButton
    Friend WithEvents rURL As System.Windows.Forms.RadioButton
    Friend WithEvents rPost As System.Windows.Forms.RadioButton
    Friend WithEvents pURL As System.Windows.Forms.Panel
    Friend WithEvents pPost As System.Windows.Forms.Panel
    Friend WithEvents lblPost As System.Windows.Forms.Label
    Friend WithEvents cmdFindPosts As UIButton
    Friend WithEvents cboPost As System.Windows.Forms.ComboBox
    Friend WithEvents lblCurrentPost As System.Windows.Forms.Label
    Friend WithEvents chkClear As System.Windows.Forms.CheckBox
    Friend WithEvents cboPages As System.Windows.Forms.ComboBox
End Class
