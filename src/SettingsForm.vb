' Holds the settings window's layout offsets, sort and display-mode codes and references to the
' helpers and menu items it works with; Main runs the message loop on a new instance, whose
' constructor builds its controls through InitializeComponent.
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class SettingsForm
    Inherits System.Windows.Forms.Form
    Const ContentTop As Integer = 516
    Const ButtonRowTop As Integer = 516

    ''' <summary>
    ''' Sort codes 0 to 2; without As, each takes Integer type from its literal.
    ''' </summary>
    Friend Const SortByName = 0
    Friend Const SortByType = 1
    Friend Const SortByDate = 2

    Friend Const ModeIcon = 0
    Friend Const ModeTasktray = 1

    Friend Native As NativeMethods
    Friend Messages As AppHelper
    Friend App As MenuConfig
    Friend ProgramLocator As AssociatedProgramLocator
    Friend State As MenuConfig.RuntimeState
    Friend BackupSettings As MenuConfig.AppSettings
    Friend Serial As MenuConfig.AppSettings

    Dim _isLoading As Boolean
    Dim _darkBackColor As System.Drawing.Color

    Dim _mainWindow As MenuButtonForm
    Dim _optionsForm As RegistrationForm

    Friend ParamForm As ParamInputForm
    Friend ProgramMenu As System.Windows.Forms.ContextMenuStrip
    Friend RunWithParamItem As KeyAwareMenuItem
    Friend RunAsAdminItem As KeyAwareMenuItem
    Friend OpenFolderItem As KeyAwareMenuItem

    Private _components As System.ComponentModel.IContainer

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.STAThread()>
    Public Shared Sub Main()
        ' Run blocks until this form closes, so closing it ends the application.
        System.Windows.Forms.Application.Run(New SettingsForm())
    End Sub

End Class
