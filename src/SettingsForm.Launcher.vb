' Runs a floating launcher button and a tray context menu built from a settings file, and keeps
' this settings window hidden until the button is right-clicked. FormLoad creates the helpers,
' wires the button's mouse and key handlers, loads settings into BackupSettings and Serial, checks
' for a second copy, and does one initial menu build. After that, a left click or the Space key
' toggles the menu through the shared State flags IsPressed, IsBuildingMenu and IsBuildCancelled.
' A drag moves the button, and only a release within a small tolerance of the press point counts
' as a click.
Partial Public Class SettingsForm
    Inherits Form

    '******************************************************************
    Private Sub FormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' This map is filled by TryReadSettings and is handed to LoadSettings only when that read
        ' returns True.
        Dim settingsMap As New Dictionary(Of String, String)()
        Try

            ' Messages and App are created first because every later step, the error message in
            ' Catch included, calls through them.
            Messages = New AppHelper(Me)
            App = New MenuConfig(Me)

            ProgramLocator = New AssociatedProgramLocator

            ' Both settings objects get defaults before the file is read, so when the read fails
            ' below, they keep these defaults.
            App.ApplyDefaultSettings(BackupSettings)

            App.ApplyDefaultSettings(Serial)
            App.InitRuntimeState(State)

            ' App keeps these delegates to call back into this form's RebuildMenu, cmEncodeItem
            ' and cmValidateSerialNum.
            App.ResetHandler = New InputHook(AddressOf RebuildMenu)
            App.ShowHandler = New CallbackHandler(AddressOf cmEncodeItem)
            App.RefreshHandler = New NotifyHandler(AddressOf cmValidateSerialNum)

            ' _isLoading stays True for the rest of loading and is cleared in Finally, even when
            ' an exception ends loading early.
            _isLoading = True

            _darkBackColor = Color.FromArgb(49, 38, 59)

            ' The title is the product name and version joined by " Ver", with no space before the
            ' version.
            Text = Application.ProductName + " Ver" + Application.ProductVersion

            ShowHelp()
            Icon = My.Resources.Wait

            '初期値の設定
            LabelFontSize.Location = New Point(LabelFontSizeX, LabelFontSizeY)
            TextBoxFontSize.Location = New Point(BufferCapacity, TextBoxFontSizeY)

            ButtonOK.Location = New Point(ButtonOkX, ButtonRowTop)
            ButtonCancel.Location = New Point(ButtonCancelX, ButtonRowTop)

            Size = New Size(FormWidth, FormHeight)

            ' KeyPreview lets this form receive key events before the focused control does.
            KeyPreview = True

            'ランチャーの設定
            DetectDpiScale()

            ' The button window shows the Normal image when idle, Run while a menu is being built,
            ' and Wait while the menu is open.
            _mainWindow = New MenuButtonForm()

            _mainWindow.Icon = My.Resources.Normal

            _mainWindow.ButtonRun.BackgroundImage = My.Resources.Normal.ToBitmap()

            NotifyIconTray.Icon = My.Resources.Normal

            _mainWindow.ApplyScale(State.Scale)

            ' Press records the anchor or opens settings, move drags, release decides between a
            ' click and a drag, and Space is the keyboard click.
            AddHandler _mainWindow.ButtonRun.MouseDown, AddressOf RunButtonMouseDown

            AddHandler _mainWindow.ButtonRun.MouseMove, AddressOf RunButtonMouseMove

            'ドラッグアンドドロップ用
            AddHandler _mainWindow.ButtonRun.MouseUp, AddressOf RunButtonMouseUp

            AddHandler _mainWindow.ButtonRun.KeyPress, AddressOf RunButtonKeyPress

            _mainWindow.Show()

            TabControlAction.DrawMode = TabDrawMode.OwnerDrawFixed

            'serial
            _optionsForm = New RegistrationForm

            ' The registration form's OK goes to SerialOkClick. Like ParamForm, the form is
            ' created hidden and shown only on demand.
            AddHandler _optionsForm.ButtonOK.Click, AddressOf SerialOkClick

            _optionsForm.Visible = False

            'Wait
            ParamForm = New ParamInputForm

            ParamForm.Icon = My.Resources.Wait

            ParamForm.Visible = False

            TrayContextMenu.AutoSize = True

            ' With AutoClose off, the menu does not close by itself, so every path that ends a
            ' menu calls Close explicitly.
            TrayContextMenu.AutoClose = False

            ' This font size is read from BackupSettings before the file is loaded, so it is the
            ' default value, not the saved one.
            If Application.CurrentInputLanguage.Culture.TwoLetterISOLanguageName = "ja" Then

                TrayContextMenu.Font = New Font(TrayContextMenu.Font.Name, BackupSettings.FontSize)

            End If

            '重要、頻繁に使う設定ファイルの値をいれておく
            If Not Messages.TryReadSettings(State.SettingsFilePath, settingsMap, True) Then
                ' A failed read shows message 301 but does not stop loading, and BackupSettings
                ' keeps its defaults.
                Messages.ShowMessage(App.GetMessage(301), MessageBoxIcon.Exclamation)
            Else
                App.CopySettings(App.LoadSettings(settingsMap), BackupSettings)
            End If

            ' Serial gets a copy of BackupSettings whether or not the file was read.
            App.CopySettings(BackupSettings, Serial)

            ' The single-copy check must come after the settings load because MultiProcFlag comes
            ' from the file.
            If Not BackupSettings.MultiProcFlag Then
                ' The count includes this process, so more than one means another process with the
                ' same name is already running.
                If Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName).Length > 1 Then
                    Messages.ShowMessage("二重起動できません。", MessageBoxIcon.Hand)
                    ' End terminates the process at once, so the Return after it is never reached.
                    Close()
                    End
                    Return
                End If
            End If

            ApplySettings(BackupSettings, False)

            ' Tab order follows the controls' layout from 1 to 21, and the registration form has
            ' its own order from 1 to 4.
            CheckBoxStartup.TabIndex = 1
            CheckBoxShortCutKeyFlg.TabIndex = 2
            TextBoxShortCutKey.TabIndex = 3
            TextBoxStartPath.TabIndex = 4
            ButtonStartPath.TabIndex = 5
            ButtonMaintenance.TabIndex = 6
            CheckBoxDarkmode.TabIndex = 7
            CheckBoxShowAll.TabIndex = 8
            CheckBoxExtension.TabIndex = 9
            CheckBoxMultiProc.TabIndex = 10
            TextBoxFontSize.TabIndex = 11
            GroupBoxSort.TabIndex = 12
            RadioButtonName.TabIndex = 13
            RadioButtonType.TabIndex = 14
            RadioButtonDate.TabIndex = 15
            TextBoxMenuLevel.TabIndex = 16
            TextBoxHiddenFile.TabIndex = 17
            ButtonOK.TabIndex = 18
            ButtonCancel.TabIndex = 19
            ButtonRegist.TabIndex = 20
            ButtonExit.TabIndex = 21

            _optionsForm.TextBoxSerial.TabIndex = 1
            _optionsForm.ButtonOK.TabIndex = 2
            _optionsForm.ButtonCancel.TabIndex = 3
            _optionsForm.LinkLabelRegistURL.TabIndex = 4

            App.InvokeRefresh()

            ' The initial build sets the same flags as a click but clears IsPressed and closes the
            ' menu afterwards, so startup leaves no menu open and the next click builds again.
            _mainWindow.ButtonRun.BackgroundImage = My.Resources.Run.ToBitmap()

            NotifyIconTray.Icon = My.Resources.Run

            '**************************************
            State.IsBuildCancelled = False

            State.IsPressed = True

            State.IsBuildingMenu = True

            ' IsBuildingMenu is True during ResetMenu, so a click meanwhile takes the cancel
            ' branch in RunButtonMouseUp.
            App.ResetMenu()

            State.IsBuildingMenu = False

            State.IsPressed = False

            TrayContextMenu.Close()

            _mainWindow.ButtonRun.BackgroundImage = My.Resources.Normal.ToBitmap()

            NotifyIconTray.Icon = My.Resources.Normal

        Catch ex As Exception
            ' Any failure during loading is shown and then ends the program through ExitProgram.
            Messages.ShowMessage(ex.Message, MessageBoxIcon.Hand)
            ExitProgram(sender, e)
        Finally
            _isLoading = False
        End Try

    End Sub

    '******************************************************************
    Private Sub RunButtonMouseDown(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Control.MouseButtons reads the live button state, because the handler's EventArgs
            ' carries no button.
            If Control.MouseButtons = MouseButtons.Left Then
                ' Only a left press sets LastButtons, and RunButtonMouseUp opens the menu only
                ' when it is Left.
                State.LastButtons = MouseButtons.Left

                ' The anchor is the window position before any drag and is compared with the
                ' position after release.
                State.AnchorPoint.X = _mainWindow.Location.X
                State.AnchorPoint.Y = _mainWindow.Location.Y
            ElseIf Control.MouseButtons = MouseButtons.Right Then
                ' The hotkey is released while settings are shown, and the window is filled from
                ' BackupSettings before it appears.
                Messages.ReleaseHotKey(State.HotKeyId)

                ShowSettings(BackupSettings)

                ' IsActive must be set before Show, because the Activated handler sets
                ' Visible from it.
                State.IsActive = True
                Me.TopMost = True
                TextBoxShortCutKey.Text = BackupSettings.ShortCutKey
                Show()

            End If

        Catch ex As Exception
            Messages.ShowMessage(ex.Message, MessageBoxIcon.Hand)
        End Try

    End Sub

    '******************************************************************
    Private Sub RunButtonMouseMove(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If Control.MouseButtons = MouseButtons.Left Then
                ' This centres the window on the cursor. For example, a 64-pixel-wide window sits
                ' 32 pixels left of the cursor.
                _mainWindow.Location = New Point(Control.MousePosition.X - CInt(_mainWindow.Width / 2), Control.MousePosition.Y - CInt(_mainWindow.Height / 2))
            End If

        Catch ex As Exception
            Messages.ShowMessage(ex.Message, MessageBoxIcon.Hand)
        End Try

    End Sub

    '******************************************************************
    Private Sub RunButtonMouseUp(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' The settings window is recentred on the launcher's screen at every release.
            FormShowPosition()

            Dim sc As Screen = Screen.FromControl(Me)

            ' The tolerance is 1.5% of the screen's shorter side. On a 1920x1080 screen that is
            ' CInt(1080*0.015) = CInt(16.2) = 16 pixels on both axes.
            If sc.Bounds.Height < sc.Bounds.Width Then
                State.DragTolerance.X = CInt(sc.Bounds.Height * 0.015)
                State.DragTolerance.Y = CInt(sc.Bounds.Height * 0.015)
            Else
                State.DragTolerance.X = CInt(sc.Bounds.Width * 0.015)
                State.DragTolerance.Y = CInt(sc.Bounds.Width * 0.015)
            End If

            ' And evaluates both sides. A move within tolerance on both axes counts as a click,
            ' and the window snaps back to the anchor.
            If Math.Abs(_mainWindow.Location.X - State.AnchorPoint.X) <= State.DragTolerance.X And _
                Math.Abs(_mainWindow.Location.Y - State.AnchorPoint.Y) <= State.DragTolerance.Y Then

                _mainWindow.Location = New Point(State.AnchorPoint.X, State.AnchorPoint.Y)

                If State.LastButtons = MouseButtons.Left Then

                    ' A press while the menu is still being built only raises IsBuildCancelled and
                    ' closes the menu; it never starts a second build.
                    If State.IsBuildingMenu Then
                        _mainWindow.ButtonRun.BackgroundImage = My.Resources.Normal.ToBitmap()

                        State.IsBuildCancelled = True

                        TrayContextMenu.Close()

                    Else
                        ' IsPressed makes the button a toggle: the first click builds and shows the
                        ' menu, the next one closes it.
                        If Not State.IsPressed Then
                            _mainWindow.ButtonRun.BackgroundImage = My.Resources.Run.ToBitmap()

                            State.IsBuildCancelled = False

                            State.IsPressed = True

                            State.IsBuildingMenu = True

                            ' In cache mode, before anything is loaded, the menu is shown at the
                            ' cursor without ResetMenu. Otherwise, ResetMenu builds it.
                            If BackupSettings.CacheModeFlag And Not State.IsLoaded Then

                                State.IsMouseDown = False

                                State.PressedButtons = MouseButtons.None

                                ' ParamForm gets a third of the width and a fifth of the height of
                                ' the cursor's screen. A 1920x1080 screen gives 640x216.
                                ParamForm.Size = New Size(CInt(Screen.FromPoint(Control.MousePosition).Bounds.Width / 3), CInt(Screen.FromPoint(Control.MousePosition).Bounds.Height / 5))

                                TrayContextMenu.Show(Control.MousePosition)

                            Else
                                App.ResetMenu()
                            End If
                            ' The menu colours are reset to system colours after every build.
                            TrayContextMenu.BackColor = SystemColors.Control
                            TrayContextMenu.ForeColor = SystemColors.ControlText

                            State.IsBuildingMenu = False

                            _mainWindow.ButtonRun.BackgroundImage = My.Resources.Wait.ToBitmap()

                        Else  '実行中にもう一度クリックされた

                            TrayContextMenu.Close()

                            State.IsPressed = False

                            _mainWindow.ButtonRun.BackgroundImage = My.Resources.Normal.ToBitmap()

                        End If
                    End If

                End If

            Else

                ' This branch handles a drag. The release point becomes the new anchor and is also
                ' stored in Serial.IconPointX and IconPointY.
                State.AnchorPoint.X = Control.MousePosition.X

                State.AnchorPoint.Y = Control.MousePosition.Y

                Serial.IconPointX = Control.MousePosition.X
                Serial.IconPointY = Control.MousePosition.Y

            End If

        Catch ex As Exception
            Messages.ShowMessage(ex.Message, MessageBoxIcon.Hand)
        Finally
            ' LastButtons is cleared on every exit, so a later release without a fresh left
            ' press cannot open the menu.
            State.LastButtons = MouseButtons.None
            ' The refresh redraws the button with whichever image was just set.
            _mainWindow.Refresh()
        End Try

    End Sub

    Private Sub RunButtonKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Try
            ' Space(1) returns a one-character string, which is compared with the pressed
            ' character.
            If e.KeyChar = Space(1) Then
                FormShowPosition()
                ' The keyboard has no drag, so the anchor simply becomes the current location, and
                ' the click branches below run without a tolerance or LastButtons check.
                State.AnchorPoint = _mainWindow.Location
                If State.IsBuildingMenu Then
                    _mainWindow.ButtonRun.BackgroundImage = My.Resources.Normal.ToBitmap()

                    State.IsBuildCancelled = True

                    TrayContextMenu.Close()

                Else
                    If Not State.IsPressed Then
                        _mainWindow.ButtonRun.BackgroundImage = My.Resources.Run.ToBitmap()

                        State.IsBuildCancelled = False

                        State.IsPressed = True

                        State.IsBuildingMenu = True

                        If BackupSettings.CacheModeFlag And Not State.IsLoaded Then

                            State.IsMouseDown = False

                            State.PressedButtons = MouseButtons.None

                            ParamForm.Size = New Size(CInt(Screen.FromPoint(Control.MousePosition).Bounds.Width / 3), CInt(Screen.FromPoint(Control.MousePosition).Bounds.Height / 5))

                            TrayContextMenu.Show(Control.MousePosition)

                        Else
                            App.ResetMenu()
                        End If

                        ' Focus and a selected first item allow keyboard navigation; an empty menu
                        ' has no item to select.
                        TrayContextMenu.Focus()

                        If TrayContextMenu.Items.Count > 0 Then TrayContextMenu.Items(0).Select()

                        TrayContextMenu.BackColor = SystemColors.Control
                        TrayContextMenu.ForeColor = SystemColors.ControlText

                        State.IsBuildingMenu = False

                        _mainWindow.ButtonRun.BackgroundImage = My.Resources.Wait.ToBitmap()

                    Else  '実行中にもう一度クリックされた

                        TrayContextMenu.Close()

                        State.IsPressed = False

                        _mainWindow.ButtonRun.BackgroundImage = My.Resources.Normal.ToBitmap()

                    End If
                End If
            End If

        Catch ex As Exception
            Messages.ShowMessage(ex.Message, MessageBoxIcon.Hand)
        Finally
            ' LastButtons is cleared here as in RunButtonMouseUp.
            State.LastButtons = MouseButtons.None
            _mainWindow.Refresh()
        End Try

    End Sub

    '******************************************************************
    Private Sub FormShowPosition()
        ' The settings window moves to the centre of the working area of the launcher's screen.
        Dim area As Rectangle = Screen.FromControl(_mainWindow).WorkingArea
        ' Integer division centres the window. With a working area 1920 wide and a form 400 wide,
        ' the left edge is area.Left + 760.
        Location = New Point(area.Left + (area.Width - Width) \ 2, area.Top + (area.Height - Height) \ 2)
    End Sub

    Private Sub SerialOkClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' The entered text is stored in State.InputBuffer before InvokeShow runs.
        State.InputBuffer = _optionsForm.TextBoxSerial.Text

        If Not String.IsNullOrEmpty(State.InputBuffer) Then

            App.InvokeShow()

            ' Refresh runs only when both SerialId and SerialPs are non-empty, and And evaluates
            ' both tests.
            If Not String.IsNullOrEmpty(Serial.SerialId) And Not String.IsNullOrEmpty(Serial.SerialPs) Then
                App.InvokeRefresh()
            End If
            ' The 777 message appears only when Buffer is exactly seven bytes long.
            If State.Buffer.Length = 7 Then
                Messages.ShowMessage(App.GetMessage(777), MessageBoxIcon.Information)

            End If
        Else
            ' Empty input shows message 302. The registration form is hidden in either case.
            Messages.ShowMessage(App.GetMessage(302), MessageBoxIcon.Exclamation)

        End If

        _optionsForm.Visible = False

    End Sub

    '******************************************************************
    Private Sub RestoreWindow(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated

        ' On each activation visibility follows IsActive, and TopMost, set to bring the
        ' window forward, is dropped again.
        Visible = State.IsActive

        If TopMost Then
            TopMost = False
        End If

    End Sub

    Private Sub StartPathKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxStartPath.KeyDown

        ' Ctrl+A selects the whole start path.
        If e.KeyCode = Keys.A And e.Control = True Then
            TextBoxStartPath.SelectAll()
        End If

    End Sub

End Class
