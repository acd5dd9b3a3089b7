Partial Public Class SettingsForm
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SettingsForm))
        Me.LabelSetting = New System.Windows.Forms.Label()
        Me.ButtonRegist = New System.Windows.Forms.Button()
        Me.ButtonExit = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.StatusStripInfo = New System.Windows.Forms.StatusStrip()
        Me.ToolTipHelp = New System.Windows.Forms.ToolTip(Me._components)
        Me.LabelSerialID = New System.Windows.Forms.Label()
        Me.TrayContextMenu = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.TabPageExpansion = New System.Windows.Forms.TabPage()
        Me.CheckBoxCacheMode = New System.Windows.Forms.CheckBox()
        Me.GroupBoxDisplayMode = New System.Windows.Forms.GroupBox()
        Me.RadioButtonModeTasktray = New System.Windows.Forms.RadioButton()
        Me.RadioButtonModeIcon = New System.Windows.Forms.RadioButton()
        Me.CheckBoxMultiProc = New System.Windows.Forms.CheckBox()
        Me.LabelOperationOption = New System.Windows.Forms.Label()
        Me.TextBoxMenuLevel = New System.Windows.Forms.TextBox()
        Me.TextBoxHiddenFile = New System.Windows.Forms.TextBox()
        Me.LabelMenuLevel = New System.Windows.Forms.Label()
        Me.CheckBoxDarkmode = New System.Windows.Forms.CheckBox()
        Me.GroupBoxSort = New System.Windows.Forms.GroupBox()
        Me.RadioButtonType = New System.Windows.Forms.RadioButton()
        Me.RadioButtonDate = New System.Windows.Forms.RadioButton()
        Me.RadioButtonName = New System.Windows.Forms.RadioButton()
        Me.LabelHiddenFile = New System.Windows.Forms.Label()
        Me.TabPageAction = New System.Windows.Forms.TabPage()
        Me.TextBoxFontSize = New System.Windows.Forms.TextBox()
        Me.TextBoxStartPath = New System.Windows.Forms.TextBox()
        Me.TextBoxShortCutKey = New System.Windows.Forms.TextBox()
        Me.LabelFontSize = New System.Windows.Forms.Label()
        Me.ButtonMaintenance = New System.Windows.Forms.Button()
        Me.CheckBoxExtension = New System.Windows.Forms.CheckBox()
        Me.CheckBoxShowAll = New System.Windows.Forms.CheckBox()
        Me.ButtonStartPath = New System.Windows.Forms.Button()
        Me.LabelStartPath = New System.Windows.Forms.Label()
        Me.LabelExecutionOption = New System.Windows.Forms.Label()
        Me.CheckBoxShortCutKeyFlg = New System.Windows.Forms.CheckBox()
        Me.CheckBoxStartup = New System.Windows.Forms.CheckBox()
        Me.LabelStartOption = New System.Windows.Forms.Label()
        Me.TabControlAction = New System.Windows.Forms.TabControl()
        Me.PanelTabTitleArea = New System.Windows.Forms.Panel()
        Me.NotifyIconTray = New System.Windows.Forms.NotifyIcon(Me._components)
        Me.TabPageExpansion.SuspendLayout()
        Me.GroupBoxDisplayMode.SuspendLayout()
        Me.GroupBoxSort.SuspendLayout()
        Me.TabPageAction.SuspendLayout()
        Me.TabControlAction.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabelSetting
        '
        Me.LabelSetting.AccessibleName = "Setting"
        Me.LabelSetting.AutoSize = True
        Me.LabelSetting.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelSetting.Location = New System.Drawing.Point(12, 19)
        Me.LabelSetting.Name = "LabelSetting"
        Me.LabelSetting.Size = New System.Drawing.Size(93, 19)
        Me.LabelSetting.TabIndex = 0
        Me.LabelSetting.Text = "設定画面"
        '
        'ButtonRegist
        '
        Me.ButtonRegist.AccessibleDescription = "Product registration."
        Me.ButtonRegist.AccessibleName = "Button_Regist"
        Me.ButtonRegist.Location = New System.Drawing.Point(296, 10)
        Me.ButtonRegist.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonRegist.MinimumSize = New System.Drawing.Size(59, 38)
        Me.ButtonRegist.Name = "ButtonRegist"
        Me.ButtonRegist.Size = New System.Drawing.Size(59, 38)
        Me.ButtonRegist.TabIndex = 52
        Me.ButtonRegist.Text = "登録"
        Me.ButtonRegist.UseVisualStyleBackColor = True
        '
        'ButtonExit
        '
        Me.ButtonExit.AccessibleDescription = "The exit of software"
        Me.ButtonExit.AccessibleName = "Button_Exit"
        Me.ButtonExit.BackColor = System.Drawing.SystemColors.ControlDark
        Me.ButtonExit.Location = New System.Drawing.Point(361, 10)
        Me.ButtonExit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonExit.MinimumSize = New System.Drawing.Size(59, 38)
        Me.ButtonExit.Name = "ButtonExit"
        Me.ButtonExit.Size = New System.Drawing.Size(59, 38)
        Me.ButtonExit.TabIndex = 53
        Me.ButtonExit.Text = "終了"
        Me.ButtonExit.UseVisualStyleBackColor = False
        '
        'ButtonOK
        '
        Me.ButtonOK.AccessibleDescription = "Change is saved."
        Me.ButtonOK.AccessibleName = "Button_OK"
        Me.ButtonOK.Location = New System.Drawing.Point(ButtonOkX, 516)
        Me.ButtonOK.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonOK.MinimumSize = New System.Drawing.Size(86, 41)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(86, 41)
        Me.ButtonOK.TabIndex = 50
        Me.ButtonOK.Text = "決定"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AccessibleDescription = "Change is canceled."
        Me.ButtonCancel.AccessibleName = "Button_Cancel"
        Me.ButtonCancel.Location = New System.Drawing.Point(ButtonCancelX, 516)
        Me.ButtonCancel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonCancel.MinimumSize = New System.Drawing.Size(86, 41)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(86, 41)
        Me.ButtonCancel.TabIndex = 51
        Me.ButtonCancel.Text = "取消"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'StatusStripInfo
        '
        Me.StatusStripInfo.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.StatusStripInfo.Location = New System.Drawing.Point(0, 590)
        Me.StatusStripInfo.MinimumSize = New System.Drawing.Size(370, 27)
        Me.StatusStripInfo.Name = "StatusStripInfo"
        Me.StatusStripInfo.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.StatusStripInfo.Size = New System.Drawing.Size(405, 27)
        Me.StatusStripInfo.TabIndex = 30
        Me.StatusStripInfo.Visible = False
        '
        'LabelSerialID
        '
        Me.LabelSerialID.AccessibleName = "Label_SerialID"
        Me.LabelSerialID.AutoSize = True
        Me.LabelSerialID.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelSerialID.ForeColor = System.Drawing.Color.White
        Me.LabelSerialID.Image = Global.App.My.Resources.Resources.SerialTag
        Me.LabelSerialID.Location = New System.Drawing.Point(16, 528)
        Me.LabelSerialID.MinimumSize = New System.Drawing.Size(104, 16)
        Me.LabelSerialID.Name = "LabelSerialID"
        Me.LabelSerialID.Size = New System.Drawing.Size(105, 18)
        Me.LabelSerialID.TabIndex = 40
        Me.LabelSerialID.Text = "シリアルID："
        Me.LabelSerialID.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabelSerialID.Visible = False
        '
        'TrayContextMenu
        '
        Me.TrayContextMenu.AutoClose = False
        Me.TrayContextMenu.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.TrayContextMenu.Name = "ContextMenuStrip1"
        Me.TrayContextMenu.Size = New System.Drawing.Size(61, 4)
        '
        'TabPageExpansion
        '
        Me.TabPageExpansion.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TabPageExpansion.Controls.Add(Me.CheckBoxCacheMode)
        Me.TabPageExpansion.Controls.Add(Me.GroupBoxDisplayMode)
        Me.TabPageExpansion.Controls.Add(Me.CheckBoxMultiProc)
        Me.TabPageExpansion.Controls.Add(Me.LabelOperationOption)
        Me.TabPageExpansion.Controls.Add(Me.TextBoxMenuLevel)
        Me.TabPageExpansion.Controls.Add(Me.TextBoxHiddenFile)
        Me.TabPageExpansion.Controls.Add(Me.LabelMenuLevel)
        Me.TabPageExpansion.Controls.Add(Me.CheckBoxDarkmode)
        Me.TabPageExpansion.Controls.Add(Me.GroupBoxSort)
        Me.TabPageExpansion.Controls.Add(Me.LabelHiddenFile)
        Me.TabPageExpansion.Location = New System.Drawing.Point(4, 29)
        Me.TabPageExpansion.Name = "TabPageExpansion"
        Me.TabPageExpansion.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageExpansion.Size = New System.Drawing.Size(404, 418)
        Me.TabPageExpansion.TabIndex = 1
        Me.TabPageExpansion.Text = "拡張"
        Me.TabPageExpansion.UseVisualStyleBackColor = True
        '
        'CheckBoxCacheMode
        '
        Me.CheckBoxCacheMode.AccessibleName = "CheckBox_CacheMode"
        Me.CheckBoxCacheMode.AutoSize = True
        Me.CheckBoxCacheMode.Enabled = False
        Me.CheckBoxCacheMode.Location = New System.Drawing.Point(LabelFontSizeX, 78)
        Me.CheckBoxCacheMode.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckBoxCacheMode.Name = "CheckBoxCacheMode"
        Me.CheckBoxCacheMode.Size = New System.Drawing.Size(298, 20)
        Me.CheckBoxCacheMode.TabIndex = 31
        Me.CheckBoxCacheMode.Text = "キャッシュモード（２回目以降高速）"
        Me.CheckBoxCacheMode.UseVisualStyleBackColor = True
        Me.CheckBoxCacheMode.Visible = False
        '
        'GroupBoxDisplayMode
        '
        Me.GroupBoxDisplayMode.AccessibleName = "RadioButtonsGroup_DisplayMode"
        Me.GroupBoxDisplayMode.Controls.Add(Me.RadioButtonModeTasktray)
        Me.GroupBoxDisplayMode.Controls.Add(Me.RadioButtonModeIcon)
        Me.GroupBoxDisplayMode.Location = New System.Drawing.Point(LabelFontSizeX, 140)
        Me.GroupBoxDisplayMode.Name = "GroupBoxDisplayMode"
        Me.GroupBoxDisplayMode.Size = New System.Drawing.Size(339, 62)
        Me.GroupBoxDisplayMode.TabIndex = 49
        Me.GroupBoxDisplayMode.TabStop = False
        Me.GroupBoxDisplayMode.Text = "表示モード"
        '
        'RadioButtonModeTasktray
        '
        Me.RadioButtonModeTasktray.AccessibleName = "RadioButtonMode_Tasktray"
        Me.RadioButtonModeTasktray.AutoSize = True
        Me.RadioButtonModeTasktray.Location = New System.Drawing.Point(167, 25)
        Me.RadioButtonModeTasktray.Name = "RadioButtonModeTasktray"
        Me.RadioButtonModeTasktray.Size = New System.Drawing.Size(121, 20)
        Me.RadioButtonModeTasktray.TabIndex = 34
        Me.RadioButtonModeTasktray.TabStop = True
        Me.RadioButtonModeTasktray.Text = "タスクトレイ"
        Me.RadioButtonModeTasktray.UseVisualStyleBackColor = True
        '
        'RadioButtonModeIcon
        '
        Me.RadioButtonModeIcon.AccessibleName = "RadioButtonMode_Icon"
        Me.RadioButtonModeIcon.AutoSize = True
        Me.RadioButtonModeIcon.Location = New System.Drawing.Point(14, 25)
        Me.RadioButtonModeIcon.Name = "RadioButtonModeIcon"
        Me.RadioButtonModeIcon.Size = New System.Drawing.Size(137, 20)
        Me.RadioButtonModeIcon.TabIndex = 33
        Me.RadioButtonModeIcon.TabStop = True
        Me.RadioButtonModeIcon.Text = "デスクトップ上"
        Me.RadioButtonModeIcon.UseVisualStyleBackColor = True
        '
        'CheckBoxMultiProc
        '
        Me.CheckBoxMultiProc.AccessibleName = "CheckBox_MultiProc"
        Me.CheckBoxMultiProc.AutoSize = True
        Me.CheckBoxMultiProc.Enabled = False
        Me.CheckBoxMultiProc.Location = New System.Drawing.Point(LabelFontSizeX, 106)
        Me.CheckBoxMultiProc.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckBoxMultiProc.Name = "CheckBoxMultiProc"
        Me.CheckBoxMultiProc.Size = New System.Drawing.Size(330, 20)
        Me.CheckBoxMultiProc.TabIndex = 32
        Me.CheckBoxMultiProc.Text = "多重起動を許可する（複数ログイン向け）"
        Me.CheckBoxMultiProc.UseVisualStyleBackColor = True
        Me.CheckBoxMultiProc.Visible = False
        '
        'LabelOperationOption
        '
        Me.LabelOperationOption.AutoSize = True
        Me.LabelOperationOption.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelOperationOption.Location = New System.Drawing.Point(9, 13)
        Me.LabelOperationOption.Name = "LabelOperationOption"
        Me.LabelOperationOption.Size = New System.Drawing.Size(119, 16)
        Me.LabelOperationOption.TabIndex = 47
        Me.LabelOperationOption.Text = "動作オプション"
        '
        'TextBoxMenuLevel
        '
        Me.TextBoxMenuLevel.AccessibleDescription = "TextBox_MenuLevel"
        Me.TextBoxMenuLevel.AccessibleName = "TextBox_MenuLevel"
        Me.TextBoxMenuLevel.Enabled = False
        Me.TextBoxMenuLevel.Location = New System.Drawing.Point(284, 239)
        Me.TextBoxMenuLevel.MaxLength = 3
        Me.TextBoxMenuLevel.Name = "TextBoxMenuLevel"
        Me.TextBoxMenuLevel.Size = New System.Drawing.Size(76, 23)
        Me.TextBoxMenuLevel.TabIndex = 38
        Me.TextBoxMenuLevel.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxMenuLevel.Visible = False
        Me.TextBoxMenuLevel.WordWrap = False
        '
        'TextBoxHiddenFile
        '
        Me.TextBoxHiddenFile.AccessibleDescription = "TextBox_HiddenFile"
        Me.TextBoxHiddenFile.AccessibleName = "TextBox_HiddenFiles"
        Me.TextBoxHiddenFile.Enabled = False
        Me.TextBoxHiddenFile.Location = New System.Drawing.Point(18, 315)
        Me.TextBoxHiddenFile.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TextBoxHiddenFile.MinimumSize = New System.Drawing.Size(333, 64)
        Me.TextBoxHiddenFile.Multiline = True
        Me.TextBoxHiddenFile.Name = "TextBoxHiddenFile"
        Me.TextBoxHiddenFile.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxHiddenFile.Size = New System.Drawing.Size(368, 64)
        Me.TextBoxHiddenFile.TabIndex = 39
        Me.TextBoxHiddenFile.Visible = False
        '
        'LabelMenuLevel
        '
        Me.LabelMenuLevel.AutoSize = True
        Me.LabelMenuLevel.Location = New System.Drawing.Point(281, 214)
        Me.LabelMenuLevel.Name = "LabelMenuLevel"
        Me.LabelMenuLevel.Size = New System.Drawing.Size(87, 16)
        Me.LabelMenuLevel.TabIndex = 46
        Me.LabelMenuLevel.Text = "最大階層数"
        Me.LabelMenuLevel.Visible = False
        '
        'CheckBoxDarkmode
        '
        Me.CheckBoxDarkmode.AccessibleName = "CheckBox_Darkmode"
        Me.CheckBoxDarkmode.AutoSize = True
        Me.CheckBoxDarkmode.Enabled = False
        Me.CheckBoxDarkmode.Location = New System.Drawing.Point(LabelFontSizeX, 51)
        Me.CheckBoxDarkmode.Name = "CheckBoxDarkmode"
        Me.CheckBoxDarkmode.Size = New System.Drawing.Size(122, 20)
        Me.CheckBoxDarkmode.TabIndex = 30
        Me.CheckBoxDarkmode.Text = "ダークモード"
        Me.CheckBoxDarkmode.UseVisualStyleBackColor = True
        Me.CheckBoxDarkmode.Visible = False
        '
        'GroupBoxSort
        '
        Me.GroupBoxSort.AccessibleName = "RadioButtonGroup_BoxSrort"
        Me.GroupBoxSort.Controls.Add(Me.RadioButtonType)
        Me.GroupBoxSort.Controls.Add(Me.RadioButtonDate)
        Me.GroupBoxSort.Controls.Add(Me.RadioButtonName)
        Me.GroupBoxSort.Location = New System.Drawing.Point(LabelFontSizeX, 214)
        Me.GroupBoxSort.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBoxSort.Name = "GroupBoxSort"
        Me.GroupBoxSort.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBoxSort.Size = New System.Drawing.Size(244, 64)
        Me.GroupBoxSort.TabIndex = 42
        Me.GroupBoxSort.TabStop = False
        Me.GroupBoxSort.Text = "ソート順"
        Me.GroupBoxSort.Visible = False
        '
        'RadioButtonType
        '
        Me.RadioButtonType.AccessibleName = "RadioButton_Sort_Type"
        Me.RadioButtonType.AutoSize = True
        Me.RadioButtonType.Enabled = False
        Me.RadioButtonType.Location = New System.Drawing.Point(87, 26)
        Me.RadioButtonType.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioButtonType.Name = "RadioButtonType"
        Me.RadioButtonType.Size = New System.Drawing.Size(57, 20)
        Me.RadioButtonType.TabIndex = 36
        Me.RadioButtonType.TabStop = True
        Me.RadioButtonType.Text = "種類"
        Me.RadioButtonType.UseVisualStyleBackColor = True
        Me.RadioButtonType.Visible = False
        '
        'RadioButtonDate
        '
        Me.RadioButtonDate.AccessibleName = "RadioButton_Sort_Date"
        Me.RadioButtonDate.AutoSize = True
        Me.RadioButtonDate.Enabled = False
        Me.RadioButtonDate.Location = New System.Drawing.Point(154, 26)
        Me.RadioButtonDate.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioButtonDate.Name = "RadioButtonDate"
        Me.RadioButtonDate.Size = New System.Drawing.Size(73, 20)
        Me.RadioButtonDate.TabIndex = 37
        Me.RadioButtonDate.TabStop = True
        Me.RadioButtonDate.Text = "更新日"
        Me.RadioButtonDate.UseVisualStyleBackColor = True
        Me.RadioButtonDate.Visible = False
        '
        'RadioButtonName
        '
        Me.RadioButtonName.AccessibleName = "RadioButton_Sort_Name"
        Me.RadioButtonName.AutoSize = True
        Me.RadioButtonName.Enabled = False
        Me.RadioButtonName.Location = New System.Drawing.Point(19, 26)
        Me.RadioButtonName.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioButtonName.Name = "RadioButtonName"
        Me.RadioButtonName.Size = New System.Drawing.Size(57, 20)
        Me.RadioButtonName.TabIndex = 35
        Me.RadioButtonName.TabStop = True
        Me.RadioButtonName.Text = "名前"
        Me.RadioButtonName.UseVisualStyleBackColor = True
        Me.RadioButtonName.Visible = False
        '
        'LabelHiddenFile
        '
        Me.LabelHiddenFile.AutoSize = True
        Me.LabelHiddenFile.Location = New System.Drawing.Point(18, 290)
        Me.LabelHiddenFile.Name = "LabelHiddenFile"
        Me.LabelHiddenFile.Size = New System.Drawing.Size(231, 16)
        Me.LabelHiddenFile.TabIndex = 45
        Me.LabelHiddenFile.Text = "表示しないファイルとフォルダ"
        Me.LabelHiddenFile.Visible = False
        '
        'TabPageAction
        '
        Me.TabPageAction.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TabPageAction.Controls.Add(Me.TextBoxFontSize)
        Me.TabPageAction.Controls.Add(Me.TextBoxStartPath)
        Me.TabPageAction.Controls.Add(Me.TextBoxShortCutKey)
        Me.TabPageAction.Controls.Add(Me.LabelFontSize)
        Me.TabPageAction.Controls.Add(Me.ButtonMaintenance)
        Me.TabPageAction.Controls.Add(Me.CheckBoxExtension)
        Me.TabPageAction.Controls.Add(Me.CheckBoxShowAll)
        Me.TabPageAction.Controls.Add(Me.ButtonStartPath)
        Me.TabPageAction.Controls.Add(Me.LabelStartPath)
        Me.TabPageAction.Controls.Add(Me.LabelExecutionOption)
        Me.TabPageAction.Controls.Add(Me.CheckBoxShortCutKeyFlg)
        Me.TabPageAction.Controls.Add(Me.CheckBoxStartup)
        Me.TabPageAction.Controls.Add(Me.LabelStartOption)
        Me.TabPageAction.Location = New System.Drawing.Point(4, 29)
        Me.TabPageAction.Name = "TabPageAction"
        Me.TabPageAction.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageAction.Size = New System.Drawing.Size(404, 418)
        Me.TabPageAction.TabIndex = 0
        Me.TabPageAction.Text = "基本"
        Me.TabPageAction.UseVisualStyleBackColor = True
        '
        'TextBoxFontSize
        '
        Me.TextBoxFontSize.AccessibleName = "TextBox_FontSize"
        Me.TextBoxFontSize.ImeMode = System.Windows.Forms.ImeMode.Alpha
        Me.TextBoxFontSize.Location = New System.Drawing.Point(236, TextBoxFontSizeY)
        Me.TextBoxFontSize.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TextBoxFontSize.MaxLength = 4
        Me.TextBoxFontSize.Name = "TextBoxFontSize"
        Me.TextBoxFontSize.Size = New System.Drawing.Size(76, 23)
        Me.TextBoxFontSize.TabIndex = 11
        Me.TextBoxFontSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxFontSize.WordWrap = False
        '
        'TextBoxStartPath
        '
        Me.TextBoxStartPath.AccessibleName = "TextBox_StartPath"
        Me.TextBoxStartPath.Location = New System.Drawing.Point(LabelFontSizeX, 203)
        Me.TextBoxStartPath.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TextBoxStartPath.MaxLength = 255
        Me.TextBoxStartPath.MinimumSize = New System.Drawing.Size(333, 20)
        Me.TextBoxStartPath.Name = "TextBoxStartPath"
        Me.TextBoxStartPath.Size = New System.Drawing.Size(368, 23)
        Me.TextBoxStartPath.TabIndex = 6
        '
        'TextBoxShortCutKey
        '
        Me.TextBoxShortCutKey.AccessibleName = "TextBox_ShortCutKey"
        Me.TextBoxShortCutKey.Location = New System.Drawing.Point(24, 102)
        Me.TextBoxShortCutKey.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TextBoxShortCutKey.MaxLength = 32
        Me.TextBoxShortCutKey.MinimumSize = New System.Drawing.Size(180, 20)
        Me.TextBoxShortCutKey.Name = "TextBoxShortCutKey"
        Me.TextBoxShortCutKey.Size = New System.Drawing.Size(200, 23)
        Me.TextBoxShortCutKey.TabIndex = 5
        Me.TextBoxShortCutKey.WordWrap = False
        '
        'LabelFontSize
        '
        Me.LabelFontSize.AutoSize = True
        Me.LabelFontSize.Location = New System.Drawing.Point(LabelFontSizeX, LabelFontSizeY)
        Me.LabelFontSize.Name = "LabelFontSize"
        Me.LabelFontSize.Size = New System.Drawing.Size(199, 16)
        Me.LabelFontSize.TabIndex = 48
        Me.LabelFontSize.Text = "メニューのフォントサイズ"
        '
        'ButtonMaintenance
        '
        Me.ButtonMaintenance.AccessibleDescription = ""
        Me.ButtonMaintenance.AccessibleName = "Button_StartPath"
        Me.ButtonMaintenance.Location = New System.Drawing.Point(295, 239)
        Me.ButtonMaintenance.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonMaintenance.MinimumSize = New System.Drawing.Size(86, 41)
        Me.ButtonMaintenance.Name = "ButtonMaintenance"
        Me.ButtonMaintenance.Size = New System.Drawing.Size(86, 41)
        Me.ButtonMaintenance.TabIndex = 8
        Me.ButtonMaintenance.Text = "開く"
        Me.ButtonMaintenance.UseVisualStyleBackColor = True
        '
        'CheckBoxExtension
        '
        Me.CheckBoxExtension.AccessibleName = "CheckBox_Extension"
        Me.CheckBoxExtension.AutoSize = True
        Me.CheckBoxExtension.Location = New System.Drawing.Point(24, 324)
        Me.CheckBoxExtension.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckBoxExtension.Name = "CheckBoxExtension"
        Me.CheckBoxExtension.Size = New System.Drawing.Size(170, 20)
        Me.CheckBoxExtension.TabIndex = 10
        Me.CheckBoxExtension.Text = "拡張子を表示しない"
        Me.CheckBoxExtension.UseVisualStyleBackColor = True
        '
        'CheckBoxShowAll
        '
        Me.CheckBoxShowAll.AccessibleName = "CheckBox_ShowAll"
        Me.CheckBoxShowAll.AutoSize = True
        Me.CheckBoxShowAll.Location = New System.Drawing.Point(24, 296)
        Me.CheckBoxShowAll.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckBoxShowAll.Name = "CheckBoxShowAll"
        Me.CheckBoxShowAll.Size = New System.Drawing.Size(330, 20)
        Me.CheckBoxShowAll.TabIndex = 9
        Me.CheckBoxShowAll.Text = "ショートカットやフォルダ以外も表示する"
        Me.CheckBoxShowAll.UseVisualStyleBackColor = True
        '
        'ButtonStartPath
        '
        Me.ButtonStartPath.AccessibleDescription = ""
        Me.ButtonStartPath.AccessibleName = "Button_StartPath"
        Me.ButtonStartPath.Location = New System.Drawing.Point(199, 239)
        Me.ButtonStartPath.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonStartPath.MinimumSize = New System.Drawing.Size(86, 41)
        Me.ButtonStartPath.Name = "ButtonStartPath"
        Me.ButtonStartPath.Size = New System.Drawing.Size(86, 41)
        Me.ButtonStartPath.TabIndex = 7
        Me.ButtonStartPath.Text = "参照"
        Me.ButtonStartPath.UseVisualStyleBackColor = True
        '
        'LabelStartPath
        '
        Me.LabelStartPath.AutoSize = True
        Me.LabelStartPath.Location = New System.Drawing.Point(LabelFontSizeX, 178)
        Me.LabelStartPath.Name = "LabelStartPath"
        Me.LabelStartPath.Size = New System.Drawing.Size(183, 16)
        Me.LabelStartPath.TabIndex = 47
        Me.LabelStartPath.Text = "メニューの起点フォルダ"
        '
        'LabelExecutionOption
        '
        Me.LabelExecutionOption.AutoSize = True
        Me.LabelExecutionOption.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelExecutionOption.Location = New System.Drawing.Point(9, 145)
        Me.LabelExecutionOption.Name = "LabelExecutionOption"
        Me.LabelExecutionOption.Size = New System.Drawing.Size(119, 16)
        Me.LabelExecutionOption.TabIndex = 46
        Me.LabelExecutionOption.Text = "動作オプション"
        '
        'CheckBoxShortCutKeyFlg
        '
        Me.CheckBoxShortCutKeyFlg.AccessibleDescription = "A key and execution are associated and carried out."
        Me.CheckBoxShortCutKeyFlg.AccessibleName = "CheckBox_ShortCutKeyFlg"
        Me.CheckBoxShortCutKeyFlg.AutoSize = True
        Me.CheckBoxShortCutKeyFlg.Location = New System.Drawing.Point(24, 73)
        Me.CheckBoxShortCutKeyFlg.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckBoxShortCutKeyFlg.MinimumSize = New System.Drawing.Size(190, LabelFontSizeX)
        Me.CheckBoxShortCutKeyFlg.Name = "CheckBoxShortCutKeyFlg"
        Me.CheckBoxShortCutKeyFlg.Size = New System.Drawing.Size(190, LabelFontSizeX)
        Me.CheckBoxShortCutKeyFlg.TabIndex = 4
        Me.CheckBoxShortCutKeyFlg.Text = "実行に割当キーを使う"
        Me.CheckBoxShortCutKeyFlg.UseVisualStyleBackColor = True
        '
        'CheckBoxStartup
        '
        Me.CheckBoxStartup.AccessibleName = "CheckBox_StartUp"
        Me.CheckBoxStartup.AutoSize = True
        Me.CheckBoxStartup.Location = New System.Drawing.Point(24, 45)
        Me.CheckBoxStartup.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckBoxStartup.MinimumSize = New System.Drawing.Size(293, LabelFontSizeX)
        Me.CheckBoxStartup.Name = "CheckBoxStartup"
        Me.CheckBoxStartup.Size = New System.Drawing.Size(293, LabelFontSizeX)
        Me.CheckBoxStartup.TabIndex = 3
        Me.CheckBoxStartup.Text = "スタートアップ登録（自動起動）"
        Me.CheckBoxStartup.UseVisualStyleBackColor = True
        '
        'LabelStartOption
        '
        Me.LabelStartOption.AutoSize = True
        Me.LabelStartOption.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelStartOption.Location = New System.Drawing.Point(9, 13)
        Me.LabelStartOption.Name = "LabelStartOption"
        Me.LabelStartOption.Size = New System.Drawing.Size(135, 16)
        Me.LabelStartOption.TabIndex = 45
        Me.LabelStartOption.Text = "起動時オプション"
        '
        'TabControlAction
        '
        Me.TabControlAction.AccessibleName = "TabControl"
        Me.TabControlAction.Appearance = System.Windows.Forms.TabAppearance.Buttons
        Me.TabControlAction.Controls.Add(Me.TabPageAction)
        Me.TabControlAction.Controls.Add(Me.TabPageExpansion)
        Me.TabControlAction.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.TabControlAction.Location = New System.Drawing.Point(12, 55)
        Me.TabControlAction.Name = "TabControlAction"
        Me.TabControlAction.SelectedIndex = 0
        Me.TabControlAction.Size = New System.Drawing.Size(412, 451)
        Me.TabControlAction.TabIndex = 1
        '
        'PanelTabTitleArea
        '
        Me.PanelTabTitleArea.Location = New System.Drawing.Point(139, 53)
        Me.PanelTabTitleArea.Name = "PanelTabTitleArea"
        Me.PanelTabTitleArea.Size = New System.Drawing.Size(285, 25)
        Me.PanelTabTitleArea.TabIndex = 54
        '
        'NotifyIconTray
        '
        Me.NotifyIconTray.Icon = CType(resources.GetObject("NotifyIconTray.Icon"), System.Drawing.Icon)
        Me.NotifyIconTray.Text = "MagTrayMenu"
        Me.NotifyIconTray.Visible = True
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(434, 571)
        Me.ControlBox = False
        Me.Controls.Add(Me.PanelTabTitleArea)
        Me.Controls.Add(Me.TabControlAction)
        Me.Controls.Add(Me.LabelSerialID)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonExit)
        Me.Controls.Add(Me.ButtonRegist)
        Me.Controls.Add(Me.LabelSetting)
        Me.Controls.Add(Me.StatusStripInfo)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximumSize = New System.Drawing.Size(450, 610)
        Me.MinimumSize = New System.Drawing.Size(450, 610)
        Me.Name = "FrmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MagTrayMenu"
        Me.TabPageExpansion.ResumeLayout(False)
        Me.TabPageExpansion.PerformLayout()
        Me.GroupBoxDisplayMode.ResumeLayout(False)
        Me.GroupBoxDisplayMode.PerformLayout()
        Me.GroupBoxSort.ResumeLayout(False)
        Me.GroupBoxSort.PerformLayout()
        Me.TabPageAction.ResumeLayout(False)
        Me.TabPageAction.PerformLayout()
        Me.TabControlAction.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

    Friend WithEvents LabelSetting As Label
    Friend WithEvents ButtonRegist As Button
    Friend WithEvents ButtonExit As Button
    Friend WithEvents ButtonOK As Button
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents StatusStripInfo As StatusStrip
    Friend WithEvents ToolTipHelp As ToolTip
    Friend WithEvents LabelSerialID As Label
    Friend WithEvents TrayContextMenu As ContextMenuStrip
    Friend WithEvents TabPageExpansion As TabPage
    Friend WithEvents GroupBoxDisplayMode As GroupBox
    Friend WithEvents RadioButtonModeTasktray As RadioButton
    Friend WithEvents RadioButtonModeIcon As RadioButton
    Friend WithEvents LabelOperationOption As Label
    Friend WithEvents TextBoxMenuLevel As TextBox
    Friend WithEvents TextBoxHiddenFile As TextBox
    Friend WithEvents LabelMenuLevel As Label
    Friend WithEvents CheckBoxDarkmode As CheckBox
    Friend WithEvents GroupBoxSort As GroupBox
    Friend WithEvents RadioButtonType As RadioButton
    Friend WithEvents RadioButtonDate As RadioButton
    Friend WithEvents RadioButtonName As RadioButton
    Friend WithEvents CheckBoxMultiProc As CheckBox
    Friend WithEvents LabelHiddenFile As Label
    Friend WithEvents TabPageAction As TabPage
    Friend WithEvents TextBoxFontSize As TextBox
    Friend WithEvents TextBoxStartPath As TextBox
    Friend WithEvents TextBoxShortCutKey As TextBox
    Friend WithEvents LabelFontSize As Label
    Friend WithEvents ButtonMaintenance As Button
    Friend WithEvents CheckBoxExtension As CheckBox
    Friend WithEvents CheckBoxShowAll As CheckBox
    Friend WithEvents ButtonStartPath As Button
    Friend WithEvents LabelStartPath As Label
    Friend WithEvents LabelExecutionOption As Label
    Friend WithEvents CheckBoxShortCutKeyFlg As CheckBox
    Friend WithEvents CheckBoxStartup As CheckBox
    Friend WithEvents LabelStartOption As Label
    Friend WithEvents TabControlAction As TabControl
    Friend WithEvents PanelTabTitleArea As Panel
    Friend WithEvents NotifyIconTray As NotifyIcon
    Friend WithEvents CheckBoxCacheMode As CheckBox
End Class
