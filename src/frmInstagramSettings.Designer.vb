<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInstagramSettings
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
        Me.lblStep2 = New System.Windows.Forms.Label()
        Me.lblStep1 = New System.Windows.Forms.Label()
        Me.cmdLogin = New lanviNix.UIButton()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New lanviNix.UIButton()
        Me.Cancel_Button = New lanviNix.UIButton()
        Me.pLogin = New System.Windows.Forms.Panel()
        Me.txtTagName = New System.Windows.Forms.TextBox()
        Me.lblSearch = New System.Windows.Forms.Label()
        Me.cboFeedType = New System.Windows.Forms.ComboBox()
        Me.lblTwitterType = New System.Windows.Forms.Label()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.pLogin.SuspendLayout()
        Me.SuspendLayout()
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
        Me.cmdLogin.PaletteMode = lanviNix.PaletteMode.Social_Colorful
        Me.cmdLogin.Size = New System.Drawing.Size(377, 45)
        Me.cmdLogin.TabIndex = 14
        Me.cmdLogin.Text = "Login to Instagram"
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(244, 245)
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
        Me.OK_Button.PaletteMode = lanviNix.PaletteMode.Social_Colorful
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
        Me.Cancel_Button.PaletteMode = lanviNix.PaletteMode.Social_Colorful
        Me.Cancel_Button.Size = New System.Drawing.Size(138, 43)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.UseVisualStyleBackColor = False
        '
        'pLogin
        '
        Me.pLogin.Controls.Add(Me.txtUserName)
        Me.pLogin.Controls.Add(Me.cboFeedType)
        Me.pLogin.Controls.Add(Me.lblTwitterType)
        Me.pLogin.Controls.Add(Me.txtTagName)
        Me.pLogin.Controls.Add(Me.lblSearch)
        Me.pLogin.Controls.Add(Me.lblStep2)
        Me.pLogin.Enabled = False
        Me.pLogin.Location = New System.Drawing.Point(12, 76)
        Me.pLogin.Name = "pLogin"
        Me.pLogin.Size = New System.Drawing.Size(474, 163)
        Me.pLogin.TabIndex = 23
        '
        'txtTagName
        '
        Me.txtTagName.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTagName.Location = New System.Drawing.Point(95, 102)
        Me.txtTagName.Name = "txtTagName"
        Me.txtTagName.Size = New System.Drawing.Size(359, 47)
        Me.txtTagName.TabIndex = 32
        Me.txtTagName.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblSearch
        '
        Me.lblSearch.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.lblSearch.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblSearch.Location = New System.Drawing.Point(92, 76)
        Me.lblSearch.Name = "lblSearch"
        Me.lblSearch.Size = New System.Drawing.Size(362, 18)
        Me.lblSearch.TabIndex = 31
        Me.lblSearch.Text = "Type in an Instagram Tag to search for below"
        '
        'cboFeedType
        '
        Me.cboFeedType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFeedType.FormattingEnabled = True
        Me.cboFeedType.Items.AddRange(New Object() {"Tag Name", "User Name"})
        Me.cboFeedType.Location = New System.Drawing.Point(95, 46)
        Me.cboFeedType.Name = "cboFeedType"
        Me.cboFeedType.Size = New System.Drawing.Size(138, 21)
        Me.cboFeedType.TabIndex = 34
        '
        'lblTwitterType
        '
        Me.lblTwitterType.AutoSize = True
        Me.lblTwitterType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTwitterType.Location = New System.Drawing.Point(92, 21)
        Me.lblTwitterType.Name = "lblTwitterType"
        Me.lblTwitterType.Size = New System.Drawing.Size(67, 13)
        Me.lblTwitterType.TabIndex = 33
        Me.lblTwitterType.Text = "Feed Type"
        '
        'txtUserName
        '
        Me.txtUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUserName.Location = New System.Drawing.Point(95, 102)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(359, 47)
        Me.txtUserName.TabIndex = 35
        Me.txtUserName.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtUserName.Visible = False
        '
        'frmInstagramSettings
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(500, 306)
        Me.Controls.Add(Me.pLogin)
        Me.Controls.Add(Me.lblStep1)
        Me.Controls.Add(Me.cmdLogin)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInstagramSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Instagram Settings"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.pLogin.ResumeLayout(False)
        Me.pLogin.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblStep2 As Label
    Friend WithEvents lblStep1 As Label
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents pLogin As Panel
    Friend WithEvents cmdLogin As UIButton
    Friend WithEvents OK_Button As UIButton
    Friend WithEvents Cancel_Button As UIButton
    Friend WithEvents txtTagName As TextBox
    Friend WithEvents lblSearch As Label
    Friend WithEvents cboFeedType As ComboBox
    Friend WithEvents lblTwitterType As Label
    Friend WithEvents txtUserName As TextBox
End Class
