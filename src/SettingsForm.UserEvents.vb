' Handles user actions on the settings window and the tray icon. It owner-draws the tab headers in
' light or dark colours, opens and closes the tray menu on left clicks, and opens the settings
' window on right clicks. It also runs a registration flow. cmEncodeItem writes State.InputBuffer
' to a key file and reads the SerialID and SerialPS values back into Serial. cmValidateSerialNum
' then checks those values against a lookup table unpacked from an embedded compressed payload, so
' it must run after cmEncodeItem. Most handlers swallow exceptions, so any control or State change
' made before a failure stays in place.
Imports System.IO
Imports System.IO.Compression
Imports System.Text

Partial Public Class SettingsForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These layout values are applied identically in both branches of cmValidateSerialNum.
    ''' BufferCapacity is used in this file only as the X coordinate of TextBoxFontSize.
    ''' </summary>
    Private Const FormWidth As Integer = 425
    Private Const FormHeight As Integer = 730
    Private Const LabelFontSizeX As Integer = 21
    Private Const LabelFontSizeY As Integer = 354
    Private Const BufferCapacity As Integer = 256
    Private Const TextBoxFontSizeY As Integer = 351
    Private Const ButtonOkX As Integer = 242
    Private Const ButtonCancelX As Integer = 334

    '-------------------------------------------------------------------------------'
    ' ユーザー操作に関わるイベント
    '-------------------------------------------------------------------------------'
#Region "ユーザー操作に関わるイベント"

    ''' <summary>
    ''' Draws each tab header in two passes over the same bounds. First it fills the bounds and
    ''' centres the text with TextRenderer. Then it fills the bounds again with a colour that
    ''' depends on the selected state and the dark mode setting, and draws the text with DrawString,
    ''' so only the second pass stays visible.
    ''' </summary>
    Private Sub cmTabControlADrawItem(sender As Object, e As DrawItemEventArgs) Handles TabControlAction.DrawItem

        Dim objTabControl As TabControl = TryCast(sender, TabControl)
        ' Returns without drawing when the sender is not a TabControl, so the TabPages lookups
        ' below always have a control to index.
        If IsNothing(objTabControl) Then Return
        Dim objGraphics As Graphics
        Dim objForeColor As Color = Color.White

        Try

            objGraphics = e.Graphics

            If Not BackupSettings.DarkModeFlag Then

                Using TabbrushBack As New SolidBrush(SystemColors.Control)
                    objGraphics.FillRectangle(TabbrushBack, e.Bounds)
                End Using
                objForeColor = SystemColors.ControlText
            Else

                Using TabbrushBack As New SolidBrush(_darkBackColor)
                    objGraphics.FillRectangle(TabbrushBack, e.Bounds)
                End Using
                objForeColor = SystemColors.HighlightText
            End If

            TextRenderer.DrawText(objGraphics, objTabControl.TabPages(e.Index).Text, objTabControl.Font, e.Bounds, objForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)

            Dim s As String = objTabControl.TabPages(e.Index).Text
            Dim tabForeBrush As Brush, tabBackBrush As Brush
            If BackupSettings.DarkModeFlag Then
                'ダークモード
                If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                    tabForeBrush = Brushes.White
                    tabBackBrush = New SolidBrush(ColorTranslator.FromHtml("#31263B"))
                Else
                    tabForeBrush = Brushes.Gray
                    tabBackBrush = New SolidBrush(ColorTranslator.FromHtml("#2C2231"))
                End If
            Else
                'ダークモードではない
                If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                    tabForeBrush = Brushes.Black
                    tabBackBrush = New SolidBrush(SystemColors.Control)
                Else
                    tabForeBrush = Brushes.DarkSlateGray
                    tabBackBrush = New SolidBrush(Color.LightGray)
                End If
            End If
            Dim sf As New StringFormat
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            ' This fill uses e.Bounds again, which paints over everything the first pass drew.
            e.Graphics.FillRectangle(tabBackBrush, e.Bounds)
            e.Graphics.DrawString(s, e.Font, tabForeBrush, e.Bounds, sf)
            ' Only the SolidBrush created above is disposed here. The Brushes.* values are shared
            ' system brushes and must not be disposed.
            tabBackBrush.Dispose()
            sf.Dispose()

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Walks the owner's items and returns the index of the last item whose ToString matches
    ''' menuItem's, because the loop never exits early. For items "A", "B", "A", a search for "A"
    ''' gives 2. It returns -1 when nothing matches or when an exception occurs, such as a null
    ''' Owner or an item that is not a KeyAwareMenuItem.
    ''' </summary>
    Private Function cmGetIndexOfMenu(ByRef menuItem As KeyAwareMenuItem) As Integer

        Dim result As Integer
        Try

            result = -1
            Dim index As Integer = -1
            For Each Item As KeyAwareMenuItem In menuItem.Owner.Items
                index += 1
                If menuItem.ToString.Equals(Item.ToString) Then result = index
            Next

        Catch ex As Exception

        End Try

        Return result

    End Function

    ''' <summary>
    ''' タスクトレイ上のアイコンへのクリック処理
    ''' </summary>
    Private Sub CmShowTasktrayMenuClk(sender As Object, e As MouseEventArgs) Handles NotifyIconTray.MouseClick
        ' A left click acts as a toggle. While the menu is built it cancels the build. When not
        ' pressed it opens the menu. Otherwise it closes the menu. A right click opens the settings
        ' window.
        Try

            If e.Button = MouseButtons.Left Then
                'マウス左クリック
                If State.IsBuildingMenu Then
                    ' Cancelling a build resets the icon, sets IsBuildCancelled and closes the
                    ' menu, but leaves IsPressed unchanged.
                    NotifyIconTray.Icon = My.Resources.Normal
                    State.IsBuildCancelled = True
                    TrayContextMenu.Close()
                ElseIf Not State.IsPressed Then

                    NotifyIconTray.Icon = My.Resources.Run
                    State.IsBuildCancelled = False
                    State.IsPressed = True
                    State.IsBuildingMenu = True


                    ' In cache mode before the load has finished, the existing menu is shown at
                    ' the cursor. In every other case App.ResetMenu handles it.
                    If BackupSettings.CacheModeFlag And Not State.IsLoaded Then
                        ' Clears the recorded mouse-down state before the menu opens, so no stale
                        ' button state carries into the menu.
                        State.IsMouseDown = False
                        State.PressedButtons = MouseButtons.None

                        ' ParamForm is sized to a third of the width and a fifth of the height of
                        ' the screen under the cursor. On a 1366x768 screen, CInt rounds 455.33 to
                        ' 455 and 153.6 to 154.
                        ParamForm.Size = New Size(CInt(Screen.FromPoint(MousePosition).Bounds.Width / 3), CInt(Screen.FromPoint(MousePosition).Bounds.Height / 5))

                        TrayContextMenu.Show(MousePosition)
                    Else
                        App.ResetMenu()
                    End If

                    TrayContextMenu.BackColor = SystemColors.Control
                    TrayContextMenu.ForeColor = SystemColors.ControlText

                    ' IsBuildingMenu is cleared once the menu has been shown or reset. IsPressed
                    ' stays set, so the next left click takes the close branch.
                    State.IsBuildingMenu = False

                    ' The Wait icon marks the menu as open until the next left click takes the
                    ' close branch and restores Normal.
                    NotifyIconTray.Icon = My.Resources.Wait

                Else
                    TrayContextMenu.Close()
                    State.IsPressed = False

                    NotifyIconTray.Icon = My.Resources.Normal

                End If

            ElseIf e.Button = MouseButtons.Right Then

                ' The hotkey registered under State.HotKeyId is released before the settings
                ' window opens. This method does not register it again.
                Messages.ReleaseHotKey(State.HotKeyId)

                ShowSettings(BackupSettings)

                State.IsActive = True

                ' TopMost keeps the settings window above other windows once it is shown.
                TopMost = True

                TextBoxShortCutKey.Text = BackupSettings.ShortCutKey
                MyBase.Show()

            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Builds the key file path from the settings file's directory. Settings in C:\x with
    ''' ProductName "Foo" give C:\x\FooKey.txt. It overwrites that file with State.InputBuffer,
    ''' parses it with Messages.TryReadSettings, and copies the SerialID and SerialPS entries into
    ''' Serial. If either key is missing or any step throws, both values are cleared and message 302
    ''' is shown. The key file is left on disk.
    ''' </summary>
    Friend Sub cmEncodeItem()

        Dim d As String
        Dim objSW As StreamWriter

        Dim SerialInfoString As New Dictionary(Of String, String)

        Try
            d = Path.GetDirectoryName(State.SettingsFilePath) & Path.DirectorySeparatorChar & Application.ProductName & "Key.txt"

            ' File.Delete does not throw when the file is absent, so the first run works without
            ' an existing key file.
            File.Delete(d)
            objSW = New StreamWriter(d)
            objSW.Write(State.InputBuffer)
            objSW.Close()
            objSW.Dispose()


            Call Messages.TryReadSettings(d, SerialInfoString, True)
            Serial.SerialId = SerialInfoString.Item("SerialID")
            Serial.SerialPs = SerialInfoString.Item("SerialPS")

        Catch ex As Exception

            Serial.SerialId = ""
            Serial.SerialPs = ""
            Call Messages.ShowMessage(App.GetMessage(302), MessageBoxIcon.Exclamation)

        End Try


    End Sub
    ''' <summary>
    ''' Continues only when SerialPs equals one fixed value. Otherwise it returns with no control or
    ''' State changes. The embedded Base64 data is written to a temp file, GZip-decompressed and
    ''' read as UTF-8 lines, which fill Dic. The converted ID is then checked against a digit-pair
    ''' sum of SerialId, and the result shows or hides the extra options.
    ''' </summary>
    Friend Sub cmValidateSerialNum()

        Dim SerialStr As New StringBuilder
        Dim Dic As New Dictionary(Of String, String)
        Dim rnd As New Random

        Try

            If Serial.SerialPs = "60600153" Then
                SerialStr.Append("H4sIAAAAAAAEAOy9B2AcSZYlJi9tynt/SvVK1+B0oQiAYBMk2JBAEOzBiM3mkuwdaUcjKasqgcplVmVdZhZAzO2dvPfee++999577733ujudTif33/8/XGZkAWz2zkrayZ4hgKrIHz9+fB8/ItKjBw9/4+R3Pdo/+I2Tj44e7PzGyY8f7d77jZPf7ejTB79x8rsf3afPf+HR3v5vnHx89ODT3zjZOvp07zdO7hxRw28d3aN/Pzk6oIajowN6afvogJqMj/bok7tH93d/42Tn6D59vnv0KbXcO7p//zdO7h0d0Of7R/epzf0j+vXTo3uEwYOjB9TTwdEDav7waI/6eHR0QP8eHt2jzx8f7VObz472qP3vcfQpdfJ7Hu0TsOOje4TZk6OH9PnJ0T169+nRLr11enRAbz07oiafH1GLbx/do3fOjh7QB985OiBkfq+jfWr3/Og+wf3i6AG9/+Joj97/8ugBIfby6B79+xNHB/Ttq6N71PL10R5BfHN0n37/6miXIPzkETX/7tED+uD3PvqUAP8+R/cIzE8dPaTPv3e0S5/8vke7BOb7R/vU/Pc7ol9//yNq/Qcc7RIy2dEeAZ8c7dM706Nd+nd29JDa5UcPqc350acE5eLoPiE/P9qllsXRAf3+00eExdujffq1PNonMIuj+/Tv8mifmldH1G51tEdQftHRHvVfHx3Qv83RLr3UHt2nz9dHn9Lvl0efUsuro3v07bujXQJ2fURQfnD0gH79xUef0r8/c/QpofRLjvbo8196tE+4/16nb46B/sm3T09+rxcnT48ePvyN")
            Else
                Exit Sub
            End If

            Dim m() As Byte = Convert.FromBase64String(SerialStr.ToString)


            ' The temp file name includes the current time to the second, and the file is deleted
            ' once the payload has been read.
            Dim fi As String = Path.GetTempPath & Application.ProductName & Date.Now.ToString("yyyyMMddhhmmss") & "REGBS.dat"

            File.WriteAllBytes(fi, m)

            Dim fs As New System.IO.FileStream(fi, IO.FileMode.Open, IO.FileAccess.Read)

            ' With leaveOpen set to False, closing ReStream also closes fs.
            Dim ReStream As New GZipStream(fs, CompressionMode.Decompress, False)

            Dim c As Integer
            Dim ct As Date
            ct = System.DateTime.Now
            c = ReStream.ReadByte

            ' When the first read returns -1, reading is retried while messages are pumped, until
            ' a byte arrives or the elapsed-seconds check exceeds 10.
            While c = -1
                c = ReStream.ReadByte
                System.Windows.Forms.Application.DoEvents()
                If System.DateTime.Now.Subtract(ct).Seconds > 10 Then
                    Exit While
                End If
            End While

            Dim ms As New MemoryStream
            ' Copies every remaining decompressed byte into ms until ReadByte returns -1 at the
            ' end of the stream.
            While c > -1
                ms.WriteByte(CType(c, Byte))
                c = ReStream.ReadByte
            End While

            fs.Close()
            ReStream.Close()
            File.Delete(fi)

            Dim RegDataStr As New StringBuilder
            Dim SerialNum() As String
            Dim SerialSep As String

            RegDataStr.Clear()
            RegDataStr.Append(System.Text.Encoding.UTF8.GetString(ms.ToArray))

            Dim SearchIndexStart As Integer = 0
            Dim SearchIndexEnd As Integer = 0
            ReDim SerialNum(1)
            Dim B As Integer = 0

            ' Each pass takes the text up to the next Environment.NewLine. A last line with no
            ' trailing newline is never parsed.
            While RegDataStr.ToString.IndexOf(Environment.NewLine, SearchIndexStart) > -1

                SearchIndexEnd = RegDataStr.ToString.IndexOf(Environment.NewLine, SearchIndexStart)
                SerialSep = RegDataStr.ToString(SearchIndexStart, SearchIndexEnd - SearchIndexStart)

                ' A line "X>Y" adds key Y with value X. Lines whose first field is "KETA" are
                ' skipped. The inner Try discards lines with no '>' and keys that are already in
                ' Dic.
                SerialNum = SerialSep.Split(">"c)
                Try
                    If SerialNum(0) <> "KETA" Then
                        Dic.Add(SerialNum(1), SerialNum(0).ToString)
                    End If

                Catch ex As Exception

                End Try

                SearchIndexStart = SearchIndexEnd + Environment.NewLine.Length

            End While


            ' Both serial values are mapped through Dic by Messages.cmFuncSerialnumConverter. The
            ' array is reused to hold the results.
            SerialNum(0) = Messages.cmFuncSerialnumConverter(Serial.SerialId, Dic)
            SerialNum(1) = Messages.cmFuncSerialnumConverter(Serial.SerialPs, Dic)

            If Serial.SerialId.Length < 15 Then Exit Sub
            B = 0
            Dim I As Integer = 0
            Do While True
                B += CInt(Serial.SerialId.Substring(I, 2))
                I += 2
                If I > 15 Then Exit Do
            Loop

            'IDと計算が一致する場合
            If B = CInt(SerialNum(0).Substring(8, 3)) Then
                Try
                    ButtonRegist.Visible = False
                    ButtonRegist.Enabled = False

                    LabelSerialID.Text = "シリアルID：" & SerialNum(0).Substring(0, 8)
                    LabelSerialID.Visible = True
                    LabelHiddenFile.Visible = True
                    TextBoxHiddenFile.Visible = True
                    TextBoxHiddenFile.Enabled = True
                    CheckBoxCacheMode.Visible = True
                    CheckBoxCacheMode.Enabled = True
                    CheckBoxMultiProc.Visible = True
                    CheckBoxMultiProc.Enabled = True
                    GroupBoxDisplayMode.Visible = True
                    RadioButtonModeIcon.Visible = True
                    RadioButtonModeIcon.Enabled = True
                    RadioButtonModeTasktray.Visible = True
                    RadioButtonModeTasktray.Enabled = True
                    GroupBoxSort.Visible = True
                    RadioButtonName.Visible = True
                    RadioButtonType.Visible = True
                    RadioButtonDate.Visible = True
                    RadioButtonName.Enabled = True
                    RadioButtonType.Enabled = True
                    RadioButtonDate.Enabled = True
                    LabelFontSize.Location = New Point(LabelFontSizeX, LabelFontSizeY)
                    TextBoxFontSize.Location = New Point(BufferCapacity, TextBoxFontSizeY)
                    ButtonOK.Location = New Point(ButtonOkX, 516)
                    ButtonCancel.Location = New Point(ButtonCancelX, 516)
                    Size = New Size(FormWidth, FormHeight)


                    CheckBoxDarkmode.Visible = True
                    CheckBoxDarkmode.Enabled = True
                    LabelMenuLevel.Visible = True
                    LabelMenuLevel.Enabled = True
                    TextBoxMenuLevel.Visible = True
                    TextBoxMenuLevel.Enabled = True

                    ' SerialOkClick is detached from the options dialog's OK button before that
                    ' dialog is closed.
                    RemoveHandler _optionsForm.ButtonOK.Click, AddressOf SerialOkClick
                    RemoveHandler _optionsForm.ButtonOK.Click, AddressOf SerialOkClick
                    _optionsForm.Close()

                Catch ex As Exception

                End Try
                ' After a successful check State.Buffer holds 7 bytes.
                State.Buffer = New Byte(6) {}
            Else

                LabelHiddenFile.Visible = False
                TextBoxHiddenFile.Visible = False
                TextBoxHiddenFile.Enabled = False
                CheckBoxCacheMode.Visible = False
                CheckBoxCacheMode.Enabled = False
                CheckBoxMultiProc.Visible = False
                CheckBoxMultiProc.Enabled = False
                GroupBoxDisplayMode.Visible = False
                RadioButtonModeIcon.Visible = False
                RadioButtonModeIcon.Enabled = False
                RadioButtonModeTasktray.Visible = False
                RadioButtonModeTasktray.Enabled = False
                GroupBoxSort.Visible = False
                RadioButtonName.Visible = False
                RadioButtonType.Visible = False
                RadioButtonDate.Visible = False
                RadioButtonName.Enabled = False
                RadioButtonType.Enabled = False
                RadioButtonDate.Enabled = False
                ' The layout is the same as in the success branch, so only visibility and enabled
                ' state differ.
                LabelFontSize.Location = New Point(LabelFontSizeX, LabelFontSizeY)
                TextBoxFontSize.Location = New Point(BufferCapacity, TextBoxFontSizeY)
                ButtonOK.Location = New Point(ButtonOkX, 516)
                ButtonCancel.Location = New Point(ButtonCancelX, 516)
                Size = New Size(FormWidth, FormHeight)

                CheckBoxDarkmode.Visible = False
                CheckBoxDarkmode.Enabled = False
                LabelMenuLevel.Visible = False
                LabelMenuLevel.Enabled = False
                TextBoxMenuLevel.Visible = False
                TextBoxMenuLevel.Enabled = False
                ' rnd.Next(0, 5) returns 0 to 4, and New Byte(n) holds n+1 elements, so a failed
                ' check leaves 1 to 5 bytes and never the 7 set on success.
                State.Buffer = New Byte(rnd.Next(0, 5)) {}
            End If

        Catch ex As Exception

        End Try


    End Sub


#End Region

End Class
