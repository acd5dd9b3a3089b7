' Settings dialog handlers that write each control change straight into the shared Serial settings
' object, which lets individual fields be clamped, cleaned or re-shown as the user types. The OK
' handler validates the shortcut, menu level, font size and start folder, then copies Serial into
' BackupSettings, applies those values, and rebuilds the menu while the tray and window icons show
' the running image. The Cancel handler copies BackupSettings back over Serial, so the edits made
' live are undone. Both handlers end by clearing State.IsActive, hiding the form and refreshing
' the main window.
Partial Public Class SettingsForm
    Inherits System.Windows.Forms.Form

    ''' <summary>ボタンクリック：起動パスの参照ボタン</summary>
    Private Sub BrowseStartPath(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs) _
    Handles ButtonStartPath.Click

        ' Any error ends the method with a message and leaves the text box unchanged, including a
        ' failure to create a folder.
        Dim dialog As FolderBrowserDialog = New FolderBrowserDialog()

        ' Any error, including a failure to create a folder, ends the method with a message and
        ' the text box unchanged.
        Try

            'フォルダを選択するダイアログを表示する
            dialog.Description = App.GetMessage(114)
            'New Folderボタンを表示する
            dialog.ShowNewFolderButton = True

            Dim result As DialogResult
            Dim menuPath As String = ""

            'デフォルトのパスを設定・作成
            dialog.RootFolder = System.Environment.SpecialFolder.Desktop
            ' Picks the folder the dialog opens on. An existing StartPath is used as is. A missing
            ' StartPath offers a MenuFolder under the user's application data folder, with the
            ' executable's folder as the fallback. An empty StartPath offers a MenuFolder next to
            ' the executable.
            If Not String.IsNullOrEmpty(Serial.StartPath) Then
                '不正であれば自動で再作成
                If System.IO.Directory.Exists(Serial.StartPath) Then
                    dialog.SelectedPath = Serial.StartPath
                Else
                    menuPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & System.IO.Path.DirectorySeparatorChar & Application.ProductName & System.IO.Path.DirectorySeparatorChar & "MenuFolder"
                    If Messages.ShowMessage(App.GetMessage(208), MessageBoxIcon.Question, MessageBoxButtons.YesNo) = DialogResult.Yes Then
                        ' The existence check skips creation when an earlier run already made the
                        ' folder, so answering Yes twice reuses it.
                        If Not System.IO.Directory.Exists(menuPath) Then System.IO.Directory.CreateDirectory(menuPath)
                        dialog.SelectedPath = menuPath
                    Else
                        dialog.SelectedPath = System.IO.Path.GetDirectoryName(Application.ExecutablePath)
                    End If
                End If
            Else
                If Messages.ShowMessage(App.GetMessage(205), MessageBoxIcon.Question, MessageBoxButtons.YesNo) = DialogResult.Yes Then
                    ' CreateDirectory succeeds even if the folder already exists, so no check is
                    ' needed here.
                    System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(Application.ExecutablePath) & System.IO.Path.DirectorySeparatorChar & "MenuFolder")
                    dialog.SelectedPath = System.IO.Path.GetDirectoryName(Application.ExecutablePath) & System.IO.Path.DirectorySeparatorChar & "MenuFolder"
                Else
                    dialog.SelectedPath = System.IO.Path.GetDirectoryName(Application.ExecutablePath)
                End If

            End If

            result = dialog.ShowDialog(Me)

            ' Only OK copies the choice. Setting the text raises StartPathChanged, which writes it
            ' into Serial.StartPath.
            If result = Windows.Forms.DialogResult.OK Then
                TextBoxStartPath.Text = dialog.SelectedPath
            End If

        Catch ex As Exception
            Messages.ShowMessage(ex.Message, MessageBoxIcon.Warning)
        End Try

    End Sub

    ''' <summary>ボタンクリック：メンテナンスボタン</summary>
    Private Sub OpenStartPath(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs) _
        Handles ButtonMaintenance.Click

        Try

            ' A relative or empty path gets the error message and opens nothing. Only a rooted
            ' path is opened in the shell, after the user confirms creating it if it is missing.
            If System.IO.Path.IsPathRooted(Serial.StartPath) Then
                If System.IO.Directory.Exists(Serial.StartPath) Then
                    System.Diagnostics.Process.Start(Serial.StartPath)
                Else
                    If Messages.ShowMessage(App.GetMessage(205),
                        MessageBoxIcon.Question, MessageBoxButtons.YesNo) = DialogResult.Yes Then

                        System.IO.Directory.CreateDirectory(Serial.StartPath)
                        System.Diagnostics.Process.Start(Serial.StartPath)
                    End If
                End If
            Else
                Messages.ShowMessage(App.GetMessage(204),
                    MessageBoxIcon.Error)
            End If

        Catch ex As Exception
            Messages.ShowMessage(ex.Message, MessageBoxIcon.Warning)
        End Try

    End Sub

    ''' <summary>スタートアップ表示するかどうか</summary>
    Private Sub StartupChanged(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs) _
        Handles CheckBoxStartup.CheckedChanged

        Serial.StartUpFlag = CheckBoxStartup.Checked

    End Sub

    ''' <summary>ショートカットキーを有効にするか</summary>
    Private Sub ShortCutKeyFlgChanged(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs) _
        Handles CheckBoxShortCutKeyFlg.CheckedChanged

        ' The key box is editable only while shortcuts are on. Its last value stays in Serial
        ' either way, and the OK handler checks it only when the flag is set.
        Serial.ShortCutKeyFlag = CheckBoxShortCutKeyFlg.Checked

        If Serial.ShortCutKeyFlag Then
            TextBoxShortCutKey.Enabled = True
        Else
            TextBoxShortCutKey.Enabled = False
        End If


    End Sub

    ''' <summary>
    ''' Turns the pressed key combination into text through Messages.GetKeyString and stores it, so
    ''' the box never holds typed characters.
    ''' </summary>
    Private Sub ShortCutKeyKeyDown(
        ByVal sender As System.Object,
        ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles TextBoxShortCutKey.KeyDown

        Serial.ShortCutKey = Messages.GetKeyString(e)
        TextBoxShortCutKey.Text = Serial.ShortCutKey

    End Sub

    ''' <summary>
    ''' Any direct edit of the box, such as a paste, is replaced by the stored shortcut. Because the
    ''' text then matches, the event does not fire again.
    ''' </summary>
    Private Sub ShowShortCutKey(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs) _
        Handles TextBoxShortCutKey.TextChanged

        TextBoxShortCutKey.Text = Serial.ShortCutKey

    End Sub

    ''' <summary>
    ''' Each edit goes straight into Serial. The trailing-separator trim and the folder checks run
    ''' only in the OK handler.
    ''' </summary>
    Private Sub StartPathChanged(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs) _
        Handles TextBoxStartPath.TextChanged

        Serial.StartPath = TextBoxStartPath.Text

    End Sub


    ''' <summary>ダークモードON/OFF</summary>
    Private Sub DarkModeChanged(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs) _
        Handles CheckBoxDarkmode.CheckedChanged

        Serial.DarkModeFlag = CheckBoxDarkmode.Checked

    End Sub


    ''' <summary>全てのファイル/フォルダを表示するか</summary>
    Private Sub ShowAllChanged(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs) _
        Handles CheckBoxShowAll.CheckedChanged

        Serial.ShowAllFlag = CheckBoxShowAll.Checked

    End Sub

    ''' <summary>拡張子情報を利用する</summary>
    Private Sub ExtensionChanged(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs) _
        Handles CheckBoxExtension.CheckedChanged

        Serial.ExtHiddenFlag = CheckBoxExtension.Checked

    End Sub

    ''' <summary>キャッシュを利用する</summary>
    Private Sub CacheModeChanged(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs) _
        Handles CheckBoxCacheMode.CheckedChanged

        Serial.CacheModeFlag = CheckBoxCacheMode.Checked

    End Sub

    Private Sub MultiProcChanged(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs) _
        Handles CheckBoxMultiProc.CheckedChanged

        Serial.MultiProcFlag = CheckBoxMultiProc.Checked

    End Sub

    Private Sub FontSizeChanged(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs) _
        Handles TextBoxFontSize.TextChanged

        Dim saFont As String = TextBoxFontSize.Text

        ' Non-numeric, non-empty text is replaced by the BackupSettings size unless that size is
        ' 1, in which case the text is left as typed. Empty text is left alone so the user can
        ' clear the box and retype.
        If Not IsNumeric(saFont) Then
            If Not String.IsNullOrEmpty(saFont) Then
                If BackupSettings.FontSize <> 1 Then
                    Dim c As Integer = BackupSettings.FontSize
                    Serial.FontSize = c
                    TextBoxFontSize.Text = c.ToString
                End If
            End If


        Else
            ' Clamps the value, so 0 becomes 9 and 250 becomes 100. Writing the clamped text
            ' re-enters this handler once with an in-range value, which then stays the same.
            Dim c As Integer = CInt(saFont)
            If c < 1 Then
                c = 9
            ElseIf c > 100 Then
                c = 100
            End If
            Serial.FontSize = c
            TextBoxFontSize.Text = c.ToString
        End If

    End Sub


    ''' <summary>名前・日付・種類で表示を切り替える</summary>
    Private Sub NameModeChecked(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs) _
        Handles RadioButtonName.CheckedChanged

        ' CheckedChanged fires for the button being cleared as well as the one being set, so the
        ' Checked guard lets only the newly selected button write FileSort. The same applies to
        ' the next two handlers.
        If RadioButtonName.Checked Then Serial.FileSort = SortByName

    End Sub

    Private Sub TypeModeChecked(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs) _
        Handles RadioButtonType.CheckedChanged

        If RadioButtonType.Checked Then Serial.FileSort = SortByType

    End Sub

    Private Sub DateModeChecked(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs) _
        Handles RadioButtonDate.CheckedChanged

        If RadioButtonDate.Checked Then Serial.FileSort = SortByDate

    End Sub

    ''' <summary>メニューの最大表示階層</summary>
    Private Sub MenuLevelChanged(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs) _
        Handles TextBoxMenuLevel.TextChanged

        Dim saLevel As String = TextBoxMenuLevel.Text

        ' Works like the font-size handler, except the range is 1 to 126 and values below 1 become
        ' 1. For example, 0 becomes 1 and 200 becomes 126.
        If Not IsNumeric(saLevel) Then
            If Not String.IsNullOrEmpty(saLevel) Then
                If BackupSettings.MenuLevel <> 1 Then
                    Dim c As Integer = BackupSettings.MenuLevel
                    Serial.MenuLevel = c
                    TextBoxMenuLevel.Text = c.ToString
                End If
            End If
        Else
            Dim c As Integer = CInt(saLevel)
            If c < 1 Then
                c = 1
            ElseIf c > 126 Then
                c = 126
            End If
            Serial.MenuLevel = c
            TextBoxMenuLevel.Text = c.ToString
        End If

    End Sub


    ''' <summary>非表示ファイルの区切り文字;の重複を除く</summary>
    Private Sub HiddenFileChanged(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs) _
        Handles TextBoxHiddenFile.TextChanged

        Dim sa As String = TextBoxHiddenFile.Text

        ' Repeats until no doubled separator is left, so ";;;;" collapses to ";". Writing the
        ' result back raises TextChanged once more, which finds nothing to change.
        While sa.IndexOf(";;") >= 0
            sa = sa.Replace(";;", ";")
        End While

        Serial.HiddenFileList = sa
        TextBoxHiddenFile.Text = sa

    End Sub

    Private Sub HiddenFileKeyDown(
        ByVal sender As System.Object,
        ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles TextBoxHiddenFile.KeyDown

        ' Handles Ctrl+A by selecting the whole list.
        If e.KeyCode = Keys.A And e.Control Then

            TextBoxHiddenFile.SelectAll()

        End If

    End Sub


    ''' <summary>タスクバーのモード切替</summary>
    Private Sub ModeIconChanged(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs) _
        Handles RadioButtonModeIcon.CheckedChanged

        Try
            ' Like the sort buttons, only the radio button being checked sets ShowMode.
            If RadioButtonModeIcon.Checked Then Serial.ShowMode = ModeIcon

        Catch ex As Exception
            Messages.ShowMessage(ex.Message, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ModeTasktrayChanged(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs) _
        Handles RadioButtonModeTasktray.CheckedChanged

        Try
            If RadioButtonModeTasktray.Checked Then Serial.ShowMode = ModeTasktray

        Catch ex As Exception
            Messages.ShowMessage(ex.Message, MessageBoxIcon.Error)

        End Try
    End Sub


    ''' <summary>ラベル：ライセンスキーを取得するURL</summary>
    Private Sub SetHandCursor(
        ByVal sender As System.Object,
        ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles LabelSerialID.MouseMove

        Try
            ' The hand cursor is set on the whole form while the mouse is over the label, and
            ' SetArrowCursor restores the arrow when it leaves.
            Me.Cursor = System.Windows.Forms.Cursors.Hand

        Catch ex As Exception
            Messages.ShowMessage(ex.Message, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub SetArrowCursor(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs) _
        Handles LabelSerialID.MouseLeave

        Try
            Me.Cursor = System.Windows.Forms.Cursors.Arrow

        Catch ex As Exception
            Messages.ShowMessage(ex.Message, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub OpenHomepage(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs) _
        Handles LabelSerialID.Click

        Try
            ' Opens the fixed web page through the shell's default handler for the address.
            System.Diagnostics.Process.Start("https://download.example/soft/traymenu.html")

        Catch ex As Exception
            Messages.ShowMessage(ex.Message, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>ライセンス新規取得</summary>
    Private Sub ShowSerialDialog(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs) _
        Handles ButtonRegist.Click

        ' The settings form is hidden while the modal license dialog is open. Finally makes it
        ' visible again even when the dialog fails.
        Me.Visible = False

        Try
            _optionsForm._scaleFactor = State.Scale

            ' The serial box font is 12 points times the current scale, so a scale of 1.5 gives 18
            ' points.
            _optionsForm.TextBoxSerial.Font = New Font("ＭＳ ゴシック", 12 * State.Scale)

            _optionsForm.ShowDialog(Me)

        Catch ex As Exception
            Messages.ShowMessage(App.GetMessage(302), MessageBoxIcon.Error)
        Finally
            Me.Visible = True
        End Try

    End Sub

    ''' <summary>OKクリック：設定画面入力確定</summary>
    Private Sub ApplyAndRun(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs) _
        Handles ButtonOK.Click

        Dim level As Integer = 0

        ' Each check below ends the method with a message before anything is copied or applied, so
        ' a rejected OK leaves BackupSettings and the menu untouched.
        Try
            'ショートカットキー入力フラグチェック
            If Serial.ShortCutKeyFlag And String.IsNullOrEmpty(Serial.ShortCutKey) Then
                Messages.ShowMessage(App.GetMessage(201), MessageBoxIcon.Warning)
                Exit Sub
            End If
            'ショートカットキーチェック
            If Serial.ShortCutKeyFlag Then
                ' Rejects a shortcut that contains none of the [Alt], [Ctrl] or [Shift] tokens.
                If Serial.ShortCutKey.IndexOf("[Alt]") = -1 Then
                    If Serial.ShortCutKey.IndexOf("[Ctrl]") = -1 Then
                        If Serial.ShortCutKey.IndexOf("[Shift]") = -1 Then
                            Messages.ShowMessage(App.GetMessage(202), MessageBoxIcon.Error)
                            Exit Sub
                        End If
                    End If
                End If
            End If


            '-----------------------------------

            If IsNumeric(TextBoxMenuLevel.Text) Then
                ' The menu level is checked again here, because the box can still hold empty text,
                ' which its change handler leaves as is.
                level = CInt(TextBoxMenuLevel.Text)
                If level < 1 Then
                    Messages.ShowMessage(App.GetMessage(209), MessageBoxIcon.Error)
                    Exit Sub
                ElseIf level > 126 Then
                    Messages.ShowMessage(App.GetMessage(209), MessageBoxIcon.Error)
                    Exit Sub
                Else
                    Serial.MenuLevel = level
                End If
            Else
                Messages.ShowMessage(App.GetMessage(209), MessageBoxIcon.Error)
                Exit Sub
            End If
            If IsNumeric(TextBoxFontSize.Text) Then
                Serial.FontSize = CInt(TextBoxFontSize.Text)
            Else
                Messages.ShowMessage(App.GetMessage(206), MessageBoxIcon.Error)
                Exit Sub
            End If

            ' Takes the path from the box again before trimming. For example, a trailing separator
            ' turns "C:\Menu\" (8 characters) into "C:\Menu", while "C:\" (3 characters) keeps its
            ' separator as a drive root.
            Serial.StartPath = TextBoxStartPath.Text

            '末尾が\なら省く(ただし、4文字以下ならCドライブなので省かない)
            If Serial.StartPath.Length > 4 Then
                If Serial.StartPath.EndsWith(System.IO.Path.DirectorySeparatorChar) Then _
                    Serial.StartPath = Serial.StartPath.Substring(0, Serial.StartPath.Length - 1)
            End If

            If Not System.IO.Path.IsPathRooted(Serial.StartPath) Then
                Messages.ShowMessage(App.GetMessage(204), MessageBoxIcon.Error)
                Exit Sub
            End If

            ' A missing folder is created only if the user agrees. Declining ends OK without
            ' applying anything.
            If Not System.IO.Directory.Exists(Serial.StartPath) Then
                If Messages.ShowMessage(App.GetMessage(205), MessageBoxIcon.Question,
                    MessageBoxButtons.YesNo) = DialogResult.Yes Then
                    System.IO.Directory.CreateDirectory(Serial.StartPath)
                Else
                    Exit Sub
                End If
            End If


            'ダイアログで入力された値を、インスタンスにコピー
            App.CopySettings(Serial, BackupSettings)

            '設定を反映
            ApplySettings(BackupSettings, True)

            '入力確定対象のフォント
            _mainWindow.ApplyScale(State.Scale)

            'ダイアログを閉じて再起動
            State.IsActive = False
            ' The settings form is hidden and the main window refreshed before the menu rebuild,
            ' which runs synchronously below.
            Me.Visible = False

            State.IsLoaded = True

            _mainWindow.Refresh()

            ' When State.IsPressed is set, the tray menu is closed and the normal icons restored
            ' first, so the rebuild starts from the released state.
            If State.IsPressed Then
                TrayContextMenu.Close()
                State.IsPressed = False
                _mainWindow.ButtonRun.BackgroundImage = My.Resources.Normal.ToBitmap()
                NotifyIconTray.Icon = My.Resources.Normal

            End If

            'process/デスクトップのアイコンを変更
            _mainWindow.ButtonRun.BackgroundImage = My.Resources.Run.ToBitmap()
            NotifyIconTray.Icon = My.Resources.Run

            ' The pressed and building flags, along with the run icons, stay set only for the
            ' duration of App.ResetMenu, and are cleared right after it returns. An exception
            ' there skips that reset and goes straight to the message.
            State.IsBuildCancelled = False
            State.IsPressed = True
            State.IsBuildingMenu = True

            App.ResetMenu()

            State.IsPressed = False
            State.IsBuildingMenu = False
            'process/デスクトップのアイコンを変更
            _mainWindow.ButtonRun.BackgroundImage = My.Resources.Normal.ToBitmap()
            NotifyIconTray.Icon = My.Resources.Normal

        Catch ex As Exception
            Messages.ShowMessage(ex.Message, MessageBoxIcon.Error)

        End Try

    End Sub


    ''' <summary>キャンセルクリック：設定画面入力破棄・閉じる</summary>
    Private Sub RestoreSettings(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs) _
        Handles ButtonCancel.Click

        ' The Catch is empty, so a failure while restoring shows no message. The Finally still
        ' clears State.IsActive, hides the form and refreshes the main window.
        Try

            '設定を確定前の状態に戻す
            App.CopySettings(BackupSettings, Serial)

            ApplySettings(BackupSettings, False)

        Catch ex As Exception

        Finally
            'ダイアログを閉じて再起動
            State.IsActive = False
            Me.Visible = False

            _mainWindow.Refresh()

        End Try

    End Sub

End Class
