<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class RegistrationForm
    Inherits System.Windows.Forms.Form

    'Form は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.TextBoxSerial = New System.Windows.Forms.TextBox()
        Me.LabelSerialID = New System.Windows.Forms.Label()
        Me.LabelReg = New System.Windows.Forms.Label()
        Me.LinkLabelRegistURL = New System.Windows.Forms.LinkLabel()
        Me.SuspendLayout()
        '
        'ButtonOK
        '
        Me.ButtonOK.AccessibleName = "ButtonOkRegist"
        Me.ButtonOK.Location = New System.Drawing.Point(252, 198)
        Me.ButtonOK.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonOK.MinimumSize = New System.Drawing.Size(86, 33)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(86, 33)
        Me.ButtonOK.TabIndex = 2
        Me.ButtonOK.Text = "登録"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AccessibleName = "ButtonCancelRegist"
        Me.ButtonCancel.Location = New System.Drawing.Point(347, 198)
        Me.ButtonCancel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonCancel.MinimumSize = New System.Drawing.Size(86, 33)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(86, 33)
        Me.ButtonCancel.TabIndex = 3
        Me.ButtonCancel.Text = "取消"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'TextBoxSerial
        '
        Me.TextBoxSerial.Location = New System.Drawing.Point(112, 51)
        Me.TextBoxSerial.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TextBoxSerial.MaxLength = 5120
        Me.TextBoxSerial.MinimumSize = New System.Drawing.Size(321, 133)
        Me.TextBoxSerial.Multiline = True
        Me.TextBoxSerial.Name = "TextBoxSerial"
        Me.TextBoxSerial.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxSerial.Size = New System.Drawing.Size(321, 133)
        Me.TextBoxSerial.TabIndex = 1
        '
        'LabelSerialID
        '
        Me.LabelSerialID.AutoSize = True
        Me.LabelSerialID.Location = New System.Drawing.Point(32, 51)
        Me.LabelSerialID.Name = "LabelSerialID"
        Me.LabelSerialID.Size = New System.Drawing.Size(71, 16)
        Me.LabelSerialID.TabIndex = 7
        Me.LabelSerialID.Text = "シリアル"
        '
        'LabelReg
        '
        Me.LabelReg.AutoSize = True
        Me.LabelReg.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelReg.Location = New System.Drawing.Point(15, 16)
        Me.LabelReg.Name = "LabelReg"
        Me.LabelReg.Size = New System.Drawing.Size(93, 19)
        Me.LabelReg.TabIndex = 8
        Me.LabelReg.Text = "製品登録"
        '
        'LinkLabelRegistURL
        '
        Me.LinkLabelRegistURL.AutoSize = True
        Me.LinkLabelRegistURL.Location = New System.Drawing.Point(135, 17)
        Me.LinkLabelRegistURL.Name = "LinkLabelRegistURL"
        Me.LinkLabelRegistURL.Size = New System.Drawing.Size(231, 16)
        Me.LinkLabelRegistURL.TabIndex = 4
        Me.LinkLabelRegistURL.TabStop = True
        Me.LinkLabelRegistURL.Text = "Vectorのシェアレジサービスへ"
        '
        'FrmReg
        '
        Me.AccessibleName = "Regist"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(459, 251)
        Me.ControlBox = False
        Me.Controls.Add(Me.LinkLabelRegistURL)
        Me.Controls.Add(Me.LabelReg)
        Me.Controls.Add(Me.LabelSerialID)
        Me.Controls.Add(Me.TextBoxSerial)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(475, 290)
        Me.MinimumSize = New System.Drawing.Size(475, 290)
        Me.Name = "FrmReg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MagPosition of window"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonOK As Button
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents TextBoxSerial As TextBox
    Friend WithEvents LabelSerialID As Label
    Friend WithEvents LabelReg As Label
    Friend WithEvents LinkLabelRegistURL As LinkLabel
End Class
