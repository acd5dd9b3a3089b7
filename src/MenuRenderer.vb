' Customises the professional tool-strip renderer. It draws a doubled dark slate gray border
' around tool strips and white arrows. The selected menu item gets a dark gray fill with a black
' outline, while other items keep the base look.
Imports System.Windows.Forms

Public Class MenuRenderer
    Inherits ToolStripProfessionalRenderer

    ''' <summary> 枠線を描画します。</summary>
    Protected Overrides Sub OnRenderToolStripBorder(e As ToolStripRenderEventArgs)

        Dim g As Graphics = e.Graphics
        Dim r As Rectangle = e.AffectedBounds

        Using p As New Pen(Color.DarkSlateGray)
            ' Subtracting one keeps the outer rectangle inside the bounds; the inner one is inset
            ' a pixel on each side, hence minus three.
            g.DrawRectangle(p, r.X, r.Y, r.Width - 1, r.Height - 1)
            g.DrawRectangle(p, r.X + 1, r.Y + 1, r.Width - 3, r.Height - 3)
        End Using

    End Sub

    ''' <summary> 矢印の色を変更します。</summary>
    Protected Overrides Sub OnRenderArrow(e As System.Windows.Forms.ToolStripArrowRenderEventArgs)
        Dim c As Color = Color.White

        e.ArrowColor = c

        MyBase.OnRenderArrow(e)
    End Sub

    ''' <summary> メニューアイテム背景の描画 </summary>
    Protected Overrides Sub OnRenderMenuItemBackground(e As System.Windows.Forms.ToolStripItemRenderEventArgs)
        MyBase.OnRenderMenuItemBackground(e)

        If Not e.Item.Selected Then
            MyBase.OnRenderMenuItemBackground(e)
        Else
            ' 選択状態
            Dim b As New System.Drawing.SolidBrush(Color.FromArgb(255, 50, 50, 50))
            ' Covers the item's full size in its own coordinates.
            Dim mi_rct As New Rectangle(Point.Empty, e.Item.Size)
            e.Graphics.FillRectangle(b, mi_rct)
            ' Starts at x=1 and is two pixels narrower, so for a 100-pixel item the outline spans
            ' x 1 to 99.
            e.Graphics.DrawRectangle(Pens.Black, 1, 0, mi_rct.Width - 2, mi_rct.Height - 1)
            b.Dispose()
        End If

    End Sub

End Class
