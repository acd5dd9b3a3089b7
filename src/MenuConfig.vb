' Builds, copies, serializes and parses the menu program's settings, and defines nested structures
' for the user settings, the per-run state and window data. ApplyDefaultSettings fills an
' AppSettings value with defaults. BuildSettingsMap flattens an AppSettings value into a
' "tag,name" keyed dictionary. LoadSettings rebuilds an AppSettings value from such a dictionary,
' starting from the defaults and returning to them on any exception. InitRuntimeState resets a
' RuntimeState and derives the settings file path. The class reaches its SettingsForm through the
' reference given to the constructor, and passes menu reset, show and refresh requests to three
' delegate fields that the form must assign first.
Imports System.Text
Imports System.IO
Imports System.Net

''' <summary>
''' Menuの初期化、設定ファイルアクセス処理クラス
''' </summary>
Public Class MenuConfig
    ''' <summary>
    ''' Last folder name of the default menu start folder, which ApplyDefaultSettings places under
    ''' the user's application data folder and product name.
    ''' </summary>
    Friend Const MenuFolderName As String = "MenuFolder"
    Friend Const SerialIdLabel As String = "シリアルID："
    ''' <summary>
    ''' Extra entry written by BuildSettingsMap with the value 99. It has no comma, so LoadSettings
    ''' skips it at its comma check and it never reaches the Select Case.
    ''' </summary>
    Private Const CheckCodeKey As String = "CHECKNCD"
    ''' <summary>
    ''' These delegates come from the form. ResetMenu, InvokeShow and InvokeRefresh call Invoke on
    ''' them directly, so each one must be assigned before its method runs, or the call throws
    ''' NullReferenceException.
    ''' </summary>
    Friend ResetHandler As SettingsForm.InputHook
    Friend ShowHandler As SettingsForm.CallbackHandler
    Friend RefreshHandler As SettingsForm.NotifyHandler

    ''' <summary>
    ''' Owning form, set once in the constructor. It supplies the message helpers, the live
    ''' RuntimeState, the tray context menu and the parameter form used below.
    ''' </summary>
    Private mainForm As SettingsForm
    ''' <summary>
    ''' 開示パスフレーズ(Code)
    ''' </summary>
    Friend Const EncodedTokenA As String = "YOUR_PASSPHRASE_RELEASE"
    ''' <summary>
    ''' 開示パスフレーズ(Debug)
    ''' </summary>
    Friend Const EncodedTokenB As String = "YOUR_PASSPHRASE_DEBUG"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New(ByRef form As SettingsForm)
        ' Only the reference is stored, so later reads through mainForm see the form's current
        ' state rather than a snapshot.
        mainForm = form
    End Sub
    ''' <summary>
    ''' Writes a startup value into each RuntimeState field it names. LastButtons and DragTolerance
    ''' are not assigned, so they keep whatever the passed value held. The structure is passed
    ''' ByRef, so the caller's own value is written in place. If an exception occurs, the fields
    ''' assigned before it keep their new values and no error is reported.
    ''' </summary>
    Friend Sub InitRuntimeState(ByRef state As RuntimeState)
        Dim centerX As Integer
        Dim centerY As Integer
        ' rnd sizes state.Buffer below. Next(0, 5) returns 0 to 4, and a VB array declaration
        ' gives the upper bound, so the buffer holds 1 to 5 zeroed bytes; a draw of 3 gives a
        ' four-byte array.
        Dim rnd As New Random
        Try
            'スタートアップ情報の初期化
            state.IsActive = False
            'SerialID情報の初期化
            state.HotKeyId = 1
            state.InputBuffer = ""
            'SerialPS情報の初期化
            state.Buffer = New Byte(rnd.Next(0, 5)) {}
            state.Scale = 1.0F
            'ShortCutKey情報の初期化
            state.IsBuildingMenu = False
            state.IsBuildCancelled = False
            state.IsPressed = False
            'マウスアクション
            state.IsMouseDown = False
            state.PressedButtons = MouseButtons.None
            'MainFormLoc情報の初期化
            centerX = Screen.GetWorkingArea(New Point(0, 0)).Width \ 2
            centerY = Screen.GetWorkingArea(New Point(0, 0)).Height \ 2
            state.AnchorPoint = New Point(centerX, centerY)
            state.CursorPoint = New Point(centerX, centerY)
            'mainProcess情報の初期化
            state.ViewMode = 0
            state.IsLoaded = False
            ' HiddenNames starts as a one-element array holding Nothing until LoadSettings reads a
            ' HiddenFile entry. The settings file path below is the ApplicationData folder, then
            ' the product name, then the executable's name without extension followed by
            ' "Env.dat"; an executable named Menu.exe gives MenuEnv.dat.
            state.HiddenNames = New String(0) {}
            'Envファイルのアドレスを導く
            state.SettingsFilePath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) _
                & Path.DirectorySeparatorChar & Application.ProductName _
                & Path.DirectorySeparatorChar & Path.GetFileNameWithoutExtension(Application.ExecutablePath) & "Env.dat"

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Writes a default into every AppSettings field. LoadSettings calls it before reading, so any
    ''' key missing from the map keeps its default, and calls it again in its catch block to drop a
    ''' partly read map.
    ''' </summary>
    Friend Sub ApplyDefaultSettings(ByRef settings As AppSettings)
        'StartUp情報の初期化
        settings.StartUpFlag = False
        settings.ShortCutKeyFlag = False
        'ショートカットキー情報の初期化
        settings.ShortCutKey = ""
        'スタート地点情報の初期化
        settings.StartPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) _
            & Path.DirectorySeparatorChar & Application.ProductName _
            & Path.DirectorySeparatorChar & MenuFolderName
        'すべてのファイルを表示情報の初期化
        settings.ShowAllFlag = True
        '拡張子を表示しない
        settings.ExtHiddenFlag = False
        'FontSizeの初期化
        settings.FontSize = 9
        '閉じた階層も全てキャッシュする
        settings.CacheModeFlag = False
        'フォルダ毎に別プロセスで起動する
        settings.MultiProcFlag = False
        '非表示リストの初期化
        settings.HiddenFileList = "thumbs.db;desktop.ini;"
        'ダークモードフラグを初期化
        settings.DarkModeFlag = False
        'ShowModeの初期化
        settings.ShowMode = SettingsForm.ModeIcon
        'MenuLevelの初期化
        settings.MenuLevel = 7
        'ファイルソートモードを初期化
        settings.FileSort = SettingsForm.SortByName
        'MiniIconPointの初期化
        settings.IconPointX = 10 + Screen.PrimaryScreen.WorkingArea.Left
        ' Together with X above, the mini icon starts 10 pixels in from the top-left corner of the
        ' primary screen's working area. With a 40-pixel taskbar across the top, Y becomes 50.
        settings.IconPointY = 10 + Screen.PrimaryScreen.WorkingArea.Top
        'シリアルID,SerialPSの初期化
        settings.SerialId = ""
        settings.SerialPs = ""
    End Sub
    ''' <summary>
    ''' Copies the AppSettings fields one at a time from source into the caller's target. Because
    ''' the copy follows an explicit field list, a field added to AppSettings must also be added
    ''' here, in ApplyDefaultSettings, BuildSettingsMap and LoadSettings, or that path drops it.
    ''' </summary>
    Friend Sub CopySettings(ByVal source As AppSettings, ByRef target As AppSettings)
        target.StartUpFlag = source.StartUpFlag
        target.ShortCutKeyFlag = source.ShortCutKeyFlag
        target.ShortCutKey = source.ShortCutKey
        target.StartPath = source.StartPath
        target.ShowAllFlag = source.ShowAllFlag
        target.ExtHiddenFlag = source.ExtHiddenFlag
        target.FontSize = source.FontSize
        target.CacheModeFlag = source.CacheModeFlag
        target.MultiProcFlag = source.MultiProcFlag
        target.HiddenFileList = source.HiddenFileList
        target.FileSort = source.FileSort
        target.DarkModeFlag = source.DarkModeFlag
        target.ShowMode = source.ShowMode
        target.MenuLevel = source.MenuLevel
        target.IconPointX = source.IconPointX
        target.IconPointY = source.IconPointY
        target.SerialId = source.SerialId
        target.SerialPs = source.SerialPs
    End Sub
    ''' <summary>
    ''' Flattens settings into a dictionary whose keys are a type tag and a name joined by a comma.
    ''' ST marks text, BL marks Booleans converted by mainForm.Messages.Native.BoolToString, and IN
    ''' marks integers converted with ToString. LoadSettings selects on the name after the comma. If
    ''' anything throws, the partly filled dictionary is cleared, so an empty result signals
    ''' failure.
    ''' </summary>
    Friend Function BuildSettingsMap(ByVal settings As AppSettings) As Dictionary(Of String, String)
        Dim retKeyPair As New Dictionary(Of String, String)
        Try
            With mainForm.Messages.Native
                ' Product name and version go in first. LoadSettings uses them to reject a map
                ' from another product and to warn when the saved version differs from the running
                ' one.
                retKeyPair.Add("ST,Software", Application.ProductName)
                retKeyPair.Add("ST,Version", Application.ProductVersion)

                ' Dictionary.Add throws on a duplicate key, and that sends execution to the catch
                ' block, which empties the whole map. Every key added here must therefore be
                ' distinct.
                retKeyPair.Add("BL,StartUpFlg", .BoolToString(settings.StartUpFlag))
                retKeyPair.Add("BL,ShortCutKeyFlg", .BoolToString(settings.ShortCutKeyFlag))
                retKeyPair.Add("ST,ShortCutKey", settings.ShortCutKey)
                retKeyPair.Add("ST,StartPath", settings.StartPath)
                retKeyPair.Add("BL,ShowAllFlg", .BoolToString(settings.ShowAllFlag))
                retKeyPair.Add("BL,ExtHiddenFlg", .BoolToString(settings.ExtHiddenFlag))
                retKeyPair.Add("IN,FontSize", settings.FontSize.ToString)
                retKeyPair.Add("BL,CacheModeFlg", .BoolToString(settings.CacheModeFlag))
                retKeyPair.Add("BL,MultiProcFlg", .BoolToString(settings.MultiProcFlag))
                retKeyPair.Add("ST,HiddenFile", settings.HiddenFileList)
                retKeyPair.Add("IN,FileSort", settings.FileSort.ToString)
                retKeyPair.Add("BL,DarkmodeFlg", .BoolToString(settings.DarkModeFlag))
                retKeyPair.Add("IN,ShowMode", settings.ShowMode.ToString)
                retKeyPair.Add("IN,MenuLevel", settings.MenuLevel.ToString)
                retKeyPair.Add("IN,IconPointX", settings.IconPointX.ToString)
                retKeyPair.Add("IN,IconPointY", settings.IconPointY.ToString)
                retKeyPair.Add("ST,SerialID", settings.SerialId)
                retKeyPair.Add("ST,SerialPS", settings.SerialPs)

                retKeyPair.Add(CheckCodeKey, "99")
            End With
        Catch ex As Exception
            retKeyPair.Clear()
        End Try
        Return retKeyPair
    End Function
    ''' <summary>
    ''' Parses a dictionary in BuildSettingsMap's format back into AppSettings. Defaults are applied
    ''' first, then each key is handled by the name after its comma. The type tag is not checked,
    ''' and names not listed below are ignored. Numeric fields are clamped or reset into fixed
    ''' ranges. StartPath, the Boolean flags and the serial values are HTML-decoded before use.
    ''' </summary>
    Friend Function LoadSettings(ByVal settingsMap As Dictionary(Of String, String)) As AppSettings
        Dim retMyDT As New AppSettings
        Dim keySet() As String = New String(1) {}
        Dim decodeStr As String
        ' The running product's major and minor numbers are the reference for the Version case.
        ' Build and revision numbers are never compared.
        Dim curV As New Version(Application.ProductVersion)
        Dim iniV As Version = Nothing
        Dim iniMjV As Integer = curV.Major
        Dim iniMiV As Integer = curV.Minor
        Try
            Call ApplyDefaultSettings(retMyDT)
            Dim inMajV As Integer
            Dim inMiV As Integer
            With mainForm.Messages.Native
                For Each rec As String In settingsMap.Keys
                    ' Keys with no comma, such as CHECKNCD, are skipped. A key with two or more
                    ' commas is still matched only on the part between the first and second comma.
                    If rec.IndexOf(",") < 0 Then Continue For
                    keySet = rec.Split(New Char() {","c})
                    Select Case keySet(1)
                        Case "Software"
                            ' A mismatch throws, so the loop stops there and the result falls back
                            ' to pure defaults.
                            If Not settingsMap(rec) = Application.ProductName Then
                                Throw New ApplicationException(mainForm.App.GetMessage(305))
                            End If
                        Case "Version"
                            If Not String.IsNullOrEmpty(settingsMap(rec)) Then
                                ' Major numbers are compared first, and minor numbers only when
                                ' the majors are equal. When running 2.3, a saved 3.0 or 2.5 shows
                                ' message 210 (saved by a newer version), 1.9 or 2.1 shows 211
                                ' (older), and 2.3.7 shows nothing. A version that fails to parse
                                ' is passed over without a message.
                                If Version.TryParse(settingsMap(rec), iniV) Then
                                    inMajV = iniV.Major
                                    inMiV = iniV.Minor
                                    If inMajV > iniMjV Then
                                        mainForm.Messages.ShowMessage(mainForm.App.GetMessage(210), MessageBoxIcon.Exclamation)
                                    ElseIf inMajV < iniMjV Then
                                        mainForm.Messages.ShowMessage(mainForm.App.GetMessage(211), MessageBoxIcon.Exclamation)
                                    ElseIf inMiV > iniMiV Then
                                        mainForm.Messages.ShowMessage(mainForm.App.GetMessage(210), MessageBoxIcon.Exclamation)
                                    ElseIf inMiV < iniMiV Then
                                        mainForm.Messages.ShowMessage(mainForm.App.GetMessage(211), MessageBoxIcon.Exclamation)
                                    End If
                                End If
                            Else
                                Throw New ApplicationException(mainForm.App.GetMessage(306))
                            End If
                        Case "StartUpFlg"
                            ' HtmlDecode turns entities such as &amp; back into characters, and
                            ' text without entities passes through unchanged. The decoded text is
                            ' then converted to a Boolean by Messages.Native.StringToBool.
                            decodeStr = WebUtility.HtmlDecode(settingsMap(rec))
                            retMyDT.StartUpFlag = .StringToBool(decodeStr)
                        Case "ShortCutKeyFlg"
                            decodeStr = WebUtility.HtmlDecode(settingsMap(rec))
                            retMyDT.ShortCutKeyFlag = .StringToBool(decodeStr)
                        Case "ShortCutKey"
                            ' An empty value keeps the default empty key. Unlike StartPath, this
                            ' value is not HTML-decoded.
                            If Not String.IsNullOrEmpty(settingsMap(rec)) Then
                                retMyDT.ShortCutKey = settingsMap(rec)
                            End If
                        Case "StartPath"
                            decodeStr = WebUtility.HtmlDecode(settingsMap(rec))
                            ' Only a rooted path replaces the default. A relative value such as
                            ' "Menu" is ignored and the ApplicationData-based path stays.
                            If Path.IsPathRooted(decodeStr) Then retMyDT.StartPath = decodeStr
                        Case "ShowAllFlg"
                            decodeStr = WebUtility.HtmlDecode(settingsMap(rec))
                            retMyDT.ShowAllFlag = .StringToBool(decodeStr)
                        Case "ExtHiddenFlg"
                            decodeStr = WebUtility.HtmlDecode(settingsMap(rec))
                            retMyDT.ExtHiddenFlag = .StringToBool(decodeStr)
                        Case "FontSize"
                            ' Font size is clamped to 1..9999, so 0 becomes 1 and 12000 becomes
                            ' 9999. Empty text sets 9, and non-numeric text leaves the default,
                            ' which is also 9.
                            If Not String.IsNullOrEmpty(settingsMap(rec)) Then
                                If IsNumeric(settingsMap(rec)) Then
                                    Dim fsize As Integer = Integer.Parse(settingsMap(rec))
                                    If fsize < 1 Then
                                        retMyDT.FontSize = 1
                                    ElseIf 9999 < fsize Then
                                        retMyDT.FontSize = 9999
                                    Else
                                        retMyDT.FontSize = fsize
                                    End If
                                End If
                            Else
                                'デフォルト、MiddleSize
                                retMyDT.FontSize = 9
                            End If
                        Case "CacheModeFlg"
                            decodeStr = WebUtility.HtmlDecode(settingsMap(rec))
                            retMyDT.CacheModeFlag = .StringToBool(decodeStr)
                        Case "MultiProcFlg"
                            decodeStr = WebUtility.HtmlDecode(settingsMap(rec))
                            retMyDT.MultiProcFlag = .StringToBool(decodeStr)
                        Case "FileSort"
                            ' FileSort must be 0, 1 or 2, and any other number, such as 5 or -1,
                            ' becomes 0. Empty or non-numeric text keeps the default set by
                            ' ApplyDefaultSettings.
                            If Not String.IsNullOrEmpty(settingsMap(rec)) Then
                                If IsNumeric(settingsMap(rec)) Then
                                    retMyDT.FileSort = CInt(settingsMap(rec))
                                    If retMyDT.FileSort < 0 Or retMyDT.FileSort > 2 Then retMyDT.FileSort = 0
                                End If
                            End If
                        Case "DarkmodeFlg"
                            decodeStr = WebUtility.HtmlDecode(settingsMap(rec))
                            retMyDT.DarkModeFlag = .StringToBool(decodeStr)

                        Case "ShowMode"
                            ' ShowMode accepts only 0 or 1, and other numbers become 0. Empty or
                            ' non-numeric text keeps the SettingsForm.ModeIcon default.
                            If Not String.IsNullOrEmpty(settingsMap(rec)) Then
                                If IsNumeric(settingsMap(rec)) Then
                                    retMyDT.ShowMode = CInt(settingsMap(rec))
                                    If retMyDT.ShowMode < 0 Or retMyDT.ShowMode > 1 Then retMyDT.ShowMode = 0
                                End If
                            End If
                        Case "MenuLevel"
                            ' Menu depth is clamped to 1..126, so 200 becomes 126 and -3 becomes
                            ' 1. Empty text sets 7, and non-numeric text keeps the default of 7.
                            If Not String.IsNullOrEmpty(settingsMap(rec)) Then
                                If IsNumeric(settingsMap(rec)) Then
                                    Dim mlevel As Integer = Integer.Parse(settingsMap(rec))
                                    If mlevel < 1 Then
                                        retMyDT.MenuLevel = 1
                                    ElseIf 126 < mlevel Then
                                        retMyDT.MenuLevel = 126
                                    Else
                                        retMyDT.MenuLevel = mlevel
                                    End If
                                End If
                            Else
                                'デフォルト
                                retMyDT.MenuLevel = 7
                            End If

                        Case "HiddenFile"
                            ' The raw list is stored unchanged and also split on semicolons
                            ' directly into the form's live RuntimeState.HiddenNames. That write
                            ' stays even if a later key sends the load to the catch block. The
                            ' default "thumbs.db;desktop.ini;" splits into three names, the last
                            ' an empty string; an empty value gives one empty name.
                            retMyDT.HiddenFileList = settingsMap(rec)
                            Dim files() As String = settingsMap(rec).Split(New Char() {";"c})
                            mainForm.State.HiddenNames = New String(files.Length - 1) {}
                            For i As Integer = 0 To files.Length - 1
                                mainForm.State.HiddenNames(i) = files(i)
                            Next

                        Case "IconPointX"
                            If Not String.IsNullOrEmpty(settingsMap(rec)) Then
                                If IsNumeric(settingsMap(rec)) Then
                                    ' Values below 1 are raised to 1, so -50 becomes 1. No upper
                                    ' bound is applied.
                                    retMyDT.IconPointX = CInt(settingsMap(rec))
                                    If retMyDT.IconPointX < 1 Then retMyDT.IconPointX = 1
                                End If
                            End If

                        Case "IconPointY"
                            If Not String.IsNullOrEmpty(settingsMap(rec)) Then
                                If IsNumeric(settingsMap(rec)) Then
                                    ' Same lower bound of 1 as IconPointX, and again no upper
                                    ' bound.
                                    retMyDT.IconPointY = CInt(settingsMap(rec))
                                    If retMyDT.IconPointY < 1 Then retMyDT.IconPointY = 1
                                End If
                            End If

                        Case "SerialID"
                            ' Both serial values are HTML-decoded and stored without any format
                            ' check.
                            decodeStr = WebUtility.HtmlDecode(settingsMap(rec))
                            retMyDT.SerialId = decodeStr
                        Case "SerialPS"
                            decodeStr = WebUtility.HtmlDecode(settingsMap(rec))
                            retMyDT.SerialPs = decodeStr

                    End Select
                Next
            End With

        Catch ex As Exception
            ' Any exception in the loop, including the product-name and empty-version checks, is
            ' shown, then every value read so far is thrown away and pure defaults are returned.
            mainForm.Messages.ShowMessage(ex.Message, MessageBoxIcon.Exclamation)
            Call ApplyDefaultSettings(retMyDT)
        End Try
        Return retMyDT
    End Function
    ''' <summary>
    ''' Returns UI text for a message number. The text is Japanese when the current input language's
    ''' culture is "ja" and English otherwise, so it follows the keyboard input language rather than
    ''' the UI culture. Numbers fall into groups: 1–3 action captions, 100–121 setting descriptions,
    ''' 200–212 warnings and prompts, 300–306 errors, and 777 a thank-you. Any other number, and 0,
    ''' return an empty string.
    ''' </summary>
    Friend Function GetMessage(ByVal messageNo As Integer) As String
        Dim retStr As String = ""
        If Application.CurrentInputLanguage.Culture.TwoLetterISOLanguageName = "ja" Then
            Select Case messageNo
                Case 0
                    retStr = ""
                Case 1
                    retStr = "パラメータを指定して実行"
                Case 2
                    retStr = "管理者として実行"
                Case 3
                    retStr = "ファイルの場所を開く"
                Case 100
                    retStr = "スタートアップにショートカットを作成し、ログイン時に起動します。"
                Case 101
                    retStr = "割当キーから実行できるようにします。"
                Case 102
                    retStr = "実行に使う割当てキーを設定します。" & Environment.NewLine & "修飾キー([Shift]等）と組合わせて入力してください。"
                Case 103
                    retStr = "メニューとして表示する親フォルダを設定します。"
                Case 104
                    retStr = "起点フォルダを参照ダイアログから設定します。"
                Case 105
                    retStr = "起点フォルダを開いてフォルダ／ファイルを追加・削除します。"
                Case 106
                    retStr = "全てのファイルを表示します。"
                Case 107
                    retStr = "「ABC.txt」を「ABC」のように表示します。"
                Case 108
                    retStr = "他のユーザが実行中でも起動できます。" & Environment.NewLine & "同一ユーザでも制限なく起動できるので注意が必要です。"
                Case 109
                    retStr = "メニューに表示させたくない完全一致リストです。" & Environment.NewLine & "ファイル名やフォルダ名をセミコロン「;」区切りで列挙します。"
                Case 110
                    retStr = "設定した内容で機能します。"
                Case 111
                    retStr = "変更内容を取消して設定画面を閉じます。"
                Case 112
                    retStr = "変更中の内容は破棄して本ソフトを終了します。"
                Case 113
                    retStr = "製品登録して制限を解除します。" & Environment.NewLine & "登録にはシリアルコードが必要です。"
                Case 114
                    retStr = "メニューの起点フォルダーを選択します。"
                Case 115
                    retStr = "メニューアイテムの並び順を設定します。"
                Case 116
                    retStr = "黒を基調にしたデザインにします。"
                Case 117
                    retStr = "メニュー階層の最大数を設定します。"
                Case 118
                    retStr = "メニューの文字の大きさを設定します。"
                Case 119
                    retStr = "2回目以降のメニュー表示が高速化します。" & Environment.NewLine & "メニューアイテムを追加・変更・削除をしたら、" & Environment.NewLine & "設定画面で決定して反映してください。"
                Case 120
                    retStr = "デスクトップ上にボタン型アイコンが表示されます。" & Environment.NewLine & "左クリックでメニュー表示、右クリックで設定画面を表示します。"
                Case 121
                    retStr = "タスクトレイにアイコンが表示されます。" & Environment.NewLine & "Windowsの設定で時計の横やトグルメニュー内に配置できます。" & Environment.NewLine & "左クリックでメニュー表示、右クリックで設定画面を表示します。"
                Case 200
                    retStr = "スタートアップの登録に失敗しました。"
                Case 201
                    retStr = "割当キーが未入力です。"
                Case 202
                    retStr = "主キーのみでは登録できません。" & Environment.NewLine & "修飾キー([Shift]等)と組合わせてください。"
                Case 203
                    retStr = "割当キーの登録に失敗しました。"
                Case 204
                    retStr = "メニューの起点フォルダに無効な設定値です。"
                Case 205
                    retStr = "メニューの起点フォルダに存在しないパスが設定されています。" & Environment.NewLine & "フォルダーを作成しますか？"
                Case 206
                    retStr = "フォントサイズに無効な設定値です。"
                Case 207
                    retStr = "スタートアップの削除に失敗しました。"
                Case 208
                    retStr = "メニューの起点フォルダに存在しないパスが設定されています。" & Environment.NewLine & "既定のパスを設定しますか？"
                Case 209
                    retStr = "最大階層数に無効な設定値です。"
                Case 210
                    retStr = "設定ファイルが使用ソフトウェアより新しいバージョンで保存されています。" & Environment.NewLine & "設定画面で決定ボタンを押すと、新しいバージョンの設定の一部が失われる可能性があります。"
                Case 211
                    retStr = "設定ファイルが使用ソフトウェアより古いバージョンで保存されています。" & Environment.NewLine
                Case 212
                    retStr = "キャッシュ作成処理が中断されました。" & Environment.NewLine & "再作成するには設定画面で決定を押してください。" & Environment.NewLine & "※共通：メニュー処理中に再度メニュー処理が入ると処理中断になります。"
                Case 300
                    retStr = "設定ファイルの書込みに失敗しました。"
                Case 301
                    retStr = "設定ファイルの読込みに失敗しました。"
                Case 302
                    retStr = "製品登録にエラーが発生しました。"
                Case 303
                    retStr = "メモリーが不足しています。" & Environment.NewLine & "処理を中断しました。"
                Case 304
                    retStr = "起動に失敗しました。"
                Case 305
                    retStr = "異なるソフトウェアの設定ファイルです。"
                Case 306
                    retStr = "バージョン番号が不正です。"
                Case 777
                    retStr = "ありがとうございます！"
                Case Else
                    retStr = ""
            End Select
        Else
            ' Each number must appear in both branches. A number added to only one branch returns
            ' an empty string in the other language.
            Select Case messageNo
                Case 0
                    retStr = ""
                Case 1
                    retStr = "Execute with a parameter."
                Case 2
                    retStr = "Performs as an administrator."
                Case 3
                    retStr = "Opens the file location."
                Case 100
                    retStr = "The short cut is made for the start-up" & Environment.NewLine & "The next time starts automatically."
                Case 101
                    retStr = "A shortcut-key is used."
                Case 102
                    retStr = "The shortcut key is registered." & Environment.NewLine & "Please push a main key while previously pushing the modification key."
                Case 103
                    retStr = "The folder displayed on a menu is set up."
                Case 104
                    retStr = "A folder is chosen."
                Case 105
                    retStr = "A folder is opened and managed."
                Case 106
                    retStr = "All the files are displayed."
                Case 107
                    retStr = """ABC.txt"" is displayed as ""ABC"""
                Case 108
                    retStr = "Even if other users start software, it is possible to start. " & Environment.NewLine & "One user starts some it software. It is a problem."
                Case 109
                    retStr = "It is a full match list for undisplayed." & Environment.NewLine & "It divides and enumerates by semicolon(;)."
                Case 110
                    retStr = "OK"
                Case 111
                    retStr = "Cancel"
                Case 112
                    retStr = "The content under the edit is annulled." & Environment.NewLine & "Software is exit."
                Case 113
                    retStr = "Restriction is canceled after registering." & Environment.NewLine & "A serial code is required."
                Case 114
                    retStr = "The first folder displayed on a menu is chosen."
                Case 115
                    retStr = "Set the order of the menu items."
                Case 116
                    retStr = "The design is based on black."
                Case 117
                    retStr = "Sets the maximum number of menu levels."
                Case 118
                    retStr = "Sets the font size for the menu items."
                Case 119
                    retStr = "Speeds up displaying the menu after the first time." & Environment.NewLine & "If you add, edit, or delete menu items," & Environment.NewLine & "apply changes in settings to reflect them."
                Case 120
                    retStr = "Displays a button icon on the desktop." & Environment.NewLine & "Left-click to open the menu, and right-click to open settings."
                Case 121
                    retStr = "Displays an icon in the system tray." & Environment.NewLine & "You can place it next to the clock or in the overflow menu in Windows settings." & Environment.NewLine & "Left-click to open the menu, and right-click to open settings."
                Case 200
                    retStr = "Registration to the start-up failed."
                Case 201
                    retStr = "Please input the shortcut-key."
                Case 202
                    retStr = "A main key alone cannot be registered." & Environment.NewLine & "It combines with the modification key."
                Case 203
                    retStr = "The registration of the shortcut-key failed."
                Case 204
                    retStr = "Folder specification : It is an invalid preset value."
                Case 205
                    retStr = "Folder specification : It is the path specification not existing." & Environment.NewLine & "May I create a folder ?"
                Case 206
                    retStr = "Font-size : It is an invalid preset value."
                Case 207
                    retStr = "Failed to delete the startup."
                Case 208
                    retStr = "Folder specification : It Is the path specification not existing." & Environment.NewLine & "Do you want to set a default path?"
                Case 209
                    retStr = "Invalid setting value for maximum number of layers."
                Case 210
                    retStr = "The configuration file was saved using a newer version of the software." & Environment.NewLine & "Pressing the 決定 button on the settings screen may result in the loss of some settings from the new version."
                Case 211
                    retStr = "The configuration file was saved using an older version of the software." & Environment.NewLine
                Case 212
                    retStr = "The cache creation process was interrupted." & Environment.NewLine & "To recreate it, press the 決定 button on the settings screen." & Environment.NewLine & "*Note: If another menu process is triggered while a menu" & Environment.NewLine & "process is running, the process will be interrupted."
                Case 300
                    retStr = "Writing the configuration file failed."
                Case 301
                    retStr = "Reading the configuration file failed."
                Case 302
                    retStr = "Registration of a product has an error."
                Case 303
                    retStr = "Memories are insufficient." & Environment.NewLine & "Processing was suspended."
                Case 304
                    retStr = "It cannot start."
                Case 305
                    retStr = "These are configuration files for different software."
                Case 306
                    retStr = "The version number is invalid."
                Case 777
                    retStr = "Thank you."
                Case Else
                    retStr = ""
            End Select
        End If
        Return retStr
    End Function
    ''' <summary>
    ''' Runs the form-supplied ShowHandler synchronously; what happens is decided entirely by that
    ''' delegate.
    ''' </summary>
    Friend Sub InvokeShow()
        ShowHandler.Invoke()
    End Sub

    ''' <summary>
    ''' IconFlgをタスクトレイに格納
    ''' </summary>
    Friend Sub InvokeRefresh()
        ' Runs the form-supplied RefreshHandler synchronously, in the same way as InvokeShow.
        RefreshHandler.Invoke()
    End Sub

    ''' <summary>
    ''' コンテキストメニューを作成する
    ''' </summary>
    Friend Sub ResetMenu()
        '*************************************************
        '第1階層の作成
        '*************************************************
        'メニュークリックを可能にする
        mainForm.State.IsMouseDown = False
        mainForm.State.PressedButtons = MouseButtons.None
        'メニューのコンテキストメニューをクリア
        mainForm.ParamForm.Size = New Size(CInt(Screen.FromPoint(Control.MousePosition).Bounds.Width / 3), CInt(Screen.FromPoint(Control.MousePosition).Bounds.Height / 5))
        ' The parameter form above is sized to a third of the width and a fifth of the height of
        ' the screen under the cursor. A 1920x1080 screen gives 640x216, and CInt rounds 1366/3 to
        ' 455. The tray items are cleared before ResetHandler runs, so the handler builds the menu
        ' from empty instead of adding to the old items.
        mainForm.TrayContextMenu.Items.Clear()
        ResetHandler.Invoke()
    End Sub

    ''' <summary>
    ''' Value type grouping a window handle with its focus, position, size, styles, topmost flag,
    ''' title, DPI values, message parameters, cursor point and monitor handle. TextBuffer is a
    ''' reference, so copies of this structure share one StringBuilder.
    ''' </summary>
    Friend Structure WindowInfo
        Public WindowHandle As IntPtr
        Public IsFocused As Boolean
        Public PositionX As Integer
        Public PositionY As Integer
        Public IsVisible As Boolean
        Public Width As Integer
        Public Height As Integer
        Public Style As Integer
        Public ExStyle As Integer
        Public IsTopMost As Boolean
        Public ItemId As Integer
        Public Title As String
        Public TextBuffer As StringBuilder
        Public DpiX As UInteger
        Public DpiY As UInteger
        Public WParam As UInteger
        Public LParam As UInteger
        Public CursorPoint As Point
        Public MonitorHandle As IntPtr
        Public Flags As NativeMethods.DpiContext
    End Structure

    ''' <summary>
    ''' User settings that are written and read through the dictionary format. Each field has one
    ''' key in BuildSettingsMap and one case in LoadSettings, which enforces the ranges: FontSize
    ''' 1–9999, MenuLevel 1–126, FileSort 0–2, ShowMode 0–1, and icon coordinates of at least 1.
    ''' </summary>
    Friend Structure AppSettings
        Public StartUpFlag As Boolean
        Public ShortCutKeyFlag As Boolean
        Public ShortCutKey As String
        Public StartPath As String
        Public ShowAllFlag As Boolean
        Public ExtHiddenFlag As Boolean
        Public FontSize As Integer
        Public CacheModeFlag As Boolean
        Public MultiProcFlag As Boolean
        Public HiddenFileList As String
        Public FileSort As Integer
        Public DarkModeFlag As Boolean
        Public ShowMode As Integer
        Public MenuLevel As Integer
        Public IconPointX As Integer
        Public IconPointY As Integer
        Public SerialId As String
        Public SerialPs As String
    End Structure

    ''' <summary>
    ''' Per-run state that is not written to the settings map. InitRuntimeState fills it, and
    ''' LoadSettings also rewrites HiddenNames. As a structure it is copied on assignment, so
    ''' InitRuntimeState takes it ByRef to write the caller's own value.
    ''' </summary>
    Friend Structure RuntimeState
        Public IsActive As Boolean
        Public HotKeyId As Short
        Public InputBuffer As String
        Public Buffer As Byte()
        Public Scale As Single
        Public IsBuildingMenu As Boolean
        Public IsBuildCancelled As Boolean
        Public IsPressed As Boolean
        Public IsMouseDown As Boolean
        Public PressedButtons As MouseButtons
        Public AnchorPoint As Point
        Public CursorPoint As Point
        Public LastButtons As MouseButtons
        Public DragTolerance As Point
        Public ViewMode As Integer
        Public IsLoaded As Boolean
        Public HiddenNames As String()
        Public SettingsFilePath As String
    End Structure
End Class
