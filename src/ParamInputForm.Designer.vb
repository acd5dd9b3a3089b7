<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ParamInputForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        LabelSetting = New Label()
        TextBoxParam = New TextBox()
        ButtonOK = New Button()
        ButtonCancel = New Button()
        LabelTargetExe = New Label()
        SuspendLayout()
        ' 
        ' LabelSetting
        ' 
        LabelSetting.AccessibleName = "Setting"
        LabelSetting.AutoSize = True
        LabelSetting.Font = New Font("ＭＳ ゴシック", 12F, FontStyle.Bold, GraphicsUnit.Point, CByte(128))
        LabelSetting.Location = New Point(15, 14)
        LabelSetting.Name = "LabelSetting"
        LabelSetting.Size = New Size(161, 16)
        LabelSetting.TabIndex = 1
        LabelSetting.Text = "パラメータ指定画面"
        ' 
        ' TextBoxParam
        ' 
        TextBoxParam.AccessibleName = "TextBox_Param"
        TextBoxParam.Location = New Point(18, 58)
        TextBoxParam.MinimumSize = New Size(228, 24)
        TextBoxParam.Multiline = True
        TextBoxParam.Name = "TextBoxParam"
        TextBoxParam.ScrollBars = ScrollBars.Vertical
        TextBoxParam.Size = New Size(228, 24)
        TextBoxParam.TabIndex = 1
        ' 
        ' ButtonOK
        ' 
        ButtonOK.AccessibleDescription = "Change is saved."
        ButtonOK.AccessibleName = "Button_OK"
        ButtonOK.Location = New Point(91, 92)
        ButtonOK.MinimumSize = New Size(75, 33)
        ButtonOK.Name = "ButtonOK"
        ButtonOK.Size = New Size(75, 33)
        ButtonOK.TabIndex = 2
        ButtonOK.Text = "決定"
        ButtonOK.UseVisualStyleBackColor = True
        ' 
        ' ButtonCancel
        ' 
        ButtonCancel.AccessibleDescription = "Change is canceled."
        ButtonCancel.AccessibleName = "Button_Cancel"
        ButtonCancel.Location = New Point(172, 92)
        ButtonCancel.MinimumSize = New Size(75, 33)
        ButtonCancel.Name = "ButtonCancel"
        ButtonCancel.Size = New Size(75, 33)
        ButtonCancel.TabIndex = 3
        ButtonCancel.Text = "取消"
        ButtonCancel.UseVisualStyleBackColor = True
        ' 
        ' LabelTargetExe
        ' 
        LabelTargetExe.AutoSize = True
        LabelTargetExe.Font = New Font("ＭＳ ゴシック", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        LabelTargetExe.Location = New Point(18, 40)
        LabelTargetExe.Name = "LabelTargetExe"
        LabelTargetExe.Size = New Size(65, 12)
        LabelTargetExe.TabIndex = 12
        LabelTargetExe.Text = "ファイル名"
        ' 
        ' FrmParam
        ' 
        AutoScaleDimensions = New SizeF(7F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(262, 149)
        ControlBox = False
        Controls.Add(LabelTargetExe)
        Controls.Add(ButtonCancel)
        Controls.Add(ButtonOK)
        Controls.Add(TextBoxParam)
        Controls.Add(LabelSetting)
        Font = New Font("ＭＳ ゴシック", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        FormBorderStyle = FormBorderStyle.SizableToolWindow
        KeyPreview = True
        MinimumSize = New Size(270, 157)
        Name = "FrmParam"
        ShowIcon = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        Text = "MagTrayMenu"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents LabelSetting As Label
    Friend WithEvents TextBoxParam As TextBox
    Friend WithEvents ButtonOK As Button
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents LabelTargetExe As Label
End Class
