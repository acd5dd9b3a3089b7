' Raises SpecialKeyPressed when Enter, the Apps key or Shift+F10 reaches this menu item's
' command-key processing, then passes the key to the base menu item as usual.
Imports System.Windows.Forms


Public Class KeyAwareMenuItem
    Inherits ToolStripMenuItem

    ''' <summary> コンストラクタ </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary> コンストラクタ </summary>
    Public Sub New(text As String)
        MyBase.New(text)
    End Sub


    Public Event SpecialKeyPressed As KeyEventHandler

    ''' <summary> ショートカットキーに割り当てられた操作キーを、通常のキー操作として利用出来るようにする </summary>
    ''' <param name="m">キーコードを取り扱う構造体</param>
    ''' <param name="keyData">キーコード</param>
    Protected Overrides Function ProcessCmdKey(ByRef m As Message, keyData As Keys) As Boolean

        Try

            Select Case keyData

                Case Keys.Enter, Keys.Apps
                    Dim e As KeyEventArgs = New KeyEventArgs(keyData)
                    RaiseEvent SpecialKeyPressed(Me, e)

                ' Matches only the exact Shift+F10 combination; F10 alone or with other modifiers
                ' falls through.
                Case Keys.Shift Or Keys.F10
                    RaiseEvent SpecialKeyPressed(Me, New KeyEventArgs(Keys.Shift Or Keys.F10))

            End Select

        Catch ex As Exception
            '例外キャッチ

        End Try

        ' Still runs if a handler throws, because the Try block swallows the exception, so raising
        ' the event never changes how the key itself is handled.
        Return MyBase.ProcessCmdKey(m, keyData)
    End Function

End Class
