' Handles the form's menu-level actions: exiting, form shortcut keys, launching entries from the
' program menu, and the global hotkey that opens or closes the tray menu. Launch handlers share
' one rule for shortcuts: a .lnk target that exists is run through the .lnk itself, and a missing
' target is retried with " (x86)" removed from its path. State.PressedButtons is set by
' HandleRunMouseDown or HandleMenuKeyDown before HandleRun reads it. A right press builds a
' secondary menu whose items call RunWithParameters, RunAsAdministrator and OpenContainingFolder;
' a left press starts the target at once. WndProc uses State.IsPressed, IsBuildingMenu and
' IsBuildCancelled to decide whether a hotkey press opens, closes or cancels the tray menu.
Imports System.IO
Imports IWshRuntimeLibrary

Partial Public Class SettingsForm
    Inherits System.Windows.Forms.Form

#Region "Exit"

    ''' <summary>
    ''' Handler removal has its own Try, so a failure there cannot stop the hotkey release and form
    ''' closing that follow.
    ''' </summary>
    Private Sub ExitProgram(sender As Object, e As EventArgs) Handles ButtonExit.Click

        Try
            ' AddressOf the same method gives an equal delegate, so these calls detach the
            ' handlers attached elsewhere with the same methods.
            RemoveHandler _mainWindow.ButtonRun.MouseDown, AddressOf RunButtonMouseDown
            RemoveHandler _mainWindow.ButtonRun.MouseMove, AddressOf RunButtonMouseMove
            RemoveHandler _mainWindow.ButtonRun.MouseUp, AddressOf RunButtonMouseUp
            RemoveHandler _mainWindow.ButtonRun.KeyPress, AddressOf RunButtonKeyPress
            RemoveHandler _optionsForm.ButtonOK.Click, AddressOf SerialOkClick

        Catch ex As Exception

        End Try

        ' End sits in Finally, so the process terminates even when releasing the hotkey or closing
        ' a form throws.
        Try
            Messages.ReleaseHotKey(State.HotKeyId)
            _optionsForm.Close()
            _mainWindow.Close()
            Me.Close()
        Catch ex As Exception
        Finally
            End
        End Try

    End Sub

#End Region

#Region "Form KeyDown"

    ''' <summary>
    ''' Both branches pass Nothing for sender and args, so RestoreSettings and ApplyAndRun must not
    ''' read them.
    ''' </summary>
    Private Sub HandleKeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then
            RestoreSettings(Nothing, Nothing)
        ElseIf e.KeyCode = Keys.Return Then
            Call ApplyAndRun(Nothing, Nothing)
        End If

    End Sub

#End Region

#Region "Menu Items"

    ''' <summary>
    ''' Reads the target path from the clicked item's ToolTipText and branches on
    ''' State.PressedButtons. Right builds a secondary menu, left starts the target, and any other
    ''' value does nothing. Whatever the outcome, Finally clears State.IsPressed and closes
    ''' TrayContextMenu, and State.IsMouseDown is then set True.
    ''' </summary>
    Private Sub HandleRun(ByVal sender As Object, ByVal e As EventArgs)

        ' The cast sits outside the Try, so a sender that is not a KeyAwareMenuItem throws instead
        ' of reaching Messages.ShowMessage.
        Dim item = DirectCast(sender, KeyAwareMenuItem)

        Try

            '_____ボタンをnoramlに表示_____ボタンをnoramlに表示_________________
            If BackupSettings.ShowMode = ModeTasktray Then
                NotifyIconTray.Icon = My.Resources.Normal
            Else
                _mainWindow.ButtonRun.BackgroundImage = My.Resources.Normal.ToBitmap()
            End If

            ' The previous program menu is closed before ProgramMenu is replaced with a fresh
            ' instance.
            CloseProgramMenu()

            ProgramMenu = New ContextMenuStrip
            ' With AutoClose False the menu stays open when focus or clicks go elsewhere, so it
            ' must be closed explicitly.
            ProgramMenu.AutoClose = False

            '_____フォント_____フォント_________________________________________
            If Application.CurrentInputLanguage.Culture.TwoLetterISOLanguageName = "ja" Then
                ' The configured font size applies only while the current input language is
                ' Japanese; otherwise the menu keeps its default font.
                ProgramMenu.Font = New Font(ProgramMenu.Font.Name, BackupSettings.FontSize)
            End If

            '_____テーマカラーの設定_____
            If BackupSettings.DarkModeFlag = False Then
                ProgramMenu.BackColor = SystemColors.Control
                ProgramMenu.ForeColor = SystemColors.ControlText
                ' The light theme drops any custom renderer, while the dark theme below uses
                ' MenuRenderer.
                ProgramMenu.Renderer = Nothing
            Else
                ProgramMenu.BackColor = _darkBackColor
                ProgramMenu.ForeColor = SystemColors.HighlightText
                ProgramMenu.Renderer = New MenuRenderer
            End If

            TrayContextMenu.ShowImageMargin = True
            TrayContextMenu.ShowCheckMargin = False

            ' Each secondary item copies the image and ToolTipText of the clicked item, because
            ' the handlers read the target path from their sender's ToolTipText.
            If State.PressedButtons = MouseButtons.Right Then
                '_____開く_____開く_________________________________________________
                RunWithParamItem = New KeyAwareMenuItem
                RunWithParamItem.Image = item.Image
                RunWithParamItem.Text = App.GetMessage(1)
                RunWithParamItem.ToolTipText = item.ToolTipText

                If BackupSettings.DarkModeFlag = False Then
                    RunWithParamItem.BackColor = SystemColors.Control
                    RunWithParamItem.ForeColor = SystemColors.ControlText
                Else
                    RunWithParamItem.BackColor = _darkBackColor
                    RunWithParamItem.ForeColor = SystemColors.HighlightText
                End If

                ' RunWithParameters reads the path from ParamForm.LabelTargetExe, which is set
                ' just below, rather than from its sender.
                AddHandler RunWithParamItem.Click, AddressOf RunWithParameters
                ProgramMenu.Items.Add(RunWithParamItem)

                '_____プロパティ_____プロパティ_____________________________________
                ParamForm.LabelTargetExe.Text = item.ToolTipText

                RunAsAdminItem = New KeyAwareMenuItem
                RunAsAdminItem.Image = item.Image
                RunAsAdminItem.Text = App.GetMessage(2)
                RunAsAdminItem.ToolTipText = item.ToolTipText

                If BackupSettings.DarkModeFlag = False Then
                    RunAsAdminItem.BackColor = SystemColors.Control
                    RunAsAdminItem.ForeColor = SystemColors.ControlText
                Else
                    RunAsAdminItem.BackColor = _darkBackColor
                    RunAsAdminItem.ForeColor = SystemColors.HighlightText
                End If

                AddHandler RunAsAdminItem.Click, AddressOf RunAsAdministrator
                ProgramMenu.Items.Add(RunAsAdminItem)

                '_____ショートカットの先のフォルダを開く___________________________
                If LCase(System.IO.Path.GetExtension(item.ToolTipText)) = ".lnk" Then
                    ' The folder item is offered only for .lnk paths, because OpenContainingFolder
                    ' always reads the path as a shortcut. LCase makes ".LNK" match too.
                    OpenFolderItem = New KeyAwareMenuItem
                    OpenFolderItem.Image = item.Image
                    OpenFolderItem.Text = App.GetMessage(3)
                    OpenFolderItem.ToolTipText = item.ToolTipText
                    If BackupSettings.DarkModeFlag = False Then
                        OpenFolderItem.BackColor = SystemColors.Control
                        OpenFolderItem.ForeColor = SystemColors.ControlText
                    Else
                        OpenFolderItem.BackColor = _darkBackColor
                        OpenFolderItem.ForeColor = SystemColors.HighlightText
                    End If

                    AddHandler OpenFolderItem.Click, AddressOf OpenContainingFolder
                    ProgramMenu.Items.Add(OpenFolderItem)
                End If

                ' MousePosition is in screen coordinates, so the menu appears at the cursor.
                ProgramMenu.Show(MousePosition)
                ProgramMenu.Focus()
                ' Items(0) always exists here, because RunWithParamItem is added first in this branch.
                ProgramMenu.Items(0).Select()
                ' These colors are set on the menu itself after it is shown; each item keeps the
                ' colors assigned to it above.
                ProgramMenu.BackColor = SystemColors.Control
                ProgramMenu.ForeColor = SystemColors.ControlText

            ElseIf State.PressedButtons = MouseButtons.Left Then
                ' Example: for a target "C:\Program Files (x86)\App\a.exe" that is missing,
                ' "C:\Program Files\App\a.exe" is tried. If that file exists it is run directly.
                ' If only a directory exists there, the .lnk itself runs. If neither exists,
                ' FileNotFoundException reaches the Catch. An empty target also runs the .lnk.
                If LCase(System.IO.Path.GetExtension(item.ToolTipText)) = ".lnk" Then
                    Dim wshell As New WshShell

                    Dim shortcut As IWshShortcut
                    Dim RunPath = ""
                    Dim pathWithoutX86 = ""

                    ' WshShell.CreateShortcut loads an existing shortcut file; nothing is written
                    ' unless Save is called.
                    shortcut = wshell.CreateShortcut(item.ToolTipText)
                    If String.IsNullOrEmpty(shortcut.TargetPath) Then
                        RunPath = item.ToolTipText
                    Else
                        If File.Exists(shortcut.TargetPath) Then
                            RunPath = item.ToolTipText
                        Else
                            pathWithoutX86 = Replace(shortcut.TargetPath, " (x86)", "")
                            If File.Exists(pathWithoutX86) = False Then
                                If Directory.Exists(pathWithoutX86) Then
                                    RunPath = item.ToolTipText
                                Else
                                    Throw New FileNotFoundException
                                End If
                            Else
                                RunPath = pathWithoutX86
                            End If
                        End If
                    End If

                    Process.Start(RunPath)
                Else
                    ' The path may name a file or a folder; only when neither exists is an
                    ' exception raised.
                    If File.Exists(item.ToolTipText) = False Then
                        If Directory.Exists(item.ToolTipText) = False Then
                            Throw New FileNotFoundException
                        End If
                    End If
                    Process.Start(item.ToolTipText)
                End If
            End If

        Catch ex As Exception

            ' Errors, including the FileNotFoundException raised above, are shown with the error
            ' icon. Finally then resets IsPressed and closes the tray menu whether the launch
            ' succeeded or not.
            Messages.ShowMessage(ex.Message, MessageBoxIcon.Error)

        Finally
            State.IsPressed = False
            TrayContextMenu.Close()
        End Try

        '_____Menuクリック有_____
        State.IsMouseDown = True

    End Sub

    ''' <summary>
    ''' Records which button went down so that HandleRun, which runs afterwards on the click, can
    ''' branch on it. Other buttons leave the previous value in place.
    ''' </summary>
    Private Sub HandleRunMouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs)
        ' キーを離した状態にする
        Call CloseProgramMenu()

        ' ボタンの種類により
        If e.Button = MouseButtons.Right Then
            State.PressedButtons = MouseButtons.Right
        ElseIf e.Button = MouseButtons.Left Then
            State.PressedButtons = MouseButtons.Left
        End If
    End Sub

    ''' <summary>
    ''' Shows ParamForm modally for the path placed in LabelTargetExe by HandleRun, then starts that
    ''' target with the text of TextBoxParam as its arguments. Cancelling the dialog does nothing.
    ''' </summary>
    Private Sub RunWithParameters(sender As Object, e As EventArgs)


        ' キーを離した状態にする
        Call CloseProgramMenu()

        ' TopMost is set before ShowDialog so the dialog opens above the other windows.
        ParamForm.TopMost = True

        ' 開く
        If ParamForm.ShowDialog(Me) = DialogResult.OK Then
            ' 実行中のアプリケーションを起動するパスに変換します
            Dim launchPath As String
            ' Path resolution follows the same shortcut and " (x86)" rules as HandleRun, but
            ' failures here show a warning icon instead.
            Try
                '_____ショートカットの場合_____
                If LCase(System.IO.Path.GetExtension(ParamForm.LabelTargetExe.Text)) = ".lnk" Then
                    ' ショートカットを起動する
                    Dim wshell As New WshShell
                    Dim shortcut As IWshShortcut
                    Dim RunPath = ""
                    Dim pathWithoutX86 = ""

                    shortcut = wshell.CreateShortcut(ParamForm.LabelTargetExe.Text)
                    RunPath = shortcut.TargetPath

                    If String.IsNullOrEmpty(RunPath) Then
                        ' 空白の場合はショートカットのパス
                        launchPath = ParamForm.LabelTargetExe.Text
                    Else
                        If File.Exists(RunPath) Then
                            ' 存在する場合はショートカットのパス
                            launchPath = ParamForm.LabelTargetExe.Text
                        Else
                            ' 存在しない場合は (x86) を取り除く
                            pathWithoutX86 = Replace(RunPath, " (x86)", "")
                            If File.Exists(pathWithoutX86) = False Then
                                If Directory.Exists(pathWithoutX86) Then
                                    launchPath = ParamForm.LabelTargetExe.Text
                                Else
                                    Throw New FileNotFoundException
                                End If
                            Else
                                launchPath = pathWithoutX86
                            End If
                        End If
                    End If
                Else
                    '_____ショートカット以外_____
                    launchPath = ParamForm.LabelTargetExe.Text
                    If File.Exists(launchPath) = False Then
                        If Directory.Exists(launchPath) = False Then
                            Throw New FileNotFoundException
                        End If
                    End If
                End If

                ' The parameter text is passed unchanged as one argument string, so any paths
                ' containing spaces must be quoted by the user.
                Process.Start(launchPath, ParamForm.TextBoxParam.Text)
            Catch ex As Exception
                Messages.ShowMessage(ex.Message, MessageBoxIcon.Warning)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Resolves the target like HandleRun, then starts it through the shell with the elevation
    ''' verb. Executable types are started directly; anything else is opened by its associated
    ''' program, with the path passed as a quoted argument.
    ''' </summary>
    Private Sub RunAsAdministrator(sender As Object, e As EventArgs)

        Dim psi As New ProcessStartInfo
        ' The sender must be a ToolStripMenuItem or derived type, and this cast sits outside the
        ' Try.
        Dim item = DirectCast(sender, ToolStripMenuItem)
        Dim targetPath As String
        Dim tailLength = 0
        Dim isExecutable = False

        Try
            '_____ボタンをnoramlに表示_____ボタンをnoramlに表示______________
            Call CloseProgramMenu()

            '_____実行中のアプリケーションを起動するパスに変換_____
            If LCase(System.IO.Path.GetExtension(item.ToolTipText)) = ".lnk" Then
                ' ショートカットを起動する
                Dim wshell As New WshShell
                Dim shortcut As IWshShortcut
                Dim RunPath = ""
                Dim pathWithoutX86 = ""

                shortcut = wshell.CreateShortcut(item.ToolTipText)
                RunPath = shortcut.TargetPath

                If String.IsNullOrEmpty(RunPath) Then
                    targetPath = item.ToolTipText
                Else
                    If File.Exists(RunPath) Then
                        targetPath = item.ToolTipText
                    Else
                        pathWithoutX86 = Replace(RunPath, " (x86)", "")
                        If File.Exists(pathWithoutX86) = False Then
                            If Directory.Exists(pathWithoutX86) Then
                                targetPath = item.ToolTipText
                            Else
                                Throw New FileNotFoundException
                            End If
                        Else
                            targetPath = pathWithoutX86
                        End If
                    End If
                End If
            Else
                targetPath = item.ToolTipText
                If File.Exists(targetPath) = False Then
                    If Directory.Exists(targetPath) = False Then
                        Throw New FileNotFoundException
                    End If
                End If
            End If

            ' ErrorDialog works only with UseShellExecute True. With it set, a start failure shows
            ' the shell's error dialog owned by this form.
            psi.ErrorDialog = True
            psi.ErrorDialogParentHandle = Me.Handle

            ' 管理者権限で実行
            psi.UseShellExecute = True
            ' The "runas" verb asks the shell to start the process elevated, which brings up the
            ' UAC prompt.
            psi.Verb = "runas"

            '_____拡張子chk_____
            tailLength = (targetPath.Length - targetPath.LastIndexOf(".exe", StringComparison.OrdinalIgnoreCase))
            ' The extension test works as Length minus LastIndexOf. For "C:\a\b.exe" that is 10 -
            ' 6 = 4, so a result of exactly 4 means the path ends in that extension, in any case.
            If tailLength = 4 Then isExecutable = True
            ' Each listed extension gets the same test, and any match sets isExecutable. ".lnk" is
            ' included, so a shortcut kept as the launch path is started directly.
            tailLength = (targetPath.Length - targetPath.LastIndexOf(".com", StringComparison.OrdinalIgnoreCase))
            If tailLength = 4 Then isExecutable = True
            tailLength = (targetPath.Length - targetPath.LastIndexOf(".msi", StringComparison.OrdinalIgnoreCase))
            If tailLength = 4 Then isExecutable = True
            tailLength = (targetPath.Length - targetPath.LastIndexOf(".lnk", StringComparison.OrdinalIgnoreCase))
            If tailLength = 4 Then isExecutable = True
            tailLength = (targetPath.Length - targetPath.LastIndexOf(".scr", StringComparison.OrdinalIgnoreCase))
            If tailLength = 4 Then isExecutable = True
            tailLength = (targetPath.Length - targetPath.LastIndexOf(".url", StringComparison.OrdinalIgnoreCase))
            If tailLength = 4 Then isExecutable = True
            tailLength = (targetPath.Length - targetPath.LastIndexOf(".msc", StringComparison.OrdinalIgnoreCase))
            If tailLength = 4 Then isExecutable = True
            tailLength = (targetPath.Length - targetPath.LastIndexOf(".cpl", StringComparison.OrdinalIgnoreCase))
            If tailLength = 4 Then isExecutable = True

            '_____拡張子以外_____
            If isExecutable = False Then
                ' Example: "C:\docs\a.txt" gives FileName set to the program ProgramLocator
                ' returns and Arguments set to "\"C:\docs\a.txt\"". Elevation then applies to that
                ' program, and the quotes keep a path with spaces as one argument.
                psi.FileName = ProgramLocator.GetAssociatedProgramPath(targetPath)
                '_____ファイル・フォルダを引数に指定_____
                psi.Arguments = """" & targetPath & """"
            Else
                psi.FileName = targetPath
            End If

            Process.Start(psi)

        Catch ex As Exception
            Messages.ShowMessage(ex.Message, MessageBoxIcon.Warning)

        End Try

    End Sub

    ''' <summary>
    ''' Opens the folder of a shortcut's target. Unlike the launch handlers, it uses the resolved
    ''' target path rather than the .lnk when the target exists. An empty target opens the folder
    ''' that holds the .lnk. Example: a missing "C:\Program Files (x86)\App\a.exe" whose stripped
    ''' form exists opens "C:\Program Files\App". If the stripped path is a folder, its parent
    ''' folder is opened.
    ''' </summary>
    Private Sub OpenContainingFolder(sender As Object, e As EventArgs)

        Dim item = DirectCast(sender, ToolStripMenuItem)
        Try

            '_____ボタンをnoramlに表示_____ボタンをnoramlに表示________________
            Call CloseProgramMenu()
            Dim RunPath As String

            Dim wshell As New WshShell
            Dim shortcut As IWshShortcut = wshell.CreateShortcut(item.ToolTipText)
            Dim TargetPath As String = shortcut.TargetPath

            If String.IsNullOrEmpty(TargetPath) Then
                RunPath = item.ToolTipText
            Else
                If File.Exists(TargetPath) Then
                    ' 存在する場合はそのまま
                    RunPath = TargetPath
                Else
                    ' 存在しない場合は (x86) を取り除く
                    RunPath = Replace(TargetPath, " (x86)", "")
                    If File.Exists(RunPath) = False Then
                        If Directory.Exists(RunPath) = False Then
                            Throw New FileNotFoundException
                        End If
                    End If
                End If
            End If

            ' ファイルを取り除く
            RunPath = Path.GetDirectoryName(RunPath)
            ' GetDirectoryName returns Nothing for a root path, and Directory.Exists(Nothing) is
            ' False, so that case also ends in DirectoryNotFoundException.
            If Directory.Exists(RunPath) Then
                Process.Start(RunPath)
            Else
                Throw New DirectoryNotFoundException
            End If

        Catch ex As Exception
            Messages.ShowMessage(ex.Message, MessageBoxIcon.Warning)
        End Try

    End Sub

#End Region

#Region "IDhot key"

    ''' <summary>
    ''' Every message, including the hotkey, still reaches MyBase.WndProc through Finally, and
    ''' exceptions are swallowed. A hotkey press cancels a menu that is being built, opens the tray
    ''' menu when none is open, or closes it when one is.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)

        Dim hwnd As IntPtr
        Try
            ' &H312 is WM_HOTKEY. WParam carries the hotkey id, which must match State.HotKeyId,
            ' the id that ExitProgram releases.
            If m.Msg = &H312 And m.WParam.ToInt64 = State.HotKeyId Then
                Call CloseProgramMenu()

                ' LastButtons reads as Left while the hotkey is handled and returns to None at the
                ' end.
                State.LastButtons = MouseButtons.Left
                State.AnchorPoint = _mainWindow.Location

                ' While IsBuildingMenu is True the menu is mid-opening, so a hotkey arriving then
                ' closes the menu instead of opening it again.
                If State.IsBuildingMenu = True Then
                    ''_____ボタンをnoramlに戻す_____ボタンをnoramlに戻す______________
                    If BackupSettings.ShowMode = ModeTasktray Then
                        NotifyIconTray.Icon = My.Resources.Normal
                    Else
                        _mainWindow.ButtonRun.BackgroundImage = My.Resources.Normal.ToBitmap()
                    End If
                    ' The cancel flag is raised and the tray menu closed; IsPressed is left as it
                    ' is.
                    State.IsBuildCancelled = True
                    ' 閉じる
                    TrayContextMenu.Close()
                Else
                    If State.IsPressed = False Then
                        ''_____ボタンをwaitに戻す_____ボタンをwaitに戻す______________
                        If BackupSettings.ShowMode = ModeTasktray Then
                            NotifyIconTray.Icon = My.Resources.Run
                        Else
                            _mainWindow.ButtonRun.BackgroundImage = My.Resources.Run.ToBitmap()
                        End If
                        ' Opening path: the icon shows Run while the menu is built and Wait once
                        ' it is up. IsPressed becomes True, so the next hotkey press takes the
                        ' closing branch.
                        State.IsBuildCancelled = False

                        State.IsPressed = True

                        State.IsBuildingMenu = True
                        ' 表示
                        Me.Activate()

                        NativeMethods.CloseMenuWindow(hwnd)

                        ' In cache mode before loading, the menu is shown straight away at the
                        ' cursor; otherwise App.ResetMenu is called. ParamForm is sized to a third
                        ' of the width and a fifth of the height of the cursor's screen, so
                        ' 1920x1080 gives 640x216.
                        If BackupSettings.CacheModeFlag = True And State.IsLoaded = False Then
                            State.IsMouseDown = False
                            State.PressedButtons = MouseButtons.None
                            '_____リサイズ_____
                            ParamForm.Size = New Size(CInt(Screen.FromPoint(MousePosition).Bounds.Width / 3), CInt(Screen.FromPoint(MousePosition).Bounds.Height / 5))
                            TrayContextMenu.Show(MousePosition)
                        Else
                            App.ResetMenu()
                        End If

                        '_____フォーカスをmenuにsetfocus_____フォーカスをmenuにsetfocus____
                        TrayContextMenu.Focus()
                        ' The tray menu must hold at least one item here.
                        TrayContextMenu.Items(0).Select()
                        TrayContextMenu.BackColor = SystemColors.Control
                        TrayContextMenu.ForeColor = SystemColors.ControlText

                        ' Clearing IsBuildingMenu means later hotkey presses no longer take the
                        ' cancel branch.
                        State.IsBuildingMenu = False
                        If BackupSettings.ShowMode = ModeTasktray Then
                            NotifyIconTray.Icon = My.Resources.Wait
                        Else
                            _mainWindow.ButtonRun.BackgroundImage = My.Resources.Wait.ToBitmap()
                        End If
                    Else
                        ' 閉じる
                        TrayContextMenu.Close()
                        State.IsPressed = False
                        ''_____ボタンののアイコンを元に戻す_____
                        If BackupSettings.ShowMode = ModeTasktray Then
                            NotifyIconTray.Icon = My.Resources.Normal
                        Else
                            _mainWindow.ButtonRun.BackgroundImage = My.Resources.Normal.ToBitmap()
                        End If
                    End If
                End If

                State.LastButtons = MouseButtons.None
            End If
        Catch ex As Exception
        Finally
            MyBase.WndProc(m)
        End Try

    End Sub

#End Region

#Region "Menu Event"

    ''' <summary>
    ''' Focus goes to the tray menu as it opens, so its items receive key presses; errors are
    ''' ignored.
    ''' </summary>
    Private Sub HandleMenuOpening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TrayContextMenu.Opening
        Try
            ' キーのフォーカスをセット
            TrayContextMenu.Focus()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when the sender is a selected KeyAwareMenuItem. It maps keyboard keys onto the
    ''' mouse behaviour of HandleRun: the Apps key or Shift+F10 act as a right press, and Enter acts
    ''' as a left press. KeyData includes modifiers, so Enter with a modifier held matches nothing.
    ''' </summary>
    Private Sub HandleMenuKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            Dim menuIndex As Integer = 0
            Dim menuItem As KeyAwareMenuItem = TryCast(sender, KeyAwareMenuItem)
            If Not IsNothing(menuItem) AndAlso menuItem.Selected Then
                menuIndex = cmGetIndexOfMenu(menuItem)

                Select Case e.KeyData
                    Case Keys.Apps, Keys.Shift Or Keys.F10
                        '_____MenuのhwndとPIDの取得_____
                        Dim hwnd As IntPtr
                        Dim getPID As Integer
                        Dim CheckProcess As System.Diagnostics.Process
                        ' The menu window handle and its process id come from GetMenuProcessId.
                        ' The window is closed only when that process's name equals this
                        ' application's product name.
                        NativeMethods.GetMenuProcessId(hwnd, getPID)
                        CheckProcess = System.Diagnostics.Process.GetProcessById(getPID)

                        If CheckProcess.ProcessName.Equals(Application.ProductName) Then
                            NativeMethods.CloseMenuWindow(hwnd)
                        End If

                        State.PressedButtons = MouseButtons.Right
                        ' The sender is a KeyAwareMenuItem here, so the cast inside HandleRun
                        ' succeeds.
                        HandleRun(sender, Nothing)

                    Case Keys.Enter
                        State.PressedButtons = MouseButtons.Left
                        HandleRun(sender, Nothing)

                End Select

            End If

        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
