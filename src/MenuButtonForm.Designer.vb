<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MenuButtonForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Me.ButtonRun = New System.Windows.Forms.Button()
        Me.ToolTipBtn = New System.Windows.Forms.ToolTip(components)
        Me.SuspendLayout()
        '
        'ButtonRun
        '
        Me.ButtonRun.AccessibleDescription = "Left-Click is Run. Right-Click is Setting."
        Me.ButtonRun.AccessibleName = "ButtonRunOrSetting"
        Me.ButtonRun.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ButtonRun.Location = New System.Drawing.Point(1, 1)
        Me.ButtonRun.MaximumSize = New System.Drawing.Size(230, 230)
        Me.ButtonRun.MinimumSize = New System.Drawing.Size(33, 33)
        Me.ButtonRun.Name = "ButtonRun"
        Me.ButtonRun.Size = New System.Drawing.Size(33, 33)
        Me.ButtonRun.TabIndex = 1
        Me.ButtonRun.UseVisualStyleBackColor = True
        '
        'FrmButton
        '
        Me.AcceptButton = Me.ButtonRun
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(34, 34)
        Me.ControlBox = False
        Me.Controls.Add(Me.ButtonRun)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(240, 240)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(34, 34)
        Me.Name = "FrmButton"
        Me.Opacity = 0.95R
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "MagTrayMenu"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ButtonRun As Button
    Friend WithEvents ToolTipBtn As System.Windows.Forms.ToolTip
End Class
