' Dialog for entering a parameter in a text box, confirmed or cancelled by button, Enter or
' Escape. On activation it focuses the text box. On resize it keeps the buttons near the
' bottom-right and stretches the text box by fixed pixel offsets from the form size.
Partial Public Class ParamInputForm

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Private Sub FrmParam_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        TextBoxParam.Focus()
        ' Clearing TopMost lets the form appear in front once without staying above other windows.
        If TopMost Then TopMost = False
    End Sub

    Private Sub FrmParam_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.SizeChanged
        ' For a 400×300 form, OK lands at (221, 222) and Cancel at (302, 222).
        ButtonOK.Location = New Point(Size.Width - okButtonOffsetX, Size.Height - okButtonOffsetY)
        ButtonCancel.Location = New Point(Size.Width - cancelButtonOffsetX, Size.Height - cancelButtonOffsetY)
        TextBoxParam.Size = New Size(Size.Width - paramWidthMargin, Size.Height - paramHeightMargin)
    End Sub

    Private okButtonOffsetX As Integer = 179
    Private okButtonOffsetY As Integer = 78
    Private cancelButtonOffsetX As Integer = 98
    Private cancelButtonOffsetY As Integer = 78
    Private paramWidthMargin As Integer = 42
    Private paramHeightMargin As Integer = 143

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOK.Click
        DialogResult = DialogResult.OK
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCancel.Click
        DialogResult = DialogResult.Cancel
    End Sub

    Private Sub FrmParam_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Return Then
            DialogResult = DialogResult.OK
        ElseIf e.KeyCode = Keys.Escape Then
            DialogResult = DialogResult.Cancel
        End If
    End Sub
End Class
