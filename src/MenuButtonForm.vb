' A borderless-looking tool window that holds one button sized to nearly fill it. On load it sets
' up a tooltip for that button, with text chosen by the current input language. Resizing the form
' keeps the button 3 pixels smaller in each direction. ApplyScale sets both sizes from the screen
' width divided by the given scale. Exceptions in loading, text lookup and scaling are caught and
' ignored.
Partial Public Class MenuButtonForm
    ''' <summary>
    ''' Extended style bit that makes a Win32 tool window, which gets no taskbar button.
    ''' </summary>
    Private Const WS_EX_TOOLWINDOW As Integer = &H80

    Private Sub MenuButtonForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            With ToolTipBtn
                .UseFading = True   'フェード効果
                .UseAnimation = True    'アニメーション効果
                .ToolTipTitle = Application.ProductName
                .InitialDelay = 1200 'ToolTipが表示されるまでの時間
                .ReshowDelay = 700 'ToolTipが再表示されるまでの時間
                .AutoPopDelay = 12000 'ToolTipを表示する時間

                ' Only index 100 has text in either language; any other index gives an empty
                ' tooltip.
                .SetToolTip(Me.ButtonRun, GetTooltipText(100))
            End With
        Catch ex As Exception
            'キャッチしたエラーの処理
        End Try

    End Sub

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' The base styles are kept and only the tool-window bit is added.
            cp.ExStyle = cp.ExStyle Or WS_EX_TOOLWINDOW
            Return cp
        End Get
    End Property

    Private Sub MenuButtonForm_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        ButtonRun.Size = New Size(Size.Width - 3, Size.Height - 3)
    End Sub

    '言語ごとのツールチップ文字設定
    Friend Function GetTooltipText(index As Integer) As String
        ' This empty value is what comes back if an exception occurs before a case assigns a
        ' result.
        GetTooltipText = ""
        Try
            'システムのカレント言語が日本語の時
            If Application.CurrentInputLanguage.Culture.TwoLetterISOLanguageName = "ja" Then
                Select Case index
                    Case 0
                    Case 100
                        GetTooltipText = "左クリック = メニュー開閉 ／ 右クリック = 設定画面"
                    Case Else
                        GetTooltipText = ""
                End Select

            Else
                Select Case index
                    Case 100
                        GetTooltipText = "Left-click = Opening and closing of a menu / Right-click = setting"
                    Case Else
                        GetTooltipText = ""
                End Select
            End If


        Catch ex As Exception
            'キャッチしたエラーの処理
        End Try
    End Function

    Friend Sub ApplyScale(scale As Single)
        Try
            Dim screenSize As System.Drawing.Size = New System.Drawing.Size(Screen.FromControl(Me).Bounds.Width, Screen.FromControl(Me).Bounds.Height) 'メイン画面のサイズを取得
            ' This converts the physical width to unscaled units, e.g. 3840 at scale 2 gives 1920,
            ' which takes the fixed-size branch.
            screenSize = New System.Drawing.Size(screenSize.Width / scale, screenSize.Height / scale)

            If screenSize.Width <= 1920 Then
                '幅が1920以下の時
                Me.Width = 34 * scale '幅
                Me.Height = 34 * scale  '高さ
                ButtonRun.Width = 33 * scale '幅
                ButtonRun.Height = 33 * scale '高さ
            ElseIf screenSize.Width > 1920 Then
                '幅が1920より大きい場合
                Me.Width = ((screenSize.Width * 1.72) / 100 + 3) * scale '幅
                Me.Height = ((screenSize.Width * 1.72) / 100 + 3) * scale  '高さ
                ButtonRun.Width = ((screenSize.Width * 1.72) / 100) * scale '幅
                ButtonRun.Height = ((screenSize.Width * 1.72) / 100) * scale '高さ
            End If
        Catch ex As Exception

        End Try

    End Sub

End Class
