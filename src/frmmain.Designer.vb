<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmmain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmmain))
        Me.lblvMixStatus = New System.Windows.Forms.Label()
        Me.lblvMix = New System.Windows.Forms.Label()
        Me.pvMix = New System.Windows.Forms.Panel()
        Me.pTop = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.cboTitle = New System.Windows.Forms.ComboBox()
        Me.chkOverlay = New System.Windows.Forms.CheckBox()
        Me.cboOverlay = New System.Windows.Forms.ComboBox()
        Me.lblWebInterface = New System.Windows.Forms.Label()
        Me.txtURL = New System.Windows.Forms.TextBox()
        Me.pContent = New System.Windows.Forms.Panel()
        Me.chkRepeat = New System.Windows.Forms.CheckBox()
        Me.pBottom = New System.Windows.Forms.Panel()
        Me.lblCharacters = New System.Windows.Forms.Label()
        Me.txtLimitText = New System.Windows.Forms.TextBox()
        Me.chkLimitText = New System.Windows.Forms.CheckBox()
        Me.chkQueuedOnly = New System.Windows.Forms.CheckBox()
        Me.fDataSources = New System.Windows.Forms.FlowLayoutPanel()
        Me.cboRotation = New System.Windows.Forms.ComboBox()
        Me.lblRotation = New System.Windows.Forms.Label()
        Me.lblSeconds = New System.Windows.Forms.Label()
        Me.txtSeconds = New System.Windows.Forms.TextBox()
        Me.chkAuto = New System.Windows.Forms.CheckBox()
        Me.pLeft = New System.Windows.Forms.Panel()
        Me.pRight = New System.Windows.Forms.Panel()
        Me.pMiddle = New System.Windows.Forms.Panel()
        Me.pTopLeft = New System.Windows.Forms.Panel()
        Me.pctLogo = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pTopRight = New System.Windows.Forms.Panel()
        Me.pOptions = New System.Windows.Forms.Panel()
        Me.cmdViewLog = New lanviNix.UIButton()
        Me.cmdRefresh = New lanviNix.UIButton()
        Me.cmdMappings = New lanviNix.UIButton()
        Me.cmdURL = New lanviNix.UIButton()
        Me.cmdHelp = New lanviNix.UIButton()
        Me.pvMix.SuspendLayout()
        Me.pTop.SuspendLayout()
        Me.pContent.SuspendLayout()
        Me.pBottom.SuspendLayout()
        Me.pLeft.SuspendLayout()
        Me.pRight.SuspendLayout()
        Me.pMiddle.SuspendLayout()
        Me.pTopLeft.SuspendLayout()
        CType(Me.pctLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.pTopRight.SuspendLayout()
        Me.pOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblvMixStatus
        '
        Me.lblvMixStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblvMixStatus.ForeColor = System.Drawing.Color.White
        Me.lblvMixStatus.Location = New System.Drawing.Point(37, 0)
        Me.lblvMixStatus.Name = "lblvMixStatus"
        Me.lblvMixStatus.Size = New System.Drawing.Size(322, 32)
        Me.lblvMixStatus.TabIndex = 8
        Me.lblvMixStatus.Text = "Not Running"
        Me.lblvMixStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblvMix
        '
        Me.lblvMix.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblvMix.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblvMix.ForeColor = System.Drawing.Color.White
        Me.lblvMix.Location = New System.Drawing.Point(0, 0)
        Me.lblvMix.Name = "lblvMix"
        Me.lblvMix.Size = New System.Drawing.Size(37, 32)
        Me.lblvMix.TabIndex = 7
        Me.lblvMix.Text = "calneRel"
        Me.lblvMix.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pvMix
        '
        Me.pvMix.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pvMix.BackColor = System.Drawing.Color.DarkRed
        Me.pvMix.Controls.Add(Me.lblvMixStatus)
        Me.pvMix.Controls.Add(Me.lblvMix)
        Me.pvMix.Location = New System.Drawing.Point(16, 21)
        Me.pvMix.Name = "pvMix"
        Me.pvMix.Size = New System.Drawing.Size(359, 32)
        Me.pvMix.TabIndex = 9
        '
        'pTop
        '
        Me.pTop.BackColor = System.Drawing.Color.Black
        Me.pTop.Controls.Add(Me.pTopRight)
        Me.pTop.Controls.Add(Me.Panel1)
        Me.pTop.Controls.Add(Me.pTopLeft)
        Me.pTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pTop.Location = New System.Drawing.Point(0, 0)
        Me.pTop.Name = "pTop"
        Me.pTop.Size = New System.Drawing.Size(690, 79)
        Me.pTop.TabIndex = 10
        '
        'lblTitle
        '
        Me.lblTitle.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.Location = New System.Drawing.Point(3, 62)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(136, 21)
        Me.lblTitle.TabIndex = 4
        Me.lblTitle.Text = "Title"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboTitle
        '
        Me.cboTitle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTitle.FormattingEnabled = True
        Me.cboTitle.Location = New System.Drawing.Point(142, 63)
        Me.cboTitle.Name = "cboTitle"
        Me.cboTitle.Size = New System.Drawing.Size(282, 21)
        Me.cboTitle.TabIndex = 3
        '
        'chkOverlay
        '
        Me.chkOverlay.AutoSize = True
        Me.chkOverlay.Location = New System.Drawing.Point(142, 97)
        Me.chkOverlay.Name = "chkOverlay"
        Me.chkOverlay.Size = New System.Drawing.Size(101, 17)
        Me.chkOverlay.TabIndex = 9
        Me.chkOverlay.Text = "Trigger overlay"
        Me.chkOverlay.UseVisualStyleBackColor = True
        '
        'cboOverlay
        '
        Me.cboOverlay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOverlay.Enabled = False
        Me.cboOverlay.FormattingEnabled = True
        Me.cboOverlay.Location = New System.Drawing.Point(256, 95)
        Me.cboOverlay.Name = "cboOverlay"
        Me.cboOverlay.Size = New System.Drawing.Size(168, 21)
        Me.cboOverlay.TabIndex = 10
        '
        'lblWebInterface
        '
        Me.lblWebInterface.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblWebInterface.Location = New System.Drawing.Point(3, 13)
        Me.lblWebInterface.Name = "lblWebInterface"
        Me.lblWebInterface.Size = New System.Drawing.Size(136, 21)
        Me.lblWebInterface.TabIndex = 17
        Me.lblWebInterface.Text = "Web Interface"
        Me.lblWebInterface.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtURL
        '
        Me.txtURL.BackColor = System.Drawing.SystemColors.Window
        Me.txtURL.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtURL.Location = New System.Drawing.Point(142, 10)
        Me.txtURL.Name = "txtURL"
        Me.txtURL.ReadOnly = True
        Me.txtURL.Size = New System.Drawing.Size(204, 29)
        Me.txtURL.TabIndex = 13
        Me.txtURL.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pContent
        '
        Me.pContent.BackColor = System.Drawing.Color.White
        Me.pContent.Controls.Add(Me.pBottom)
        Me.pContent.Controls.Add(Me.fDataSources)
        Me.pContent.Controls.Add(Me.pOptions)
        Me.pContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pContent.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pContent.Location = New System.Drawing.Point(0, 79)
        Me.pContent.Name = "pContent"
        Me.pContent.Size = New System.Drawing.Size(690, 441)
        Me.pContent.TabIndex = 8
        '
        'chkRepeat
        '
        Me.chkRepeat.AutoSize = True
        Me.chkRepeat.Location = New System.Drawing.Point(256, 232)
        Me.chkRepeat.Name = "chkRepeat"
        Me.chkRepeat.Size = New System.Drawing.Size(100, 17)
        Me.chkRepeat.TabIndex = 33
        Me.chkRepeat.Text = "Repeat entries"
        Me.chkRepeat.UseVisualStyleBackColor = True
        '
        'pBottom
        '
        Me.pBottom.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(35, Byte), Integer), CType(CType(40, Byte), Integer))
        Me.pBottom.Controls.Add(Me.pMiddle)
        Me.pBottom.Controls.Add(Me.pRight)
        Me.pBottom.Controls.Add(Me.pLeft)
        Me.pBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pBottom.Location = New System.Drawing.Point(0, 385)
        Me.pBottom.Name = "pBottom"
        Me.pBottom.Size = New System.Drawing.Size(690, 56)
        Me.pBottom.TabIndex = 32
        '
        'lblCharacters
        '
        Me.lblCharacters.Location = New System.Drawing.Point(339, 264)
        Me.lblCharacters.Name = "lblCharacters"
        Me.lblCharacters.Size = New System.Drawing.Size(77, 17)
        Me.lblCharacters.TabIndex = 28
        Me.lblCharacters.Text = "Characters"
        '
        'txtLimitText
        '
        Me.txtLimitText.Location = New System.Drawing.Point(256, 263)
        Me.txtLimitText.Name = "txtLimitText"
        Me.txtLimitText.Size = New System.Drawing.Size(73, 22)
        Me.txtLimitText.TabIndex = 27
        Me.txtLimitText.Text = "140"
        '
        'chkLimitText
        '
        Me.chkLimitText.AutoSize = True
        Me.chkLimitText.Location = New System.Drawing.Point(142, 263)
        Me.chkLimitText.Name = "chkLimitText"
        Me.chkLimitText.Size = New System.Drawing.Size(89, 17)
        Me.chkLimitText.TabIndex = 26
        Me.chkLimitText.Text = "Limit text to "
        Me.chkLimitText.UseVisualStyleBackColor = True
        '
        'chkQueuedOnly
        '
        Me.chkQueuedOnly.AutoSize = True
        Me.chkQueuedOnly.Location = New System.Drawing.Point(256, 209)
        Me.chkQueuedOnly.Name = "chkQueuedOnly"
        Me.chkQueuedOnly.Size = New System.Drawing.Size(130, 17)
        Me.chkQueuedOnly.TabIndex = 25
        Me.chkQueuedOnly.Text = "Queued entries only"
        Me.chkQueuedOnly.UseVisualStyleBackColor = True
        '
        'fDataSources
        '
        Me.fDataSources.Dock = System.Windows.Forms.DockStyle.Top
        Me.fDataSources.Location = New System.Drawing.Point(0, 0)
        Me.fDataSources.Name = "fDataSources"
        Me.fDataSources.Size = New System.Drawing.Size(690, 73)
        Me.fDataSources.TabIndex = 24
        Me.fDataSources.WrapContents = False
        '
        'cboRotation
        '
        Me.cboRotation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRotation.Enabled = False
        Me.cboRotation.FormattingEnabled = True
        Me.cboRotation.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "10", "15", "20", "30", "50", "100", "200", "500", "1000"})
        Me.cboRotation.Location = New System.Drawing.Point(256, 182)
        Me.cboRotation.Name = "cboRotation"
        Me.cboRotation.Size = New System.Drawing.Size(168, 21)
        Me.cboRotation.TabIndex = 23
        '
        'lblRotation
        '
        Me.lblRotation.Location = New System.Drawing.Point(161, 186)
        Me.lblRotation.Name = "lblRotation"
        Me.lblRotation.Size = New System.Drawing.Size(77, 17)
        Me.lblRotation.TabIndex = 22
        Me.lblRotation.Text = "Rotation"
        '
        'lblSeconds
        '
        Me.lblSeconds.Location = New System.Drawing.Point(161, 159)
        Me.lblSeconds.Name = "lblSeconds"
        Me.lblSeconds.Size = New System.Drawing.Size(77, 17)
        Me.lblSeconds.TabIndex = 21
        Me.lblSeconds.Text = "Seconds"
        '
        'txtSeconds
        '
        Me.txtSeconds.Location = New System.Drawing.Point(256, 156)
        Me.txtSeconds.Name = "txtSeconds"
        Me.txtSeconds.Size = New System.Drawing.Size(168, 22)
        Me.txtSeconds.TabIndex = 20
        Me.txtSeconds.Text = "0"
        '
        'chkAuto
        '
        Me.chkAuto.AutoSize = True
        Me.chkAuto.Location = New System.Drawing.Point(142, 133)
        Me.chkAuto.Name = "chkAuto"
        Me.chkAuto.Size = New System.Drawing.Size(287, 17)
        Me.chkAuto.TabIndex = 19
        Me.chkAuto.Text = "Automatically update Title with most recent entries"
        Me.chkAuto.UseVisualStyleBackColor = True
        '
        'pLeft
        '
        Me.pLeft.Controls.Add(Me.cmdMappings)
        Me.pLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pLeft.Location = New System.Drawing.Point(0, 0)
        Me.pLeft.Name = "pLeft"
        Me.pLeft.Size = New System.Drawing.Size(256, 56)
        Me.pLeft.TabIndex = 32
        '
        'pRight
        '
        Me.pRight.Controls.Add(Me.cmdRefresh)
        Me.pRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.pRight.Location = New System.Drawing.Point(434, 0)
        Me.pRight.Name = "pRight"
        Me.pRight.Size = New System.Drawing.Size(256, 56)
        Me.pRight.TabIndex = 33
        '
        'pMiddle
        '
        Me.pMiddle.Controls.Add(Me.cmdViewLog)
        Me.pMiddle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pMiddle.Location = New System.Drawing.Point(256, 0)
        Me.pMiddle.Name = "pMiddle"
        Me.pMiddle.Size = New System.Drawing.Size(178, 56)
        Me.pMiddle.TabIndex = 34
        '
        'pTopLeft
        '
        Me.pTopLeft.Controls.Add(Me.pctLogo)
        Me.pTopLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pTopLeft.Location = New System.Drawing.Point(0, 0)
        Me.pTopLeft.Name = "pTopLeft"
        Me.pTopLeft.Size = New System.Drawing.Size(239, 79)
        Me.pTopLeft.TabIndex = 16
        '
        'pctLogo
        '
        Me.pctLogo.Image = My.Resources.Resources.logosmall
        Me.pctLogo.Location = New System.Drawing.Point(9, 12)
        Me.pctLogo.Name = "pctLogo"
        Me.pctLogo.Size = New System.Drawing.Size(218, 55)
        Me.pctLogo.TabIndex = 1
        Me.pctLogo.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.pvMix)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(239, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(451, 79)
        Me.Panel1.TabIndex = 17
        '
        'pTopRight
        '
        Me.pTopRight.Controls.Add(Me.cmdHelp)
        Me.pTopRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.pTopRight.Location = New System.Drawing.Point(627, 0)
        Me.pTopRight.Name = "pTopRight"
        Me.pTopRight.Size = New System.Drawing.Size(63, 79)
        Me.pTopRight.TabIndex = 18
        '
        'pOptions
        '
        Me.pOptions.Controls.Add(Me.chkRepeat)
        Me.pOptions.Controls.Add(Me.lblWebInterface)
        Me.pOptions.Controls.Add(Me.lblTitle)
        Me.pOptions.Controls.Add(Me.lblCharacters)
        Me.pOptions.Controls.Add(Me.cboTitle)
        Me.pOptions.Controls.Add(Me.txtLimitText)
        Me.pOptions.Controls.Add(Me.chkOverlay)
        Me.pOptions.Controls.Add(Me.chkLimitText)
        Me.pOptions.Controls.Add(Me.cboOverlay)
        Me.pOptions.Controls.Add(Me.chkQueuedOnly)
        Me.pOptions.Controls.Add(Me.txtURL)
        Me.pOptions.Controls.Add(Me.cmdURL)
        Me.pOptions.Controls.Add(Me.cboRotation)
        Me.pOptions.Controls.Add(Me.chkAuto)
        Me.pOptions.Controls.Add(Me.lblRotation)
        Me.pOptions.Controls.Add(Me.txtSeconds)
        Me.pOptions.Controls.Add(Me.lblSeconds)
        Me.pOptions.Location = New System.Drawing.Point(72, 79)
        Me.pOptions.Name = "pOptions"
        Me.pOptions.Size = New System.Drawing.Size(568, 300)
        Me.pOptions.TabIndex = 34
        '
        'cmdViewLog
        '
        Me.cmdViewLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdViewLog.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(75, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.cmdViewLog.ExtraText = Nothing
        Me.cmdViewLog.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.cmdViewLog.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.cmdViewLog.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdViewLog.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdViewLog.ForeColor = System.Drawing.Color.White
        Me.cmdViewLog.Location = New System.Drawing.Point(25, 15)
        Me.cmdViewLog.Name = "cmdViewLog"
        Me.cmdViewLog.PaletteMode = lanviNix.PaletteMode.Default
        Me.cmdViewLog.Size = New System.Drawing.Size(128, 29)
        Me.cmdViewLog.TabIndex = 30
        Me.cmdViewLog.Text = "View Log"
        Me.cmdViewLog.UseVisualStyleBackColor = True
        '
        'cmdRefresh
        '
        Me.cmdRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRefresh.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(75, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.cmdRefresh.ExtraText = Nothing
        Me.cmdRefresh.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.cmdRefresh.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.cmdRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdRefresh.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRefresh.ForeColor = System.Drawing.Color.White
        Me.cmdRefresh.Location = New System.Drawing.Point(19, 15)
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.PaletteMode = lanviNix.PaletteMode.Default
        Me.cmdRefresh.Size = New System.Drawing.Size(218, 29)
        Me.cmdRefresh.TabIndex = 29
        Me.cmdRefresh.Text = "Refresh Title"
        Me.cmdRefresh.UseVisualStyleBackColor = True
        '
        'cmdMappings
        '
        Me.cmdMappings.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(75, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.cmdMappings.ExtraText = Nothing
        Me.cmdMappings.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.cmdMappings.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.cmdMappings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdMappings.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMappings.ForeColor = System.Drawing.Color.White
        Me.cmdMappings.Location = New System.Drawing.Point(19, 15)
        Me.cmdMappings.Name = "cmdMappings"
        Me.cmdMappings.PaletteMode = lanviNix.PaletteMode.Default
        Me.cmdMappings.Size = New System.Drawing.Size(218, 29)
        Me.cmdMappings.TabIndex = 31
        Me.cmdMappings.Text = "Edit Title Mappings"
        Me.cmdMappings.UseVisualStyleBackColor = True
        '
        'cmdURL
        '
        Me.cmdURL.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(75, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.cmdURL.ExtraText = Nothing
        Me.cmdURL.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.cmdURL.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.cmdURL.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdURL.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdURL.ForeColor = System.Drawing.Color.White
        Me.cmdURL.Location = New System.Drawing.Point(351, 10)
        Me.cmdURL.Name = "cmdURL"
        Me.cmdURL.PaletteMode = lanviNix.PaletteMode.Default
        Me.cmdURL.Size = New System.Drawing.Size(73, 29)
        Me.cmdURL.TabIndex = 14
        Me.cmdURL.Text = "View"
        Me.cmdURL.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.BackColor = System.Drawing.Color.DarkGreen
        Me.cmdHelp.ExtraText = Nothing
        Me.cmdHelp.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cmdHelp.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cmdHelp.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cmdHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.Color.White
        Me.cmdHelp.Location = New System.Drawing.Point(19, 21)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.PaletteMode = lanviNix.PaletteMode.Default
        Me.cmdHelp.Size = New System.Drawing.Size(32, 32)
        Me.cmdHelp.TabIndex = 15
        Me.cmdHelp.Text = "?"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'frmmain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(35, Byte), Integer), CType(CType(40, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(690, 520)
        Me.Controls.Add(Me.pContent)
        Me.Controls.Add(Me.pTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmmain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "calneRel Social"
        Me.pvMix.ResumeLayout(False)
        Me.pTop.ResumeLayout(False)
        Me.pContent.ResumeLayout(False)
        Me.pBottom.ResumeLayout(False)
        Me.pLeft.ResumeLayout(False)
        Me.pRight.ResumeLayout(False)
        Me.pMiddle.ResumeLayout(False)
        Me.pTopLeft.ResumeLayout(False)
        CType(Me.pctLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.pTopRight.ResumeLayout(False)
        Me.pOptions.ResumeLayout(False)
        Me.pOptions.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblvMixStatus As System.Windows.Forms.Label
    Friend WithEvents lblvMix As System.Windows.Forms.Label
    Friend WithEvents pvMix As System.Windows.Forms.Panel
    Friend WithEvents pTop As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents cboTitle As System.Windows.Forms.ComboBox
    Friend WithEvents chkOverlay As System.Windows.Forms.CheckBox
    Friend WithEvents cboOverlay As System.Windows.Forms.ComboBox
    Friend WithEvents lblWebInterface As System.Windows.Forms.Label
    Friend WithEvents txtURL As System.Windows.Forms.TextBox
    Friend WithEvents pContent As System.Windows.Forms.Panel
    Friend WithEvents chkAuto As System.Windows.Forms.CheckBox
    Friend WithEvents txtSeconds As System.Windows.Forms.TextBox
    Friend WithEvents lblSeconds As System.Windows.Forms.Label
    Friend WithEvents lblRotation As System.Windows.Forms.Label
    Friend WithEvents cboRotation As System.Windows.Forms.ComboBox
    Friend WithEvents fDataSources As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents chkQueuedOnly As System.Windows.Forms.CheckBox
    Friend WithEvents lblCharacters As Label
    Friend WithEvents txtLimitText As TextBox
    Friend WithEvents chkLimitText As CheckBox
    Friend WithEvents cmdURL As UIButton
    Friend WithEvents cmdRefresh As UIButton
    Friend WithEvents cmdHelp As UIButton
    Friend WithEvents cmdViewLog As UIButton
    Friend WithEvents cmdMappings As UIButton
    Friend WithEvents pBottom As Panel
    Friend WithEvents chkRepeat As CheckBox
    Friend WithEvents pLeft As Panel
    Friend WithEvents pRight As Panel
    Friend WithEvents pMiddle As Panel
    Friend WithEvents pTopLeft As Panel
    Friend WithEvents pctLogo As PictureBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents pTopRight As Panel
    Friend WithEvents pOptions As Panel
End Class
