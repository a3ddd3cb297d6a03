<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBlueskySettings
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
        Me.lblSearch = New System.Windows.Forms.Label()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.lblTwitterType = New System.Windows.Forms.Label()
        Me.cboFeedType = New System.Windows.Forms.ComboBox()
        Me.chkPhotosOnly = New System.Windows.Forms.CheckBox()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(134, 288)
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
        Me.OK_Button.PaletteMode = lanviNix.PaletteMode.Standard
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
        Me.Cancel_Button.PaletteMode = lanviNix.PaletteMode.Standard
        Me.Cancel_Button.Size = New System.Drawing.Size(138, 43)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.UseVisualStyleBackColor = False
        '
        'lblSearch
        '
        Me.lblSearch.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblSearch.Location = New System.Drawing.Point(12, 76)
        Me.lblSearch.Name = "lblSearch"
        Me.lblSearch.Size = New System.Drawing.Size(362, 28)
        Me.lblSearch.TabIndex = 8
        Me.lblSearch.Text = "Type in a Bluesky search query below. This can be one or more keywords or #tags e" & _
    "tc"
        '
        'txtSearch
        '
        Me.txtSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSearch.Location = New System.Drawing.Point(12, 111)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(359, 47)
        Me.txtSearch.TabIndex = 7
        Me.txtSearch.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblTwitterType
        '
        Me.lblTwitterType.AutoSize = True
        Me.lblTwitterType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTwitterType.Location = New System.Drawing.Point(12, 9)
        Me.lblTwitterType.Name = "lblTwitterType"
        Me.lblTwitterType.Size = New System.Drawing.Size(67, 13)
        Me.lblTwitterType.TabIndex = 9
        Me.lblTwitterType.Text = "Feed Type"
        '
        'cboFeedType
        '
        Me.cboFeedType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFeedType.FormattingEnabled = True
        Me.cboFeedType.Location = New System.Drawing.Point(15, 34)
        Me.cboFeedType.Name = "cboFeedType"
        Me.cboFeedType.Size = New System.Drawing.Size(138, 21)
        Me.cboFeedType.TabIndex = 10
        '
        'chkPhotosOnly
        '
        Me.chkPhotosOnly.AutoSize = True
        Me.chkPhotosOnly.Location = New System.Drawing.Point(15, 175)
        Me.chkPhotosOnly.Name = "chkPhotosOnly"
        Me.chkPhotosOnly.Size = New System.Drawing.Size(208, 17)
        Me.chkPhotosOnly.TabIndex = 25
        Me.chkPhotosOnly.Text = "Show only Posts containing Photos"
        Me.chkPhotosOnly.UseVisualStyleBackColor = True
        '
        'txtScreenName
        '
        Me.txtScreenName.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtScreenName.Location = New System.Drawing.Point(12, 111)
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
        Me.chkClear.Location = New System.Drawing.Point(15, 232)
        Me.chkClear.Name = "chkClear"
        Me.chkClear.Size = New System.Drawing.Size(248, 17)
        Me.chkClear.TabIndex = 31
        Me.chkClear.Text = "Clear previously downloaded comments"
        Me.chkClear.UseVisualStyleBackColor = True
        '
        'chkRemoveURLs
        '
        Me.chkRemoveURLs.AutoSize = True
        Me.chkRemoveURLs.Location = New System.Drawing.Point(15, 198)
        Me.chkRemoveURLs.Name = "chkRemoveURLs"
        Me.chkRemoveURLs.Size = New System.Drawing.Size(94, 17)
        Me.chkRemoveURLs.TabIndex = 32
        Me.chkRemoveURLs.Text = "Remove URLs"
        Me.chkRemoveURLs.UseVisualStyleBackColor = True
        '
        'frmBlueskySettings
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(390, 349)
        Me.Controls.Add(Me.chkRemoveURLs)
        Me.Controls.Add(Me.chkClear)
        Me.Controls.Add(Me.txtScreenName)
        Me.Controls.Add(Me.chkPhotosOnly)
        Me.Controls.Add(Me.cboFeedType)
        Me.Controls.Add(Me.lblTwitterType)
        Me.Controls.Add(Me.lblSearch)
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBlueskySettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Bluesky Settings"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblSearch As System.Windows.Forms.Label
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents lblTwitterType As System.Windows.Forms.Label
    Friend WithEvents cboFeedType As ComboBox
    Friend WithEvents chkPhotosOnly As CheckBox
    Friend WithEvents OK_Button As UIButton
    Friend WithEvents Cancel_Button As UIButton
    Friend WithEvents txtScreenName As TextBox
    Friend WithEvents chkClear As CheckBox
    Friend WithEvents chkRemoveURLs As System.Windows.Forms.CheckBox
End Class
