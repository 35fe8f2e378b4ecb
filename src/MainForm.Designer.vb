Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.scrollTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ColorOffsetGreenNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.colorOffsetGLabel = New System.Windows.Forms.Label()
        Me.ColorOffsetRedNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.colorOffsetBLabel = New System.Windows.Forms.Label()
        Me.ColorOffsetBlueNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.colorOffsetRLabel = New System.Windows.Forms.Label()
        Me.colorOffsetNameLabel = New System.Windows.Forms.Label()
        Me.simulateGreenLabel = New System.Windows.Forms.Label()
        Me.simulateBlueLabel = New System.Windows.Forms.Label()
        Me.simulateRedLabel = New System.Windows.Forms.Label()
        Me.simulateResetButton = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ToolStripMenuItem_Help = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_Help_VersionInformation = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem = New System.Windows.Forms.MenuStrip()
        Me.ToolStripMenuItem_File = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_File_New = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_File_Load = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_File_Save = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_File_NewSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_File_History = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_File_Exit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_Communication = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_Communication_SendData = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_Communication_RecvData = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_Setting = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_Setting_AlwaysSimulate = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_Setting_GraphShape = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_Setting_GraphShape_Ellipse = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_Setting_GraphShape_TrueCircle = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_Setting_SetParam = New System.Windows.Forms.ToolStripMenuItem()
        Me.graphAreaPanelContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.graphAreaPanelContextMenuStrip_Copy = New System.Windows.Forms.ToolStripMenuItem()
        Me.graphAreaPanelContextMenuStrip_Paste = New System.Windows.Forms.ToolStripMenuItem()
        Me.graphAreaPanelContextMenuStrip_ReversePaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.graphAreaPanelContextMenuStrip_ObjectLoop = New System.Windows.Forms.ToolStripMenuItem()
        Me.graphAreaPanelContextMenuStrip_LoopRelease = New System.Windows.Forms.ToolStripMenuItem()
        Me.graphAreaPanelContextMenuStrip_Delete = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmrUsbCheckTime = New System.Windows.Forms.Timer(Me.components)
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.backgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.TimePatternButton_11 = New System.Windows.Forms.RadioButton()
        Me.TimePatternButton_3 = New System.Windows.Forms.RadioButton()
        Me.TimePatternButton_8 = New System.Windows.Forms.RadioButton()
        Me.TimePatternButton_10 = New System.Windows.Forms.RadioButton()
        Me.TimePatternButton_9 = New System.Windows.Forms.RadioButton()
        Me.TimePatternButton_7 = New System.Windows.Forms.RadioButton()
        Me.TimePatternButton_6 = New System.Windows.Forms.RadioButton()
        Me.TimePatternButton_5 = New System.Windows.Forms.RadioButton()
        Me.TimePatternButton_4 = New System.Windows.Forms.RadioButton()
        Me.TimePatternButton_2 = New System.Windows.Forms.RadioButton()
        Me.TimePatternButton_1 = New System.Windows.Forms.RadioButton()
        Me.TimePatternButton_0 = New System.Windows.Forms.RadioButton()
        Me.graphAreaToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.colorBox = New ColorControllerLite.customPanel()
        Me.colorOffsetPanel = New ColorControllerLite.customPanel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.SimpleColorObjectPropertyControl = New ColorControllerLite.SimpleColorEffectPropertyControl()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.simulateColorBox = New ColorControllerLite.customPanel()
        Me.graphScrollBar = New System.Windows.Forms.VScrollBar()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.graphAreaBasePanel = New ColorControllerLite.customPanel()
        Me.TimeMoveLeftButton = New System.Windows.Forms.Button()
        Me.TimeMoveRightButton = New System.Windows.Forms.Button()
        Me.graphAreaPanel = New ColorControllerLite.customPanel()
        Me.SimulationControlPanel = New ColorControllerLite.SimulationControlPanel()
        Me.RangeLabel = New System.Windows.Forms.Label()
        Me.activeTimelineLabel = New System.Windows.Forms.Label()
        CType(Me.ColorOffsetGreenNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColorOffsetRedNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColorOffsetBlueNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStripMenuItem.SuspendLayout()
        Me.graphAreaPanelContextMenuStrip.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.graphAreaBasePanel.SuspendLayout()
        Me.graphAreaPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'scrollTimer
        '
        Me.scrollTimer.Enabled = True
        Me.scrollTimer.Interval = 7500
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(57, 17)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(84, 19)
        Me.Label7.TabIndex = 19
        Me.Label7.Text = "プロパティ"
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(52, 13)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(113, 19)
        Me.Label5.TabIndex = 18
        Me.Label5.Text = "カラーパレット"
        '
        'ColorOffsetGreenNumericUpDown
        '
        Me.ColorOffsetGreenNumericUpDown.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ColorOffsetGreenNumericUpDown.Location = New System.Drawing.Point(54, 261)
        Me.ColorOffsetGreenNumericUpDown.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.ColorOffsetGreenNumericUpDown.Name = "ColorOffsetGreenNumericUpDown"
        Me.ColorOffsetGreenNumericUpDown.Size = New System.Drawing.Size(73, 19)
        Me.ColorOffsetGreenNumericUpDown.TabIndex = 32
        '
        'colorOffsetGLabel
        '
        Me.colorOffsetGLabel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.colorOffsetGLabel.AutoSize = True
        Me.colorOffsetGLabel.Location = New System.Drawing.Point(35, 261)
        Me.colorOffsetGLabel.Name = "colorOffsetGLabel"
        Me.colorOffsetGLabel.Size = New System.Drawing.Size(13, 12)
        Me.colorOffsetGLabel.TabIndex = 37
        Me.colorOffsetGLabel.Text = "G"
        '
        'ColorOffsetRedNumericUpDown
        '
        Me.ColorOffsetRedNumericUpDown.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ColorOffsetRedNumericUpDown.Location = New System.Drawing.Point(54, 243)
        Me.ColorOffsetRedNumericUpDown.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.ColorOffsetRedNumericUpDown.Name = "ColorOffsetRedNumericUpDown"
        Me.ColorOffsetRedNumericUpDown.Size = New System.Drawing.Size(73, 19)
        Me.ColorOffsetRedNumericUpDown.TabIndex = 31
        '
        'colorOffsetBLabel
        '
        Me.colorOffsetBLabel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.colorOffsetBLabel.AutoSize = True
        Me.colorOffsetBLabel.Location = New System.Drawing.Point(35, 279)
        Me.colorOffsetBLabel.Name = "colorOffsetBLabel"
        Me.colorOffsetBLabel.Size = New System.Drawing.Size(13, 12)
        Me.colorOffsetBLabel.TabIndex = 36
        Me.colorOffsetBLabel.Text = "B"
        '
        'ColorOffsetBlueNumericUpDown
        '
        Me.ColorOffsetBlueNumericUpDown.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ColorOffsetBlueNumericUpDown.Location = New System.Drawing.Point(54, 277)
        Me.ColorOffsetBlueNumericUpDown.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.ColorOffsetBlueNumericUpDown.Name = "ColorOffsetBlueNumericUpDown"
        Me.ColorOffsetBlueNumericUpDown.Size = New System.Drawing.Size(73, 19)
        Me.ColorOffsetBlueNumericUpDown.TabIndex = 33
        '
        'colorOffsetRLabel
        '
        Me.colorOffsetRLabel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.colorOffsetRLabel.AutoSize = True
        Me.colorOffsetRLabel.Location = New System.Drawing.Point(35, 245)
        Me.colorOffsetRLabel.Name = "colorOffsetRLabel"
        Me.colorOffsetRLabel.Size = New System.Drawing.Size(13, 12)
        Me.colorOffsetRLabel.TabIndex = 35
        Me.colorOffsetRLabel.Text = "R"
        '
        'colorOffsetNameLabel
        '
        Me.colorOffsetNameLabel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.colorOffsetNameLabel.AutoSize = True
        Me.colorOffsetNameLabel.Location = New System.Drawing.Point(54, 226)
        Me.colorOffsetNameLabel.Name = "colorOffsetNameLabel"
        Me.colorOffsetNameLabel.Size = New System.Drawing.Size(74, 12)
        Me.colorOffsetNameLabel.TabIndex = 34
        Me.colorOffsetNameLabel.Text = "カラーオフセット"
        '
        'simulateGreenLabel
        '
        Me.simulateGreenLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.simulateGreenLabel.AutoSize = True
        Me.simulateGreenLabel.Location = New System.Drawing.Point(35, 146)
        Me.simulateGreenLabel.Name = "simulateGreenLabel"
        Me.simulateGreenLabel.Size = New System.Drawing.Size(38, 12)
        Me.simulateGreenLabel.TabIndex = 23
        Me.simulateGreenLabel.Text = "Label9"
        '
        'simulateBlueLabel
        '
        Me.simulateBlueLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.simulateBlueLabel.AutoSize = True
        Me.simulateBlueLabel.Location = New System.Drawing.Point(42, 163)
        Me.simulateBlueLabel.Name = "simulateBlueLabel"
        Me.simulateBlueLabel.Size = New System.Drawing.Size(38, 12)
        Me.simulateBlueLabel.TabIndex = 22
        Me.simulateBlueLabel.Text = "Label8"
        '
        'simulateRedLabel
        '
        Me.simulateRedLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.simulateRedLabel.AutoSize = True
        Me.simulateRedLabel.Location = New System.Drawing.Point(45, 129)
        Me.simulateRedLabel.Name = "simulateRedLabel"
        Me.simulateRedLabel.Size = New System.Drawing.Size(38, 12)
        Me.simulateRedLabel.TabIndex = 21
        Me.simulateRedLabel.Text = "Label4"
        '
        'simulateResetButton
        '
        Me.simulateResetButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.simulateResetButton.Location = New System.Drawing.Point(30, 178)
        Me.simulateResetButton.Name = "simulateResetButton"
        Me.simulateResetButton.Size = New System.Drawing.Size(92, 23)
        Me.simulateResetButton.TabIndex = 20
        Me.simulateResetButton.Text = "リセット"
        Me.simulateResetButton.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(2, 7)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(148, 15)
        Me.Label6.TabIndex = 19
        Me.Label6.Text = "シミュレートディスプレイ"
        '
        'ToolStripMenuItem_Help
        '
        Me.ToolStripMenuItem_Help.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem_Help_VersionInformation})
        Me.ToolStripMenuItem_Help.Name = "ToolStripMenuItem_Help"
        Me.ToolStripMenuItem_Help.Size = New System.Drawing.Size(75, 22)
        Me.ToolStripMenuItem_Help.Text = "ヘルプ(&H)"
        '
        'ToolStripMenuItem_Help_VersionInformation
        '
        Me.ToolStripMenuItem_Help_VersionInformation.Name = "ToolStripMenuItem_Help_VersionInformation"
        Me.ToolStripMenuItem_Help_VersionInformation.Size = New System.Drawing.Size(160, 22)
        Me.ToolStripMenuItem_Help_VersionInformation.Text = "バージョン情報"
        '
        'ToolStripMenuItem
        '
        Me.ToolStripMenuItem.BackColor = System.Drawing.Color.Gainsboro
        Me.ToolStripMenuItem.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem_File, Me.ToolStripMenuItem_Communication, Me.ToolStripMenuItem_Setting, Me.ToolStripMenuItem_Help})
        Me.ToolStripMenuItem.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripMenuItem.Name = "ToolStripMenuItem"
        Me.ToolStripMenuItem.Size = New System.Drawing.Size(1161, 26)
        Me.ToolStripMenuItem.TabIndex = 1
        Me.ToolStripMenuItem.Text = "MenuStrip1"
        '
        'ToolStripMenuItem_File
        '
        Me.ToolStripMenuItem_File.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem_File_New, Me.ToolStripMenuItem_File_Load, Me.ToolStripMenuItem_File_Save, Me.ToolStripMenuItem_File_NewSave, Me.ToolStripMenuItem_File_History, Me.ToolStripMenuItem_File_Exit})
        Me.ToolStripMenuItem_File.Name = "ToolStripMenuItem_File"
        Me.ToolStripMenuItem_File.Size = New System.Drawing.Size(68, 22)
        Me.ToolStripMenuItem_File.Text = "ファイル"
        '
        'ToolStripMenuItem_File_New
        '
        Me.ToolStripMenuItem_File_New.Name = "ToolStripMenuItem_File_New"
        Me.ToolStripMenuItem_File_New.Size = New System.Drawing.Size(184, 22)
        Me.ToolStripMenuItem_File_New.Text = "新規作成"
        '
        'ToolStripMenuItem_File_Load
        '
        Me.ToolStripMenuItem_File_Load.Name = "ToolStripMenuItem_File_Load"
        Me.ToolStripMenuItem_File_Load.Size = New System.Drawing.Size(184, 22)
        Me.ToolStripMenuItem_File_Load.Text = "読み込み"
        '
        'ToolStripMenuItem_File_Save
        '
        Me.ToolStripMenuItem_File_Save.Name = "ToolStripMenuItem_File_Save"
        Me.ToolStripMenuItem_File_Save.Size = New System.Drawing.Size(184, 22)
        Me.ToolStripMenuItem_File_Save.Text = "上書き保存"
        '
        'ToolStripMenuItem_File_NewSave
        '
        Me.ToolStripMenuItem_File_NewSave.Name = "ToolStripMenuItem_File_NewSave"
        Me.ToolStripMenuItem_File_NewSave.Size = New System.Drawing.Size(184, 22)
        Me.ToolStripMenuItem_File_NewSave.Text = "名前を付けて保存"
        '
        'ToolStripMenuItem_File_History
        '
        Me.ToolStripMenuItem_File_History.Name = "ToolStripMenuItem_File_History"
        Me.ToolStripMenuItem_File_History.Size = New System.Drawing.Size(184, 22)
        Me.ToolStripMenuItem_File_History.Text = "最近使ったファイル"
        '
        'ToolStripMenuItem_File_Exit
        '
        Me.ToolStripMenuItem_File_Exit.Name = "ToolStripMenuItem_File_Exit"
        Me.ToolStripMenuItem_File_Exit.Size = New System.Drawing.Size(184, 22)
        Me.ToolStripMenuItem_File_Exit.Text = "終了"
        '
        'ToolStripMenuItem_Communication
        '
        Me.ToolStripMenuItem_Communication.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem_Communication_SendData, Me.ToolStripMenuItem_Communication_RecvData})
        Me.ToolStripMenuItem_Communication.Name = "ToolStripMenuItem_Communication"
        Me.ToolStripMenuItem_Communication.Size = New System.Drawing.Size(44, 22)
        Me.ToolStripMenuItem_Communication.Text = "通信"
        '
        'ToolStripMenuItem_Communication_SendData
        '
        Me.ToolStripMenuItem_Communication_SendData.Name = "ToolStripMenuItem_Communication_SendData"
        Me.ToolStripMenuItem_Communication_SendData.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItem_Communication_SendData.Text = "データを送信"
        '
        'ToolStripMenuItem_Communication_RecvData
        '
        Me.ToolStripMenuItem_Communication_RecvData.Name = "ToolStripMenuItem_Communication_RecvData"
        Me.ToolStripMenuItem_Communication_RecvData.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItem_Communication_RecvData.Text = "データを受信"
        '
        'ToolStripMenuItem_Setting
        '
        Me.ToolStripMenuItem_Setting.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem_Setting_AlwaysSimulate, Me.ToolStripMenuItem_Setting_GraphShape, Me.ToolStripMenuItem_Setting_SetParam})
        Me.ToolStripMenuItem_Setting.Name = "ToolStripMenuItem_Setting"
        Me.ToolStripMenuItem_Setting.Size = New System.Drawing.Size(44, 22)
        Me.ToolStripMenuItem_Setting.Text = "設定"
        '
        'ToolStripMenuItem_Setting_AlwaysSimulate
        '
        Me.ToolStripMenuItem_Setting_AlwaysSimulate.Name = "ToolStripMenuItem_Setting_AlwaysSimulate"
        Me.ToolStripMenuItem_Setting_AlwaysSimulate.Size = New System.Drawing.Size(256, 22)
        Me.ToolStripMenuItem_Setting_AlwaysSimulate.Text = "機器と接続中は常にシミュレート"
        '
        'ToolStripMenuItem_Setting_GraphShape
        '
        Me.ToolStripMenuItem_Setting_GraphShape.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem_Setting_GraphShape_Ellipse, Me.ToolStripMenuItem_Setting_GraphShape_TrueCircle})
        Me.ToolStripMenuItem_Setting_GraphShape.Name = "ToolStripMenuItem_Setting_GraphShape"
        Me.ToolStripMenuItem_Setting_GraphShape.Size = New System.Drawing.Size(256, 22)
        Me.ToolStripMenuItem_Setting_GraphShape.Text = "グラフ形状"
        '
        'ToolStripMenuItem_Setting_GraphShape_Ellipse
        '
        Me.ToolStripMenuItem_Setting_GraphShape_Ellipse.Name = "ToolStripMenuItem_Setting_GraphShape_Ellipse"
        Me.ToolStripMenuItem_Setting_GraphShape_Ellipse.Size = New System.Drawing.Size(100, 22)
        Me.ToolStripMenuItem_Setting_GraphShape_Ellipse.Text = "楕円"
        '
        'ToolStripMenuItem_Setting_GraphShape_TrueCircle
        '
        Me.ToolStripMenuItem_Setting_GraphShape_TrueCircle.Name = "ToolStripMenuItem_Setting_GraphShape_TrueCircle"
        Me.ToolStripMenuItem_Setting_GraphShape_TrueCircle.Size = New System.Drawing.Size(100, 22)
        Me.ToolStripMenuItem_Setting_GraphShape_TrueCircle.Text = "真円"
        '
        'ToolStripMenuItem_Setting_SetParam
        '
        Me.ToolStripMenuItem_Setting_SetParam.Name = "ToolStripMenuItem_Setting_SetParam"
        Me.ToolStripMenuItem_Setting_SetParam.Size = New System.Drawing.Size(256, 22)
        Me.ToolStripMenuItem_Setting_SetParam.Text = "パラメータセット"
        '
        'graphAreaPanelContextMenuStrip
        '
        Me.graphAreaPanelContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.graphAreaPanelContextMenuStrip_Copy, Me.graphAreaPanelContextMenuStrip_Paste, Me.graphAreaPanelContextMenuStrip_ReversePaste, Me.graphAreaPanelContextMenuStrip_ObjectLoop, Me.graphAreaPanelContextMenuStrip_LoopRelease, Me.graphAreaPanelContextMenuStrip_Delete})
        Me.graphAreaPanelContextMenuStrip.Name = "graphAreaPanelContextMenuStrip"
        Me.graphAreaPanelContextMenuStrip.Size = New System.Drawing.Size(173, 136)
        '
        'graphAreaPanelContextMenuStrip_Copy
        '
        Me.graphAreaPanelContextMenuStrip_Copy.Name = "graphAreaPanelContextMenuStrip_Copy"
        Me.graphAreaPanelContextMenuStrip_Copy.Size = New System.Drawing.Size(172, 22)
        Me.graphAreaPanelContextMenuStrip_Copy.Text = "コピー"
        '
        'graphAreaPanelContextMenuStrip_Paste
        '
        Me.graphAreaPanelContextMenuStrip_Paste.Name = "graphAreaPanelContextMenuStrip_Paste"
        Me.graphAreaPanelContextMenuStrip_Paste.Size = New System.Drawing.Size(172, 22)
        Me.graphAreaPanelContextMenuStrip_Paste.Text = "貼り付け"
        '
        'graphAreaPanelContextMenuStrip_ReversePaste
        '
        Me.graphAreaPanelContextMenuStrip_ReversePaste.Name = "graphAreaPanelContextMenuStrip_ReversePaste"
        Me.graphAreaPanelContextMenuStrip_ReversePaste.Size = New System.Drawing.Size(172, 22)
        Me.graphAreaPanelContextMenuStrip_ReversePaste.Text = "反転して貼り付け"
        '
        'graphAreaPanelContextMenuStrip_ObjectLoop
        '
        Me.graphAreaPanelContextMenuStrip_ObjectLoop.Name = "graphAreaPanelContextMenuStrip_ObjectLoop"
        Me.graphAreaPanelContextMenuStrip_ObjectLoop.Size = New System.Drawing.Size(172, 22)
        Me.graphAreaPanelContextMenuStrip_ObjectLoop.Text = "ループ設定"
        '
        'graphAreaPanelContextMenuStrip_LoopRelease
        '
        Me.graphAreaPanelContextMenuStrip_LoopRelease.Name = "graphAreaPanelContextMenuStrip_LoopRelease"
        Me.graphAreaPanelContextMenuStrip_LoopRelease.Size = New System.Drawing.Size(172, 22)
        Me.graphAreaPanelContextMenuStrip_LoopRelease.Text = "ループ設定を解除"
        '
        'graphAreaPanelContextMenuStrip_Delete
        '
        Me.graphAreaPanelContextMenuStrip_Delete.Name = "graphAreaPanelContextMenuStrip_Delete"
        Me.graphAreaPanelContextMenuStrip_Delete.Size = New System.Drawing.Size(172, 22)
        Me.graphAreaPanelContextMenuStrip_Delete.Text = "削除"
        '
        'StatusStrip
        '
        Me.StatusStrip.BackColor = System.Drawing.Color.LightGray
        Me.StatusStrip.Location = New System.Drawing.Point(0, 698)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(1161, 22)
        Me.StatusStrip.TabIndex = 0
        Me.StatusStrip.Text = "StatusStrip1"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Location = New System.Drawing.Point(0, 23)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1161, 3)
        Me.Panel1.TabIndex = 29
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.TimePatternButton_11)
        Me.Panel2.Controls.Add(Me.TimePatternButton_3)
        Me.Panel2.Controls.Add(Me.TimePatternButton_8)
        Me.Panel2.Controls.Add(Me.TimePatternButton_10)
        Me.Panel2.Controls.Add(Me.TimePatternButton_9)
        Me.Panel2.Controls.Add(Me.TimePatternButton_7)
        Me.Panel2.Controls.Add(Me.TimePatternButton_6)
        Me.Panel2.Controls.Add(Me.TimePatternButton_5)
        Me.Panel2.Controls.Add(Me.TimePatternButton_4)
        Me.Panel2.Controls.Add(Me.TimePatternButton_2)
        Me.Panel2.Controls.Add(Me.TimePatternButton_1)
        Me.Panel2.Controls.Add(Me.TimePatternButton_0)
        Me.Panel2.Location = New System.Drawing.Point(78, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(72, 372)
        Me.Panel2.TabIndex = 31
        '
        'TimePatternButton_11
        '
        Me.TimePatternButton_11.Appearance = System.Windows.Forms.Appearance.Button
        Me.TimePatternButton_11.Location = New System.Drawing.Point(6, 18)
        Me.TimePatternButton_11.Name = "TimePatternButton_11"
        Me.TimePatternButton_11.Size = New System.Drawing.Size(61, 28)
        Me.TimePatternButton_11.TabIndex = 35
        Me.TimePatternButton_11.TabStop = True
        Me.TimePatternButton_11.Text = "3秒"
        Me.TimePatternButton_11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TimePatternButton_11.UseVisualStyleBackColor = True
        '
        'TimePatternButton_3
        '
        Me.TimePatternButton_3.Appearance = System.Windows.Forms.Appearance.Button
        Me.TimePatternButton_3.Location = New System.Drawing.Point(6, 243)
        Me.TimePatternButton_3.Name = "TimePatternButton_3"
        Me.TimePatternButton_3.Size = New System.Drawing.Size(61, 28)
        Me.TimePatternButton_3.TabIndex = 34
        Me.TimePatternButton_3.TabStop = True
        Me.TimePatternButton_3.Text = "3時間"
        Me.TimePatternButton_3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TimePatternButton_3.UseVisualStyleBackColor = True
        '
        'TimePatternButton_8
        '
        Me.TimePatternButton_8.Appearance = System.Windows.Forms.Appearance.Button
        Me.TimePatternButton_8.Location = New System.Drawing.Point(6, 102)
        Me.TimePatternButton_8.Name = "TimePatternButton_8"
        Me.TimePatternButton_8.Size = New System.Drawing.Size(61, 28)
        Me.TimePatternButton_8.TabIndex = 33
        Me.TimePatternButton_8.TabStop = True
        Me.TimePatternButton_8.Text = "3分"
        Me.TimePatternButton_8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TimePatternButton_8.UseVisualStyleBackColor = True
        '
        'TimePatternButton_10
        '
        Me.TimePatternButton_10.Appearance = System.Windows.Forms.Appearance.Button
        Me.TimePatternButton_10.Location = New System.Drawing.Point(6, 46)
        Me.TimePatternButton_10.Name = "TimePatternButton_10"
        Me.TimePatternButton_10.Size = New System.Drawing.Size(61, 28)
        Me.TimePatternButton_10.TabIndex = 32
        Me.TimePatternButton_10.TabStop = True
        Me.TimePatternButton_10.Text = "12秒"
        Me.TimePatternButton_10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TimePatternButton_10.UseVisualStyleBackColor = True
        '
        'TimePatternButton_9
        '
        Me.TimePatternButton_9.Appearance = System.Windows.Forms.Appearance.Button
        Me.TimePatternButton_9.Location = New System.Drawing.Point(6, 74)
        Me.TimePatternButton_9.Name = "TimePatternButton_9"
        Me.TimePatternButton_9.Size = New System.Drawing.Size(61, 28)
        Me.TimePatternButton_9.TabIndex = 31
        Me.TimePatternButton_9.TabStop = True
        Me.TimePatternButton_9.Text = "1分"
        Me.TimePatternButton_9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TimePatternButton_9.UseVisualStyleBackColor = True
        '
        'TimePatternButton_7
        '
        Me.TimePatternButton_7.Appearance = System.Windows.Forms.Appearance.Button
        Me.TimePatternButton_7.Location = New System.Drawing.Point(6, 130)
        Me.TimePatternButton_7.Name = "TimePatternButton_7"
        Me.TimePatternButton_7.Size = New System.Drawing.Size(61, 28)
        Me.TimePatternButton_7.TabIndex = 30
        Me.TimePatternButton_7.TabStop = True
        Me.TimePatternButton_7.Text = "6分"
        Me.TimePatternButton_7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TimePatternButton_7.UseVisualStyleBackColor = True
        '
        'TimePatternButton_6
        '
        Me.TimePatternButton_6.Appearance = System.Windows.Forms.Appearance.Button
        Me.TimePatternButton_6.Location = New System.Drawing.Point(6, 159)
        Me.TimePatternButton_6.Name = "TimePatternButton_6"
        Me.TimePatternButton_6.Size = New System.Drawing.Size(61, 28)
        Me.TimePatternButton_6.TabIndex = 29
        Me.TimePatternButton_6.TabStop = True
        Me.TimePatternButton_6.Text = "12分"
        Me.TimePatternButton_6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TimePatternButton_6.UseVisualStyleBackColor = True
        '
        'TimePatternButton_5
        '
        Me.TimePatternButton_5.Appearance = System.Windows.Forms.Appearance.Button
        Me.TimePatternButton_5.Location = New System.Drawing.Point(6, 187)
        Me.TimePatternButton_5.Name = "TimePatternButton_5"
        Me.TimePatternButton_5.Size = New System.Drawing.Size(61, 28)
        Me.TimePatternButton_5.TabIndex = 28
        Me.TimePatternButton_5.TabStop = True
        Me.TimePatternButton_5.Text = "30分"
        Me.TimePatternButton_5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TimePatternButton_5.UseVisualStyleBackColor = True
        '
        'TimePatternButton_4
        '
        Me.TimePatternButton_4.Appearance = System.Windows.Forms.Appearance.Button
        Me.TimePatternButton_4.Location = New System.Drawing.Point(6, 215)
        Me.TimePatternButton_4.Name = "TimePatternButton_4"
        Me.TimePatternButton_4.Size = New System.Drawing.Size(61, 28)
        Me.TimePatternButton_4.TabIndex = 27
        Me.TimePatternButton_4.TabStop = True
        Me.TimePatternButton_4.Text = "1時間"
        Me.TimePatternButton_4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TimePatternButton_4.UseVisualStyleBackColor = True
        '
        'TimePatternButton_2
        '
        Me.TimePatternButton_2.Appearance = System.Windows.Forms.Appearance.Button
        Me.TimePatternButton_2.Location = New System.Drawing.Point(6, 271)
        Me.TimePatternButton_2.Name = "TimePatternButton_2"
        Me.TimePatternButton_2.Size = New System.Drawing.Size(61, 28)
        Me.TimePatternButton_2.TabIndex = 26
        Me.TimePatternButton_2.TabStop = True
        Me.TimePatternButton_2.Text = "6時間"
        Me.TimePatternButton_2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TimePatternButton_2.UseVisualStyleBackColor = True
        '
        'TimePatternButton_1
        '
        Me.TimePatternButton_1.Appearance = System.Windows.Forms.Appearance.Button
        Me.TimePatternButton_1.Location = New System.Drawing.Point(6, 299)
        Me.TimePatternButton_1.Name = "TimePatternButton_1"
        Me.TimePatternButton_1.Size = New System.Drawing.Size(61, 28)
        Me.TimePatternButton_1.TabIndex = 25
        Me.TimePatternButton_1.TabStop = True
        Me.TimePatternButton_1.Text = "12時間"
        Me.TimePatternButton_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TimePatternButton_1.UseVisualStyleBackColor = True
        '
        'TimePatternButton_0
        '
        Me.TimePatternButton_0.Appearance = System.Windows.Forms.Appearance.Button
        Me.TimePatternButton_0.Location = New System.Drawing.Point(6, 327)
        Me.TimePatternButton_0.Name = "TimePatternButton_0"
        Me.TimePatternButton_0.Size = New System.Drawing.Size(61, 28)
        Me.TimePatternButton_0.TabIndex = 24
        Me.TimePatternButton_0.TabStop = True
        Me.TimePatternButton_0.Text = "24時間"
        Me.TimePatternButton_0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TimePatternButton_0.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.Label5)
        Me.Panel3.Controls.Add(Me.colorOffsetNameLabel)
        Me.Panel3.Controls.Add(Me.ColorOffsetBlueNumericUpDown)
        Me.Panel3.Controls.Add(Me.ColorOffsetRedNumericUpDown)
        Me.Panel3.Controls.Add(Me.ColorOffsetGreenNumericUpDown)
        Me.Panel3.Controls.Add(Me.colorBox)
        Me.Panel3.Controls.Add(Me.colorOffsetPanel)
        Me.Panel3.Controls.Add(Me.colorOffsetRLabel)
        Me.Panel3.Controls.Add(Me.colorOffsetBLabel)
        Me.Panel3.Controls.Add(Me.colorOffsetGLabel)
        Me.Panel3.Location = New System.Drawing.Point(12, 72)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(221, 306)
        Me.Panel3.TabIndex = 39
        '
        'colorBox
        '
        Me.colorBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.colorBox.Location = New System.Drawing.Point(18, 41)
        Me.colorBox.Name = "colorBox"
        Me.colorBox.Size = New System.Drawing.Size(180, 180)
        Me.colorBox.TabIndex = 17
        '
        'colorOffsetPanel
        '
        Me.colorOffsetPanel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.colorOffsetPanel.Location = New System.Drawing.Point(138, 252)
        Me.colorOffsetPanel.Name = "colorOffsetPanel"
        Me.colorOffsetPanel.Size = New System.Drawing.Size(35, 35)
        Me.colorOffsetPanel.TabIndex = 38
        '
        'Panel4
        '
        Me.Panel4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel4.Controls.Add(Me.SimpleColorObjectPropertyControl)
        Me.Panel4.Controls.Add(Me.Label7)
        Me.Panel4.Location = New System.Drawing.Point(12, 381)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(221, 306)
        Me.Panel4.TabIndex = 40
        '
        'SimpleColorObjectPropertyControl
        '
        Me.SimpleColorObjectPropertyControl.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SimpleColorObjectPropertyControl.Location = New System.Drawing.Point(5, 49)
        Me.SimpleColorObjectPropertyControl.Name = "SimpleColorObjectPropertyControl"
        Me.SimpleColorObjectPropertyControl.Size = New System.Drawing.Size(209, 244)
        Me.SimpleColorObjectPropertyControl.TabIndex = 20
        '
        'Panel5
        '
        Me.Panel5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel5.Controls.Add(Me.simulateColorBox)
        Me.Panel5.Controls.Add(Me.Label6)
        Me.Panel5.Controls.Add(Me.simulateResetButton)
        Me.Panel5.Controls.Add(Me.simulateRedLabel)
        Me.Panel5.Controls.Add(Me.simulateGreenLabel)
        Me.Panel5.Controls.Add(Me.simulateBlueLabel)
        Me.Panel5.Location = New System.Drawing.Point(992, 72)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(157, 210)
        Me.Panel5.TabIndex = 41
        '
        'simulateColorBox
        '
        Me.simulateColorBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.simulateColorBox.Location = New System.Drawing.Point(22, 29)
        Me.simulateColorBox.Name = "simulateColorBox"
        Me.simulateColorBox.Size = New System.Drawing.Size(101, 97)
        Me.simulateColorBox.TabIndex = 18
        '
        'graphScrollBar
        '
        Me.graphScrollBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.graphScrollBar.Location = New System.Drawing.Point(37, 10)
        Me.graphScrollBar.Name = "graphScrollBar"
        Me.graphScrollBar.Size = New System.Drawing.Size(27, 365)
        Me.graphScrollBar.TabIndex = 42
        '
        'Panel6
        '
        Me.Panel6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel6.Controls.Add(Me.Panel2)
        Me.Panel6.Controls.Add(Me.graphScrollBar)
        Me.Panel6.Location = New System.Drawing.Point(992, 288)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(157, 392)
        Me.Panel6.TabIndex = 43
        '
        'graphAreaBasePanel
        '
        Me.graphAreaBasePanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.graphAreaBasePanel.Controls.Add(Me.TimeMoveLeftButton)
        Me.graphAreaBasePanel.Controls.Add(Me.TimeMoveRightButton)
        Me.graphAreaBasePanel.Controls.Add(Me.graphAreaPanel)
        Me.graphAreaBasePanel.Controls.Add(Me.RangeLabel)
        Me.graphAreaBasePanel.Controls.Add(Me.activeTimelineLabel)
        Me.graphAreaBasePanel.Location = New System.Drawing.Point(248, 72)
        Me.graphAreaBasePanel.Name = "graphAreaBasePanel"
        Me.graphAreaBasePanel.Size = New System.Drawing.Size(732, 620)
        Me.graphAreaBasePanel.TabIndex = 33
        '
        'TimeMoveLeftButton
        '
        Me.TimeMoveLeftButton.Image = My.Resources.Resources.ArrowLeft
        Me.TimeMoveLeftButton.Location = New System.Drawing.Point(275, 125)
        Me.TimeMoveLeftButton.Name = "TimeMoveLeftButton"
        Me.TimeMoveLeftButton.Size = New System.Drawing.Size(27, 28)
        Me.TimeMoveLeftButton.TabIndex = 36
        Me.TimeMoveLeftButton.UseVisualStyleBackColor = True
        '
        'TimeMoveRightButton
        '
        Me.TimeMoveRightButton.Image = My.Resources.Resources.ArrowRight
        Me.TimeMoveRightButton.Location = New System.Drawing.Point(308, 125)
        Me.TimeMoveRightButton.Name = "TimeMoveRightButton"
        Me.TimeMoveRightButton.Size = New System.Drawing.Size(27, 28)
        Me.TimeMoveRightButton.TabIndex = 35
        Me.TimeMoveRightButton.UseVisualStyleBackColor = True
        '
        'graphAreaPanel
        '
        Me.graphAreaPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.graphAreaPanel.BackColor = System.Drawing.Color.LightGray
        Me.graphAreaPanel.Controls.Add(Me.SimulationControlPanel)
        Me.graphAreaPanel.Location = New System.Drawing.Point(56, 155)
        Me.graphAreaPanel.Name = "graphAreaPanel"
        Me.graphAreaPanel.Size = New System.Drawing.Size(620, 310)
        Me.graphAreaPanel.TabIndex = 22
        '
        'SimulationControlPanel
        '
        Me.SimulationControlPanel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.SimulationControlPanel.BackColor = System.Drawing.Color.Silver
        Me.SimulationControlPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SimulationControlPanel.Location = New System.Drawing.Point(225, 112)
        Me.SimulationControlPanel.Name = "SimulationControlPanel"
        Me.SimulationControlPanel.Size = New System.Drawing.Size(176, 86)
        Me.SimulationControlPanel.TabIndex = 28
        '
        'RangeLabel
        '
        Me.RangeLabel.AutoSize = True
        Me.RangeLabel.Location = New System.Drawing.Point(564, 330)
        Me.RangeLabel.Name = "RangeLabel"
        Me.RangeLabel.Size = New System.Drawing.Size(38, 12)
        Me.RangeLabel.TabIndex = 34
        Me.RangeLabel.Text = "Label4"
        '
        'activeTimelineLabel
        '
        Me.activeTimelineLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.activeTimelineLabel.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.activeTimelineLabel.Location = New System.Drawing.Point(541, 43)
        Me.activeTimelineLabel.Name = "activeTimelineLabel"
        Me.activeTimelineLabel.Size = New System.Drawing.Size(135, 23)
        Me.activeTimelineLabel.TabIndex = 30
        Me.activeTimelineLabel.Text = "00:00:00"
        Me.activeTimelineLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.LightGray
        Me.ClientSize = New System.Drawing.Size(1161, 720)
        Me.Controls.Add(Me.Panel6)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.graphAreaBasePanel)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ToolStripMenuItem)
        Me.Controls.Add(Me.StatusStrip)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.ToolStripMenuItem
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(1177, 758)
        Me.MinimumSize = New System.Drawing.Size(1177, 758)
        Me.Name = "MainForm"
        Me.Text = "ColorControllerLite"
        CType(Me.ColorOffsetGreenNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColorOffsetRedNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColorOffsetBlueNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStripMenuItem.ResumeLayout(False)
        Me.ToolStripMenuItem.PerformLayout()
        Me.graphAreaPanelContextMenuStrip.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.graphAreaBasePanel.ResumeLayout(False)
        Me.graphAreaBasePanel.PerformLayout()
        Me.graphAreaPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
