' Builds a nested menu from the file system and keeps the settings window's controls, status bar
' and tooltips in step with the stored settings. BuildSubMenu takes a menu item whose ToolTipText
' holds a directory path and fills its drop-down with that directory's subfolders first, then its
' files. Each group is ordered by BackupSettings.FileSort, and the method calls itself for each
' subfolder up to BackupSettings.MenuLevel. During a build it reads State for the cancel flag and
' the hidden-name list, and it clears State.IsBuildingMenu when memory runs out. The other
' routines copy an AppSettings object into the form's controls, attach help tooltips, show a
' status message, and detach the program menu's handlers before closing it.
Partial Public Class SettingsForm
    Inherits Form

    '----------------------------------------------------------
    '  DynamicMenu
    '----------------------------------------------------------
    '----------------------------------------------------------
    '  コンテキストメニュー用の定義
    '----------------------------------------------------------

    '----------------------------------------------------------
    '  
    '  SubProcedure / Function
    '
    '----------------------------------------------------------
#Region "  SubProcedure / Function "

    '----------------------------------------------------------
    '
    '
    '   メニューの再帰処理
    '
    '
    '----------------------------------------------------------
    Private Sub BuildSubMenu(ByRef parentItem As KeyAwareMenuItem)

      ' Every failure not caught per entry ends up in this empty Catch. If GetDirectories or
      ' GetFiles throws, for example on a folder that cannot be read, the rest of the method is
      ' skipped silently and the parent keeps only the items added so far.
      Try
        '----------------------------------------------------------
        '  フォルダの取得
        '----------------------------------------------------------
        Dim dirInfo As IO.DirectoryInfo
        Dim names() As String
        Dim dirPaths() As String

        Dim fileInfo As System.IO.FileInfo
        Dim filePaths() As String
        Dim extensions() As String

        Dim dates() As Date

        Dim folderItem, fileItem As KeyAwareMenuItem
        Dim largeIcon, smallIcon As IntPtr
        Dim fileIcon As Icon
        Dim count As Integer
        Dim result As UInteger

        ' Each name/extension/date array runs parallel to dirPaths, and only the pair for the
        ' current sort mode is filled. Every array starts with one empty slot, so the first kept
        ' entry goes into index 0 with no resize.
        count = 0
        dirPaths = New String(0) {}
        names = New String(0) {}
        extensions = New String(0) {}
        dates = New Date(0) {}

        ' parentItem.ToolTipText must already hold a directory path. Only the immediate subfolders
        ' are listed here, and deeper levels come from the recursive call further down.
        For Each dirPath In IO.Directory.GetDirectories(parentItem.ToolTipText, "*", IO.SearchOption.TopDirectoryOnly)

          ' Building stops as soon as State.IsBuildCancelled is set. The entries gathered so far are
          ' still sorted and added, and the rest are dropped. The DoEvents calls in these loops
          ' let pending UI events run, and those events can change this flag mid-build.
          If State.IsBuildCancelled = True Then
            Exit For
          End If

          dirInfo = New System.IO.DirectoryInfo(dirPath)

          If dirInfo.Exists = True Then

            ' The check uses only the leaf name, so a hidden-name entry matches a folder with that
            ' exact name at any depth.
            If IsHiddenName(System.IO.Path.GetFileName(dirPath)) = False Then

              ' Keys and paths are written at the same index so that Array.Sort can later reorder
              ' the paths by the keys. An unknown FileSort value is stored the same way as
              ' SortByName.
              Select Case BackupSettings.FileSort
                Case SortByName
                  ' For the second entry count is 1, so ReDim Preserve grows both arrays to length
                  ' 2 and keeps the first entry. After three kept folders both arrays have length
                  ' 3 with no spare slot.
                  If count > 0 Then
                    ReDim Preserve dirPaths(count)
                    ReDim Preserve names(count)
                  End If
                  dirPaths(count) = dirInfo.FullName
                  names(count) = dirInfo.Name
                '----------------------------------------------------------
                '       
                '  種類
                '       
                '----------------------------------------------------------
                Case SortByType
                  If count > 0 Then
                    ReDim Preserve dirPaths(count)
                    ReDim Preserve extensions(count)
                  End If
                  dirPaths(count) = dirInfo.FullName
                  extensions(count) = dirInfo.Extension
                '----------------------------------------------------------
                '       
                '  更新日時
                '       
                '----------------------------------------------------------
                Case SortByDate
                  If count > 0 Then
                    ReDim Preserve dirPaths(count)
                    ReDim Preserve dates(count)
                  End If
                  dirPaths(count) = dirInfo.FullName
                  dates(count) = dirInfo.LastWriteTime
                '----------------------------------------------------------
                '       
                '  名前
                '       
                '----------------------------------------------------------
                Case Else
                  If count > 0 Then
                    ReDim Preserve dirPaths(count)
                    ReDim Preserve names(count)
                  End If
                  dirPaths(count) = dirInfo.FullName
                  names(count) = dirInfo.Name

              End Select

              ' count grows only for entries that pass the hidden-name filter, so it is always the
              ' next free index.
              count = count + 1

              System.Windows.Forms.Application.DoEvents()

            End If
          Else
          End If

        Next
        '----------------------------------------------------------
        '  順序配列のソート
        '----------------------------------------------------------
        If IsNothing(dirPaths(0)) = False Then

          ' Sorting and item creation run only if at least one folder was stored. With none, slot
          ' 0 stays Nothing and the If above skips this block.
          Select Case BackupSettings.FileSort
            Case SortByName
              '----------------------------------------------------------
              '       
              '  ソート：名前
              '       
              '----------------------------------------------------------
              Array.Sort(names, dirPaths)
            Case SortByType
              '----------------------------------------------------------
              '       
              '  ソート：種類
              '       
              '----------------------------------------------------------
              Array.Sort(extensions, dirPaths)
            ' Dates sort from oldest to newest, and the reverse that follows puts the newest
            ' folder first. Only dirPaths is reversed, which is enough because the dates are not
            ' used after sorting.
            Case SortByDate
              '----------------------------------------------------------
              '       
              '  ソート：日付
              '       
              '----------------------------------------------------------
              Array.Sort(dates, dirPaths)
              Array.Reverse(dirPaths)
            ' Unknown sort modes fall back to name order, matching the fallback that ShowSettings
            ' uses for its radio buttons.
            Case Else
              '----------------------------------------------------------
              '       
              '  ソート：名前
              '       
              '----------------------------------------------------------
              Array.Sort(names, dirPaths)
          End Select
          '----------------------------------------------------------
          '  フォルダ
          '----------------------------------------------------------
          For Each folderPath In dirPaths

            If State.IsBuildCancelled = True Then
              Exit For
            End If

            ' This stops at the first empty path, which can only be an unused slot, so no item is
            ' created for it.
            If String.IsNullOrEmpty(folderPath) = True Then
              Exit For
            End If

            ' Each folder gets its own Try, so one failure drops only that entry and the loop
            ' carries on with the next path.
            Try
              '----------------------------------------------------------
              '  初期化
              '----------------------------------------------------------
              folderItem = New KeyAwareMenuItem
              largeIcon = IntPtr.Zero
              smallIcon = IntPtr.Zero
              '----------------------------------------------------------
              '  アイコンのロード
              '----------------------------------------------------------
              If BackupSettings.FontSize >= 30 Then
                ' At font size 30 or more the large icon at index 3 of imageres.dll is extracted.
                ' The small handle returned with it is not needed and is destroyed at once.
                Dim dllPath As String
                dllPath = Environment.GetFolderPath(Environment.SpecialFolder.System) & System.IO.Path.DirectorySeparatorChar & "imageres.dll"
                result = NativeMethods.ExtractIconEx(dllPath, 3, largeIcon, smallIcon, 1)
                NativeMethods.DestroyIcon(smallIcon)
              Else
                ' Below size 30 the same resource index is read through ExtractAssociatedIcon,
                ' with this form's handle passed as the first argument.
                Dim dllPath As String
                dllPath = Environment.GetFolderPath(Environment.SpecialFolder.System) & System.IO.Path.DirectorySeparatorChar & "imageres.dll"
                largeIcon = NativeMethods.ExtractAssociatedIcon(Handle, dllPath, 3)
              End If

              ' Icon.FromHandle does not take ownership of the native handle, so the bitmap copy
              ' must be made before DestroyIcon releases it. Otherwise the image would point at a
              ' freed icon.
              folderItem.Image = Drawing.Icon.FromHandle(largeIcon).ToBitmap()
              NativeMethods.DestroyIcon(largeIcon)
              ' A new Font is built for each item so menu text follows BackupSettings.FontSize and
              ' not the default menu font.
              folderItem.Font = New Font(folderItem.Font.Name, BackupSettings.FontSize)
              folderItem.Text = System.IO.Path.GetFileName(folderPath)
              ' The full path stored here is what the recursive call reads as its directory. It is
              ' also how the item is told apart from others with the same display text.
              folderItem.ToolTipText = folderPath
              folderItem.ImageScaling = ToolStripItemImageScaling.SizeToFit
              folderItem.Enabled = True
              '----------------------------------------------------------
              '  背景色を変える
              '----------------------------------------------------------
              If BackupSettings.DarkModeFlag = True Then
                folderItem.BackColor = _darkBackColor
                folderItem.ForeColor = SystemColors.HighlightText
              End If
              '----------------------------------------------------------
              '  再帰
              '----------------------------------------------------------
              If CountOccurrences(BackupSettings.StartPath, folderItem.ToolTipText) < BackupSettings.MenuLevel Then
                ' The subtree is filled before the folder item is added to its parent, so each
                ' level appears fully built. Recursion continues only while CountOccurrences,
                ' given the start path and this folder's path, returns a value below MenuLevel.
                BuildSubMenu(folderItem)
              End If

              parentItem.ImageScaling = ToolStripItemImageScaling.SizeToFit
              ' メニュー
              parentItem.DropDownItems.Add(folderItem)

              ' DoEvents keeps the window responsive during long builds. Any handler it runs may
              ' set State.IsBuildCancelled before the next entry.
              System.Windows.Forms.Application.DoEvents()

            Catch emex As OutOfMemoryException
              ' Out-of-memory ends only the current entry. The message is shown, IsBuildingMenu is
              ' cleared and the loop moves on. Any other exception skips the entry silently.
              Messages.ShowMessage(App.GetMessage(303), MessageBoxIcon.Error)
              State.IsBuildingMenu = False
            Catch ex As Exception
            End Try

          Next

        End If
        ' ---------------------------------------------------------------------------
        '  Files
        '
        ' ---------------------------------------------------------------------------
        count = 0
        ' The arrays are replaced with fresh one-slot arrays so file entries never mix with the
        ' folder entries gathered above.
        filePaths = New String(0) {}
        names = New String(0) {}
        extensions = New String(0) {}
        dates = New Date(0) {}
        '----------------------------------------------------------
        '  取得
        '----------------------------------------------------------
        For Each filePath In IO.Directory.GetFiles(parentItem.ToolTipText)

          If State.IsBuildCancelled = True Then
            Exit For
          End If

          ' The file's FileInfo supplies the name, extension and last-write time used as sort
          ' keys.
          fileInfo = New System.IO.FileInfo(filePath)

          If fileInfo.Exists = True Then

            ' Unless ShowAllFlag is set, only shortcut files are listed. LCase makes the test
            ' case-insensitive, so "App.LNK" passes and "readme.txt" is skipped.
            If (BackupSettings.ShowAllFlag = False) Then
              If LCase(IO.Path.GetExtension(filePath)) <> ".lnk" Then
                Continue For
              End If
            End If

            ' Hidden names are checked only after the shortcut filter, so a hidden shortcut is
            ' still dropped.
            If IsHiddenName(System.IO.Path.GetFileName(filePath)) = False Then

              ' The grouping is the same as for folders: only the key array for the active sort
              ' mode grows alongside filePaths.
              Select Case BackupSettings.FileSort
                Case SortByName
                  If count > 0 Then
                    ReDim Preserve filePaths(count)
                    ReDim Preserve names(count)
                  End If
                  filePaths(count) = fileInfo.FullName
                  names(count) = fileInfo.Name

                '----------------------------------------------------------
                '       
                '  種類
                '       
                '----------------------------------------------------------
                Case SortByType
                  If count > 0 Then
                    ReDim Preserve filePaths(count)
                    ReDim Preserve extensions(count)
                  End If
                  filePaths(count) = fileInfo.FullName
                  extensions(count) = fileInfo.Extension

                '----------------------------------------------------------
                '       
                '  日付
                '       
                '----------------------------------------------------------
                Case SortByDate
                  If count > 0 Then
                    ReDim Preserve filePaths(count)
                    ReDim Preserve dates(count)
                  End If
                  filePaths(count) = fileInfo.FullName
                  dates(count) = fileInfo.LastWriteTime

                '----------------------------------------------------------
                '       
                '  名前
                '       
                '----------------------------------------------------------
                Case Else
                  If count > 0 Then
                    ReDim Preserve filePaths(count)
                    ReDim Preserve names(count)
                  End If
                  filePaths(count) = fileInfo.FullName
                  names(count) = fileInfo.Name
              End Select


              count = count + 1

              System.Windows.Forms.Application.DoEvents()

            End If
          Else
            ' A path reported by GetFiles that no longer exists when checked is skipped without
            ' being counted.
            Continue For
          End If

        Next
        '----------------------------------------------------------
        '  順序配列のソート
        '----------------------------------------------------------
        If IsNothing(filePaths(0)) = False Then

          ' As with folders, this runs only when slot 0 holds a path, so an empty or fully
          ' filtered directory adds no file items.
          Select Case BackupSettings.FileSort
            Case SortByName
              '----------------------------------------------------------
              '       
              '  ソート：名前
              '       
              '----------------------------------------------------------
              Array.Sort(names, filePaths)
            Case SortByType
              '----------------------------------------------------------
              '       
              '  ソート：種類
              '       
              '----------------------------------------------------------
              Array.Sort(extensions, filePaths)
            ' File dates are sorted oldest first and then reversed, so files, like folders, are
            ' listed newest first.
            Case SortByDate
              '----------------------------------------------------------
              '       
              '  ソート：日付
              '       
              '----------------------------------------------------------
              Array.Sort(dates, filePaths)
              '----------------------------------------------------------
              '  順序反転
              '----------------------------------------------------------
              Array.Reverse(filePaths)
            Case Else
              '----------------------------------------------------------
              '       
              '  ソート：名前
              '       
              '----------------------------------------------------------
              Array.Sort(names, filePaths)
          End Select
          '----------------------------------------------------------
          '  アイコンのロード
          '----------------------------------------------------------
          For Each itemPath In filePaths

            If State.IsBuildCancelled = True Then
              Exit For
            End If

            ' An empty path means an unused array slot, and the loop ends there.
            If String.IsNullOrEmpty(itemPath) = True Then
              Exit For
            End If

            Try
              '----------------------------------------------------------
              '  初期化
              '----------------------------------------------------------
              fileIcon = Nothing
              fileItem = New KeyAwareMenuItem
              '----------------------------------------------------------
              '  アイコンのロード
              '----------------------------------------------------------
              parentItem.ImageScaling = ToolStripItemImageScaling.SizeToFit
              ' Unlike folders, files show their own associated icon. For a shortcut this is the
              ' icon the shell reports for that file.
              fileIcon = System.Drawing.Icon.ExtractAssociatedIcon(itemPath)
              fileItem.Image = fileIcon.ToBitmap()
              ' The Icon is disposed at once because the menu keeps only the bitmap copy made by
              ' ToBitmap.
              fileIcon.Dispose()

              If BackupSettings.DarkModeFlag = True Then
                fileItem.BackColor = _darkBackColor
                fileItem.ForeColor = SystemColors.HighlightText
              End If

              fileItem.Font = New Font(fileItem.Font.Name, BackupSettings.FontSize)

              ' With ExtHiddenFlag set, "Notes.lnk" is shown as "Notes". Otherwise the full file
              ' name, extension included, is shown.
              If BackupSettings.ExtHiddenFlag = True Then
                fileItem.Text = System.IO.Path.GetFileNameWithoutExtension(itemPath)
              Else
                fileItem.Text = System.IO.Path.GetFileName(itemPath)
              End If

              ' The full path is kept on the item, while the display text may lack the extension.
              fileItem.ToolTipText = itemPath
              fileItem.Enabled = True
              fileItem.ImageScaling = ToolStripItemImageScaling.SizeToFit
              '----------------------------------------------------------
              ' 画面制御
              '----------------------------------------------------------
              AddHandler fileItem.Click, AddressOf HandleRun
              ' Only file items get these handlers. Folder items just open their drop-down and do
              ' not react to clicks, mouse-down or special keys.
              AddHandler fileItem.MouseDown, AddressOf HandleRunMouseDown
              AddHandler fileItem.SpecialKeyPressed, AddressOf HandleMenuKeyDown
              ' メニューに追加
              parentItem.DropDownItems.Add(fileItem)

              ' As in the folder loop, DoEvents lets pending events run between items, including
              ' ones that cancel the build.
              System.Windows.Forms.Application.DoEvents()

            Catch emex As OutOfMemoryException
              Messages.ShowMessage(App.GetMessage(303), MessageBoxIcon.Error)
              ' As with folders, out-of-memory skips the entry and clears IsBuildingMenu, and other
              ' exceptions are ignored.
              State.IsBuildingMenu = False
            Catch ex As Exception
            End Try
          Next

        End If

        ' A full collection is forced after every call when cache mode is off, recursive calls
        ' included. This frees the many bitmaps, icons and fonts made while building.
        If BackupSettings.CacheModeFlag = False Then
          GC.Collect()
        End If

      Catch ex As Exception
      End Try

    End Sub
#Region " ドットディレクトリかを判定する "

    '----------------------------------------------------------
    '
    '
    '   ドットディレクトリかを判定する
    '
    '
    '----------------------------------------------------------
    Private Function IsHiddenName(ByVal fileName As String) As Boolean

      ' The leaf name is compared case-insensitively with each entry in State.HiddenNames. The
      ' function returns True at the first exact match and False when the list is empty or nothing
      ' matches.
      Dim result = False

      With State
        For index As Integer = 0 To .HiddenNames.Length - 1

          ' Both sides are lower-cased, so "Desktop.ini" matches an entry "desktop.ini". A name
          ' that only begins or ends with an entry does not match.
          If LCase(fileName) = LCase(.HiddenNames(index)) Then
            result = True
            Exit For
          End If

        Next
      End With

      Return result

    End Function
#End Region
#Region " 動的メニュー作成を停止する "

    '----------------------------------------------------------
    '
    '
    '   動的メニュー作成を停止する
    '
    '
    '----------------------------------------------------------
    Private Sub CloseProgramMenu()

      ' The three items' Click handlers are detached if those items exist, and removed records
      ' whether any of them did.
      Dim removed As Boolean = False
      Try
        '----------------------------------------------------------
        ' メインメニュー
        '----------------------------------------------------------
        If Not IsNothing(RunWithParamItem) Then
          RemoveHandler RunWithParamItem.Click, AddressOf RunWithParameters
          removed = True
        End If
        '----------------------------------------------------------
        '  サブメニュー
        '----------------------------------------------------------
        If Not IsNothing(RunAsAdminItem) Then
          RemoveHandler RunAsAdminItem.Click, AddressOf RunAsAdministrator
          removed = True
        End If
        '----------------------------------------------------------
        '  アイコンギャラリー
        '----------------------------------------------------------
        If Not IsNothing(OpenFolderItem) Then
          RemoveHandler OpenFolderItem.Click, AddressOf OpenContainingFolder
          removed = True
        End If
        ''----------------------------------------------------------
        '' コンテキストメニュー閉じる
        ''----------------------------------------------------------
        If removed = True Then
          ' The menu is closed only when at least one of its items existed. If none was created,
          ' ProgramMenu is left untouched, and any error here is ignored.
          ProgramMenu.Close()
        End If

      Catch ex As Exception
      End Try

    End Sub
#End Region
#Region " ステータス "

    '----------------------------------------------------------
    '
    '
    '   ステータス
    '
    '
    '----------------------------------------------------------
    Friend Sub ShowStatus(message As String)

      ' The status strip always ends up with exactly one item holding the given text. Any earlier
      ' message is cleared first.
      Try

        StatusStripInfo.Items.Clear()
        StatusStripInfo.Items.Add(message)

      Catch ex As Exception
        Messages.ShowMessage(ex.Message, MessageBoxIcon.Error)
      End Try

    End Sub
#End Region
#Region " ヘルプの表示 "

    '----------------------------------------------------------
    '
    '
    '   ヘルプの表示
    '
    '
    '----------------------------------------------------------
    Private Sub ShowHelp()
      Try

        ' The tooltip title is the product name for every control. Fading and animation only
        ' affect how the popup appears.
        ToolTipHelp.ToolTipTitle = Application.ProductName
        ToolTipHelp.UseFading = True
        ToolTipHelp.UseAnimation = True
        ' The delays are in milliseconds: a tip appears after 1.2 s of hovering, moves to a nearby
        ' control after 0.7 s, and stays for 12 s.
        ToolTipHelp.InitialDelay = 1200
        ToolTipHelp.ReshowDelay = 700
        ToolTipHelp.AutoPopDelay = 12000

        ToolTipHelp.SetToolTip(CheckBoxStartup, App.GetMessage(100))
        ToolTipHelp.SetToolTip(CheckBoxShortCutKeyFlg, App.GetMessage(101))
        ToolTipHelp.SetToolTip(TextBoxShortCutKey, App.GetMessage(102))
        ToolTipHelp.SetToolTip(TextBoxStartPath, App.GetMessage(103))
        ToolTipHelp.SetToolTip(ButtonStartPath, App.GetMessage(104))
        ToolTipHelp.SetToolTip(ButtonMaintenance, App.GetMessage(105))
        ToolTipHelp.SetToolTip(CheckBoxShowAll, App.GetMessage(106))
        ToolTipHelp.SetToolTip(CheckBoxExtension, App.GetMessage(107))
        ToolTipHelp.SetToolTip(TextBoxFontSize, App.GetMessage(118))
        ToolTipHelp.SetToolTip(CheckBoxDarkmode, App.GetMessage(116))
        ToolTipHelp.SetToolTip(CheckBoxCacheMode, App.GetMessage(119))

        ToolTipHelp.SetToolTip(CheckBoxMultiProc, App.GetMessage(108))
        ToolTipHelp.SetToolTip(RadioButtonModeIcon, App.GetMessage(120))
        ToolTipHelp.SetToolTip(RadioButtonModeTasktray, App.GetMessage(121))
        ' The three sort radio buttons share message 115, so they show one common help text.
        ToolTipHelp.SetToolTip(RadioButtonName, App.GetMessage(115))
        ToolTipHelp.SetToolTip(RadioButtonType, App.GetMessage(115))
        ToolTipHelp.SetToolTip(RadioButtonDate, App.GetMessage(115))
        ToolTipHelp.SetToolTip(TextBoxMenuLevel, App.GetMessage(117))
        ToolTipHelp.SetToolTip(TextBoxHiddenFile, App.GetMessage(109))
        ToolTipHelp.SetToolTip(ButtonOK, App.GetMessage(110))
        ToolTipHelp.SetToolTip(ButtonCancel, App.GetMessage(111))
        ToolTipHelp.SetToolTip(ButtonRegist, App.GetMessage(113))
        ToolTipHelp.SetToolTip(ButtonExit, App.GetMessage(112))

      Catch ex As Exception
        Messages.ShowMessage(ex.Message, MessageBoxIcon.Error)
      End Try
    End Sub
#End Region
#Region " 設定値を表示 "

    '----------------------------------------------------------
    '
    '
    '   設定値を表示
    '
    '
    '----------------------------------------------------------
    Private Sub ShowSettings(settings As MenuConfig.AppSettings)

      ' Each AppSettings value is copied into its matching control. Because the Catch is empty, a
      ' failure partway leaves the later controls with their earlier values.
      Try

        '----------------------------------------------------------
        '  スタートアップ
        '----------------------------------------------------------
        CheckBoxStartup.Checked = settings.StartUpFlag
        '----------------------------------------------------------
        '  ショートカットキーの有効化 
        '----------------------------------------------------------
        CheckBoxShortCutKeyFlg.Checked = settings.ShortCutKeyFlag
        ' The shortcut key box can be edited only while the shortcut feature is switched on, in
        ' step with its checkbox above.
        If settings.ShortCutKeyFlag = True Then
          TextBoxShortCutKey.Enabled = True
        Else
          TextBoxShortCutKey.Enabled = False
        End If
        '----------------------------------------------------------
        '  ショートカットキー
        '----------------------------------------------------------
        TextBoxShortCutKey.Text = settings.ShortCutKey
        '----------------------------------------------------------
        '  スタートパス
        '----------------------------------------------------------
        TextBoxStartPath.Text = settings.StartPath
        '----------------------------------------------------------
        '  新しいデザインにする
        '----------------------------------------------------------
        CheckBoxDarkmode.Checked = settings.DarkModeFlag
        '----------------------------------------------------------
        '  すべてのファイルを表示する
        '----------------------------------------------------------
        CheckBoxShowAll.Checked = settings.ShowAllFlag
        '----------------------------------------------------------
        '  拡張子を表示
        '----------------------------------------------------------
        CheckBoxExtension.Checked = settings.ExtHiddenFlag
        '----------------------------------------------------------
        '  フォントサイズ
        '----------------------------------------------------------
        TextBoxFontSize.Text = settings.FontSize.ToString
        '----------------------------------------------------------
        '  アイコンモード
        '----------------------------------------------------------
        If settings.ShowMode = ModeIcon Then
          ' If ShowMode matches neither known mode, neither radio button is set here and both keep
          ' their current state.
          RadioButtonModeIcon.Checked = True
        ElseIf settings.ShowMode = ModeTasktray Then
          RadioButtonModeTasktray.Checked = True
        End If
        '----------------------------------------------------------
        '  キャッシュモード
        '----------------------------------------------------------
        CheckBoxCacheMode.Checked = settings.CacheModeFlag
        '----------------------------------------------------------
        '  マルチプロセッサを使用
        '----------------------------------------------------------
        CheckBoxMultiProc.Checked = settings.MultiProcFlag
        '----------------------------------------------------------
        '  メニュー階層数の設定
        '----------------------------------------------------------
        TextBoxMenuLevel.Text = settings.MenuLevel.ToString
        '----------------------------------------------------------
        '  並び順
        '----------------------------------------------------------
        Select Case settings.FileSort
          '----------------------------------------------------------
          '       
          '  名前
          '       
          '----------------------------------------------------------
          Case SortByName
            RadioButtonName.Checked = True
          '----------------------------------------------------------
          '       
          '  種類
          '       
          '----------------------------------------------------------
          Case SortByType
            RadioButtonType.Checked = True
          '----------------------------------------------------------
          '       
          '  日付
          '       
          '----------------------------------------------------------
          Case SortByDate
            RadioButtonDate.Checked = True
          ' Any unknown FileSort value selects Name, the same order BuildSubMenu falls back to.
          Case Else
            RadioButtonName.Checked = True
        End Select
        ' The hidden-file list is shown as the stored string, exactly as it is held in the
        ' settings.
        TextBoxHiddenFile.Text = settings.HiddenFileList

      Catch ex As Exception
      End Try
    End Sub

#End Region

#End Region
End Class
