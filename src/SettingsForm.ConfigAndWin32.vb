' Applies a settings record to the running application, optionally saves it, and reads the monitor
' DPI used for scaling. ApplySettings handles, in order, startup registration, the global
' shortcut, window placement, light or dark colours, tray or window display, and the hidden-name
' list. When asked, it then writes the record out through App.BuildSettingsMap and
' Messages.WriteIniSection, and it writes the window position it used back into the caller's
' record. DetectDpiScale stores a scale factor in State.Scale, and AddHandle appends monitor
' handles to Messages.Native.Monitors. State, Messages and App are shared with the rest of the
' program.
Imports System.Text
Imports System.IO

Partial Public Class SettingsForm
    Inherits System.Windows.Forms.Form

#Region "Config，LogfileをIniFileに置き換えた関数群"
    ''------------------------------------------------------------
    ''<summary>
    ''設定反映および設定ファイル書込み処理
    ''</summary>
    ''<param name="r">設定内容</param>
    ''<param name="saveToFile">設定ファイルへの書込みを行う場合True</param>
    ''------------------------------------------------------------
    ''<history>
    ''2023/09/23 新規作成
    ''------------------------------------------------------------
    Private Function ApplySettings(ByRef r As MenuConfig.AppSettings, ByVal saveToFile As Boolean) As Boolean

        Dim IniList As New Dictionary(Of String, String)

        ' The caller gets this False if any step below throws, because the catch swallows the
        ' exception and the function then ends without another Return.
        ApplySettings = False

        Try
            Dim I As Integer
            Dim Paths() As String

            ' Startup registration runs only when not loading, so applying settings during load
            ' neither re-registers nor deletes the startup link.
            If Not _isLoading Then
                If r.StartUpFlag Then
                    '//スタートアッププログラムに登録
                    If Not Messages.RegisterStartup("") Then
                        Messages.ShowMessage(App.GetMessage(200), MessageBoxIcon.Error)
                    End If
                Else
                    '//スタートアッププログラムから削除
                    Try
                        ' A failed delete is ignored here; the File.Exists check below is what
                        ' reports a link that could not be removed.
                        File.Delete(Environment.GetFolderPath(Environment.SpecialFolder.Startup) & Path.DirectorySeparatorChar & Application.ProductName & ".lnk")
                    Catch ex As Exception
                    End Try

                    If File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.Startup) & Path.DirectorySeparatorChar & Application.ProductName & ".lnk") Then
                        Messages.ShowMessage(App.GetMessage(207), MessageBoxIcon.Error)       '起動時リンクの削除に失敗しました
                    End If
                End If
            End If

            '//ショートカットの登録
            If r.ShortCutKeyFlag And Not String.IsNullOrEmpty(r.ShortCutKey) Then

                ' The id is set before the call because it is passed into RegisterShortcut.
                State.HotKeyId = 1
                If Not Messages.RegisterShortcut(State.HotKeyId, r.ShortCutKey) Then
                    Messages.ShowMessage(App.GetMessage(203), MessageBoxIcon.Error)
                End If

            End If


            Dim X As Integer = 0
            Dim Y As Integer = 0
            '## 設定座標読込み
            If saveToFile Then
                ' With saveToFile True, the window keeps its current position, and that
                ' position is copied back into r below.
                X = _mainWindow.Location.X
                Y = _mainWindow.Location.Y
            ElseIf Not saveToFile Then
                '########## Configを優先した座標計算を実施 ###########
                X = r.IconPointX
                Y = r.IconPointY
                '######## 現在座標の取得およびモニタ範囲内補正 ########
                Dim NowScr As Screen = Screen.FromPoint(New Point(X, Y))
                '//スクリーン範囲位置の校正
                If (NowScr.Bounds.X + NowScr.Bounds.Width < X + _mainWindow.Width) Or (NowScr.Bounds.Y + NowScr.Bounds.Height) < (Y + _mainWindow.Height / 2) Then
                    ' The window falls back to 10 pixels in from the primary working area's
                    ' top-left when its right edge passes the right side of the screen holding the
                    ' saved point, or its vertical middle passes that screen's bottom. For
                    ' example, on a 1920-wide screen starting at X 0, a 300-wide window saved at X
                    ' 1700 would end at 2000, so it is moved.
                    X = 10 + System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Left
                    Y = 10 + System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Top
                ElseIf (NowScr.Bounds.X > X) Or (NowScr.Bounds.Y > Y) Then
                    ' The same fallback applies when the saved point lies left of or above the
                    ' chosen screen's origin, which can happen because Screen.FromPoint returns
                    ' the nearest screen for a point outside every monitor.
                    X = 10 + System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Left
                    Y = 10 + System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Top
                End If
            End If
            '////座標のセット
            _mainWindow.Location = New Point(X, Y)
            ' r is passed ByRef, so the caller's record receives the position actually used, and
            ' that is the position saved when saveToFile is True.
            r.IconPointX = X
            r.IconPointY = Y

            ' Both branches also colour _optionsForm and _mainWindow, so those must exist before
            ' this runs; a Nothing reference throws into the catch and the function returns False.
            If Not r.DarkModeFlag Then
                '//ライト配色
                '//表示色
                Me.BackColor = System.Drawing.SystemColors.Control
                Me.ForeColor = System.Drawing.SystemColors.ControlText
                Me.TabPageExpansion.BackColor = System.Drawing.SystemColors.Control
                Me.TabPageExpansion.ForeColor = System.Drawing.SystemColors.ControlText
                Me.TabPageAction.BackColor = System.Drawing.SystemColors.Control
                Me.TabPageAction.ForeColor = System.Drawing.SystemColors.ControlText
                Me.TabPageExpansion.BackColor = System.Drawing.SystemColors.Control
                Me.TabPageExpansion.ForeColor = System.Drawing.SystemColors.ControlText
                Me.PanelTabTitleArea.BackColor = System.Drawing.SystemColors.Control
                Me.ButtonRegist.BackColor = System.Drawing.SystemColors.Control
                Me.ButtonExit.BackColor = System.Drawing.SystemColors.ControlDark
                Me.ButtonStartPath.BackColor = System.Drawing.SystemColors.Control
                Me.ButtonMaintenance.BackColor = System.Drawing.SystemColors.Control
                Me.ButtonOK.BackColor = System.Drawing.SystemColors.Control
                Me.ButtonCancel.BackColor = System.Drawing.SystemColors.Control

                Me._optionsForm.BackColor = System.Drawing.SystemColors.Control
                Me._optionsForm.ForeColor = System.Drawing.SystemColors.ControlText
                Me._optionsForm.ButtonOK.BackColor = System.Drawing.SystemColors.Control
                Me._optionsForm.ButtonCancel.BackColor = System.Drawing.SystemColors.Control

                Me._mainWindow.BackColor = System.Drawing.SystemColors.Control

                Me.TrayContextMenu.BackColor = System.Drawing.SystemColors.Control
                Me.TrayContextMenu.ForeColor = System.Drawing.SystemColors.ControlText

                Me.TrayContextMenu.ShowImageMargin = True
                Me.TrayContextMenu.ShowCheckMargin = False
                ' Setting Renderer to Nothing returns the tray menu to its default renderer,
                ' undoing the MenuRenderer that the dark branch installs.
                Me.TrayContextMenu.Renderer = Nothing
            Else

                '//ダーク配色
                '//表示色
                Me.BackColor = _darkBackColor
                Me.ForeColor = System.Drawing.SystemColors.HighlightText
                Me.TabPageAction.BackColor = _darkBackColor
                Me.TabPageAction.ForeColor = System.Drawing.SystemColors.HighlightText
                Me.TabPageExpansion.BackColor = _darkBackColor
                Me.TabPageExpansion.ForeColor = System.Drawing.SystemColors.HighlightText
                Me.PanelTabTitleArea.BackColor = _darkBackColor
                Me.ButtonRegist.BackColor = System.Drawing.SystemColors.ControlDarkDark
                Me.ButtonExit.BackColor = System.Drawing.SystemColors.ControlDarkDark
                Me.ButtonStartPath.BackColor = System.Drawing.SystemColors.ControlDarkDark
                Me.ButtonMaintenance.BackColor = System.Drawing.SystemColors.ControlDarkDark
                Me.ButtonOK.BackColor = System.Drawing.SystemColors.ControlDarkDark
                Me.ButtonCancel.BackColor = System.Drawing.SystemColors.ControlDarkDark

                Me._optionsForm.BackColor = _darkBackColor
                Me._optionsForm.ForeColor = System.Drawing.SystemColors.HighlightText
                Me._optionsForm.ButtonOK.BackColor = System.Drawing.SystemColors.ControlDarkDark
                Me._optionsForm.ButtonCancel.BackColor = System.Drawing.SystemColors.ControlDarkDark

                Me._mainWindow.BackColor = _darkBackColor

                Me.TrayContextMenu.BackColor = _darkBackColor
                Me.TrayContextMenu.ForeColor = System.Drawing.SystemColors.HighlightText

                Me.TrayContextMenu.ShowImageMargin = True
                Me.TrayContextMenu.ShowCheckMargin = False
                Me.TrayContextMenu.Renderer = New MenuRenderer

            End If

            '//Tray表示
            If r.ShowMode = ModeIcon Then
                ' ModeIcon, and any value other than ModeTasktray, shows the window with the tray
                ' icon hidden; only ModeTasktray hides the window and shows the tray icon with the
                ' Normal resource icon.
                Me.NotifyIconTray.Visible = False
                _mainWindow.Show() 'フォームの表示
            ElseIf r.ShowMode = ModeTasktray Then
                _mainWindow.Hide()
                Me.NotifyIconTray.Icon = My.Resources.Normal
                Me.NotifyIconTray.Visible = True
            Else
                Me.NotifyIconTray.Visible = False
                _mainWindow.Show() 'フォームの表示
            End If

            '//非表示ファイルの設定
            If Not String.IsNullOrEmpty(r.HiddenFileList) Then
                ' Entries are split on semicolons and kept as they are, empty ones included, so
                ' "a;b;" gives three names with the last one empty. An empty or Nothing list
                ' leaves State.HiddenNames as it was.
                Paths = r.HiddenFileList.Split(";"c)
                State.HiddenNames = New String(Paths.Length - 1) {}
                For I = 0 To Paths.Length - 1
                    State.HiddenNames(I) = Paths(I)
                Next
            End If

            '//設定ファイルへの書込み
            If saveToFile Then
                '//セクション設定
                IniList = App.BuildSettingsMap(r)
                ' A failed write only shows message 300; the function still returns True, so the
                ' result does not reveal a save failure.
                If Not Messages.WriteIniSection(State.SettingsFilePath, IniList) Then
                    Messages.ShowMessage(App.GetMessage(300), MessageBoxIcon.Error)
                End If
            End If
            '//
            Return True

        Catch ex As Exception
        End Try

    End Function

    '------------------------------------------------------------
    '<summary>
    '基準パスを除いたパスに含まれる区切り文字の数を取得
    '</summary>
    '------------------------------------------------------------
    Private Function CountOccurrences(ByVal BasePath As String, ByVal FullPath As String) As Integer

        Dim Count As Integer = 0

        Try
            ' Every occurrence of BasePath is removed, not just a leading one, and separators are
            ' then counted by the length difference. For base C:\A and path C:\A\B\c.txt, the
            ' remainder \B\c.txt has length 8 and 6 without separators, giving 2. If Replace
            ' throws, as for a Nothing FullPath or a Nothing or empty BasePath, Count stays 0.
            Dim Work As String = FullPath.Replace(BasePath, "")
            Count = Work.Length - Work.Replace(Path.DirectorySeparatorChar, "").Length
        Catch ex As Exception
        End Try

        Return Count

    End Function

#End Region

#Region "Win32API関数群"

    '------------------------------------------------------------
    '<summary>
    'モニタハンドルの追加
    '</summary>
    '<param name="hMonitor">モニタハンドル</param>
    '------------------------------------------------------------
    '<history>
    '2023/09/09 新規作成
    '------------------------------------------------------------
    Private Function AddHandle(ByVal hMonitor As IntPtr, ByVal Index As Integer) As Boolean

        Dim I As Integer = 0

        With Messages.Native
            Try
                ' The array grows by one slot per call and the new handle goes in the last slot,
                ' so handles stay in call order. The first call, or a failure while resizing,
                ' starts a fresh one-element array, and any earlier handles are lost.
                If IsNothing(.Monitors) Then
                    I = 0
                    ReDim .Monitors(I)
                Else
                    I = .Monitors.Length
                    ReDim Preserve .Monitors(I)
                End If
            Catch ex As Exception
                I = 0
                ReDim .Monitors(I)
            End Try

            .Monitors(I) = hMonitor
        End With

        Return True

    End Function

    '------------------------------------------------------------
    '<summary>
    'モニタのDPI倍率取得
    '</summary>
    '------------------------------------------------------------
    '<history>
    '2023/09/09 新規作成
    '------------------------------------------------------------
    Protected Friend Sub DetectDpiScale()


        Try
            ' Of these fields, only MonitorHandle, DpiX and DpiY are read below; the rest are just
            ' given starting values.
            Dim Info As New MenuConfig.WindowInfo
            Info.IsTopMost = False
            Info.WindowHandle = Nothing
            Info.IsFocused = False
            Info.PositionX = 0
            Info.PositionY = 0
            Info.IsVisible = False
            Info.Width = 0
            Info.Height = 0
            Info.Style = 0
            Info.ExStyle = 0
            Info.ItemId = 0
            Info.Title = ""
            Info.TextBuffer = New StringBuilder(BufferCapacity)
            Info.DpiX = 0UI
            Info.DpiY = 0UI
            Info.WParam = 0UI
            Info.LParam = 0UI
            Info.CursorPoint = Nothing
            Info.MonitorHandle = Nothing
            Info.Flags = Nothing

            ' Scale starts at 1.0, so a failed monitor lookup, a nonzero result from
            ' GetDpiForMonitor, a zero DPI or any exception all leave layout unscaled.
            State.Scale = 1.0F

            Info.MonitorHandle = NativeMethods.MonitorFromWindow(Info.WindowHandle, 2L)
            If Not IsNothing(Info.MonitorHandle) Then
                ' Type 0 asks for the effective DPI. The X and Y results come back in DpiX
                ' and DpiY, and only a zero (S_OK) result is trusted.
                If NativeMethods.GetDpiForMonitor(Info.MonitorHandle, 0, Info.DpiX, Info.DpiY) = 0 Then
                    If Info.DpiY > 0 Then
                        ' 96 DPI is the 100% baseline, so a DpiY of 144 gives a scale of 1.5 and
                        ' 120 gives 1.25; only the vertical DPI is used, and DpiX is ignored.
                        State.Scale = CSng(Info.DpiY / 96)
                    End If
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' The Finally makes sure the base form is disposed even if disposing _components throws;
    ''' _components is disposed only when disposing is True, meaning an explicit Dispose rather than
    ''' finalization.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
