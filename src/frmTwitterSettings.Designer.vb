<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTwitterSettings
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New lanviNix.UIButton()
        Me.Cancel_Button = New lanviNix.UIButton()
        Me.cmdLogin = New lanviNix.UIButton()
        Me.lblStep1 = New System.Windows.Forms.Label()
        Me.lblStep2 = New System.Windows.Forms.Label()
        Me.txtPin = New System.Windows.Forms.TextBox()
        Me.lblPin = New System.Windows.Forms.Label()
        Me.lblStep3 = New System.Windows.Forms.Label()
        Me.lblSearch = New System.Windows.Forms.Label()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.lblTwitterType = New System.Windows.Forms.Label()
        Me.cboFeedType = New System.Windows.Forms.ComboBox()
        Me.chkOriginal = New System.Windows.Forms.CheckBox()
        Me.chkRetweets = New System.Windows.Forms.CheckBox()
        Me.chkPhotosOnly = New System.Windows.Forms.CheckBox()
        Me.lblLogoType = New System.Windows.Forms.Label()
        Me.lblStep4 = New System.Windows.Forms.Label()
        Me.rWhite = New System.Windows.Forms.RadioButton()
        Me.rBlue = New System.Windows.Forms.RadioButton()
        Me.txtScreenName = New System.Windows.Forms.TextBox()
        Me.chkClear = New System.Windows.Forms.CheckBox()
        Me.chkRemoveURLs = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.98361!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 59.01639!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(229, 590)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(244, 49)
        Me.TableLayoutPanel1.TabIndex = 0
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
        Me.OK_Button.PaletteMode = lanviNix.PaletteMode.[Default]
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
        Me.Cancel_Button.PaletteMode = lanviNix.PaletteMode.[Default]
        Me.Cancel_Button.Size = New System.Drawing.Size(138, 43)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.UseVisualStyleBackColor = False
        '
        'cmdLogin
        '
        Me.cmdLogin.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(75, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.cmdLogin.ExtraText = Nothing
        Me.cmdLogin.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.cmdLogin.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.cmdLogin.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdLogin.ForeColor = System.Drawing.Color.White
        Me.cmdLogin.Location = New System.Drawing.Point(111, 12)
        Me.cmdLogin.Name = "cmdLogin"
        Me.cmdLogin.PaletteMode = lanviNix.PaletteMode.[Default]
        Me.cmdLogin.Size = New System.Drawing.Size(359, 45)
        Me.cmdLogin.TabIndex = 1
        Me.cmdLogin.Text = "Login to Twitter"
        Me.cmdLogin.UseVisualStyleBackColor = True
        '
        'lblStep1
        '
        Me.lblStep1.AutoSize = True
        Me.lblStep1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStep1.Location = New System.Drawing.Point(27, 28)
        Me.lblStep1.Name = "lblStep1"
        Me.lblStep1.Size = New System.Drawing.Size(44, 13)
        Me.lblStep1.TabIndex = 2
        Me.lblStep1.Text = "Step 1"
        '
        'lblStep2
        '
        Me.lblStep2.AutoSize = True
        Me.lblStep2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStep2.Location = New System.Drawing.Point(27, 93)
        Me.lblStep2.Name = "lblStep2"
        Me.lblStep2.Size = New System.Drawing.Size(44, 13)
        Me.lblStep2.TabIndex = 3
        Me.lblStep2.Text = "Step 2"
        '
        'txtPin
        '
        Me.txtPin.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPin.Location = New System.Drawing.Point(111, 128)
        Me.txtPin.Name = "txtPin"
        Me.txtPin.Size = New System.Drawing.Size(359, 47)
        Me.txtPin.TabIndex = 4
        Me.txtPin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblPin
        '
        Me.lblPin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblPin.Location = New System.Drawing.Point(111, 93)
        Me.lblPin.Name = "lblPin"
        Me.lblPin.Size = New System.Drawing.Size(362, 28)
        Me.lblPin.TabIndex = 5
        Me.lblPin.Text = "Type in the Pin provided by Twitter below. This will be provided once you have lo" & _
    "gged in to your account."
        '
        'lblStep3
        '
        Me.lblStep3.AutoSize = True
        Me.lblStep3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStep3.Location = New System.Drawing.Point(27, 211)
        Me.lblStep3.Name = "lblStep3"
        Me.lblStep3.Size = New System.Drawing.Size(44, 13)
        Me.lblStep3.TabIndex = 6
        Me.lblStep3.Text = "Step 3"
        '
        'lblSearch
        '
        Me.lblSearch.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblSearch.Location = New System.Drawing.Point(111, 278)
        Me.lblSearch.Name = "lblSearch"
        Me.lblSearch.Size = New System.Drawing.Size(362, 28)
        Me.lblSearch.TabIndex = 8
        Me.lblSearch.Text = "Type in a Twitter search query below. This can be @username, #tag or one or more " & _
    "keywords"
        '
        'txtSearch
        '
        Me.txtSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSearch.Location = New System.Drawing.Point(111, 313)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(359, 47)
        Me.txtSearch.TabIndex = 7
        Me.txtSearch.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblTwitterType
        '
        Me.lblTwitterType.AutoSize = True
        Me.lblTwitterType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTwitterType.Location = New System.Drawing.Point(111, 211)
        Me.lblTwitterType.Name = "lblTwitterType"
        Me.lblTwitterType.Size = New System.Drawing.Size(67, 13)
        Me.lblTwitterType.TabIndex = 9
        Me.lblTwitterType.Text = "Feed Type"
        '
        'cboFeedType
        '
        Me.cboFeedType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFeedType.FormattingEnabled = True
        Me.cboFeedType.Location = New System.Drawing.Point(114, 236)
        Me.cboFeedType.Name = "cboFeedType"
        Me.cboFeedType.Size = New System.Drawing.Size(138, 21)
        Me.cboFeedType.TabIndex = 10
        '
        'chkOriginal
        '
        Me.chkOriginal.AutoSize = True
        Me.chkOriginal.Location = New System.Drawing.Point(117, 373)
        Me.chkOriginal.Name = "chkOriginal"
        Me.chkOriginal.Size = New System.Drawing.Size(230, 17)
        Me.chkOriginal.TabIndex = 11
        Me.chkOriginal.Text = "Show original Tweet instead of ReTweet"
        Me.chkOriginal.UseVisualStyleBackColor = True
        '
        'chkRetweets
        '
        Me.chkRetweets.AutoSize = True
        Me.chkRetweets.Location = New System.Drawing.Point(117, 396)
        Me.chkRetweets.Name = "chkRetweets"
        Me.chkRetweets.Size = New System.Drawing.Size(130, 17)
        Me.chkRetweets.TabIndex = 12
        Me.chkRetweets.Text = "Show only ReTweets"
        Me.chkRetweets.UseVisualStyleBackColor = True
        '
        'chkPhotosOnly
        '
        Me.chkPhotosOnly.AutoSize = True
        Me.chkPhotosOnly.Location = New System.Drawing.Point(117, 419)
        Me.chkPhotosOnly.Name = "chkPhotosOnly"
        Me.chkPhotosOnly.Size = New System.Drawing.Size(215, 17)
        Me.chkPhotosOnly.TabIndex = 25
        Me.chkPhotosOnly.Text = "Show only Tweets containing Photos"
        Me.chkPhotosOnly.UseVisualStyleBackColor = True
        '
        'lblLogoType
        '
        Me.lblLogoType.AutoSize = True
        Me.lblLogoType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLogoType.Location = New System.Drawing.Point(111, 486)
        Me.lblLogoType.Name = "lblLogoType"
        Me.lblLogoType.Size = New System.Drawing.Size(67, 13)
        Me.lblLogoType.TabIndex = 27
        Me.lblLogoType.Text = "Logo Type"
        '
        'lblStep4
        '
        Me.lblStep4.AutoSize = True
        Me.lblStep4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStep4.Location = New System.Drawing.Point(27, 486)
        Me.lblStep4.Name = "lblStep4"
        Me.lblStep4.Size = New System.Drawing.Size(44, 13)
        Me.lblStep4.TabIndex = 26
        Me.lblStep4.Text = "Step 4"
        '
        'rWhite
        '
        Me.rWhite.AutoSize = True
        Me.rWhite.Checked = True
        Me.rWhite.Location = New System.Drawing.Point(117, 515)
        Me.rWhite.Name = "rWhite"
        Me.rWhite.Size = New System.Drawing.Size(56, 17)
        Me.rWhite.TabIndex = 28
        Me.rWhite.TabStop = True
        Me.rWhite.Text = "White"
        Me.rWhite.UseVisualStyleBackColor = True
        '
        'rBlue
        '
        Me.rBlue.AutoSize = True
        Me.rBlue.Location = New System.Drawing.Point(196, 515)
        Me.rBlue.Name = "rBlue"
        Me.rBlue.Size = New System.Drawing.Size(48, 17)
        Me.rBlue.TabIndex = 29
        Me.rBlue.Text = "Blue"
        Me.rBlue.UseVisualStyleBackColor = True
        '
        'txtScreenName
        '
        Me.txtScreenName.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtScreenName.Location = New System.Drawing.Point(111, 313)
        Me.txtScreenName.Name = "txtScreenName"
        Me.txtScreenName.Size = New System.Drawing.Size(359, 47)
        Me.txtScreenName.TabIndex = 30
        Me.txtScreenName.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtScreenName.Visible = False
        '
        'chkClear
        '
        Me.chkClear.AutoSize = True
        Me.chkClear.Checked = True
        Me.chkClear.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkClear.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkClear.Location = New System.Drawing.Point(117, 557)
        Me.chkClear.Name = "chkClear"
        Me.chkClear.Size = New System.Drawing.Size(248, 17)
        Me.chkClear.TabIndex = 31
        Me.chkClear.Text = "Clear previously downloaded comments"
        Me.chkClear.UseVisualStyleBackColor = True
        '
        'chkRemoveURLs
        '
        Me.chkRemoveURLs.AutoSize = True
        Me.chkRemoveURLs.Location = New System.Drawing.Point(117, 442)
        Me.chkRemoveURLs.Name = "chkRemoveURLs"
        Me.chkRemoveURLs.Size = New System.Drawing.Size(94, 17)
        Me.chkRemoveURLs.TabIndex = 32
        Me.chkRemoveURLs.Text = "Remove URLs"
        Me.chkRemoveURLs.UseVisualStyleBackColor = True
        '
        'frmTwitterSettings
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(485, 651)
        Me.Controls.Add(Me.chkRemoveURLs)
        Me.Controls.Add(Me.chkClear)
        Me.Controls.Add(Me.txtScreenName)
        Me.Controls.Add(Me.rBlue)
        Me.Controls.Add(Me.rWhite)
        Me.Controls.Add(Me.lblLogoType)
        Me.Controls.Add(Me.lblStep4)
        Me.Controls.Add(Me.chkPhotosOnly)
        Me.Controls.Add(Me.chkRetweets)
        Me.Controls.Add(Me.chkOriginal)
        Me.Controls.Add(Me.cboFeedType)
        Me.Controls.Add(Me.lblTwitterType)
        Me.Controls.Add(Me.lblSearch)
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.lblStep3)
        Me.Controls.Add(Me.lblPin)
        Me.Controls.Add(Me.txtPin)
        Me.Controls.Add(Me.lblStep2)
        Me.Controls.Add(Me.lblStep1)
        Me.Controls.Add(Me.cmdLogin)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTwitterSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Twitter Settings"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblStep1 As System.Windows.Forms.Label
    Friend WithEvents lblStep2 As System.Windows.Forms.Label
    Friend WithEvents txtPin As System.Windows.Forms.TextBox
    Friend WithEvents lblPin As System.Windows.Forms.Label
    Friend WithEvents lblStep3 As System.Windows.Forms.Label
    Friend WithEvents lblSearch As System.Windows.Forms.Label
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents lblTwitterType As System.Windows.Forms.Label
    Friend WithEvents cboFeedType As System.Windows.Forms.ComboBox
    Friend WithEvents chkOriginal As System.Windows.Forms.CheckBox
    Friend WithEvents chkRetweets As System.Windows.Forms.CheckBox
    Friend WithEvents chkPhotosOnly As System.Windows.Forms.CheckBox
    Friend WithEvents lblLogoType As System.Windows.Forms.Label
    Friend WithEvents lblStep4 As System.Windows.Forms.Label
    Friend WithEvents rWhite As System.Windows.Forms.RadioButton
    Friend WithEvents rBlue As System.Windows.Forms.RadioButton
    Friend WithEvents OK_Button As UIButton
    Friend WithEvents Cancel_Button As UIButton
    Friend WithEvents cmdLogin As UIButton
    Friend WithEvents txtScreenName As System.Windows.Forms.TextBox
    Friend WithEvents chkClear As System.Windows.Forms.CheckBox
    Friend WithEvents chkRemoveURLs As System.Windows.Forms.CheckBox

End Class
