Partial Class SettingsForm
    Inherits System.Windows.Forms.Form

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
    Friend WithEvents Label1 As Label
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
