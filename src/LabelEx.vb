''' <summary>
''' A Label subclass that, after each normal paint message, draws a border over the control: a plain
''' rectangle in CustomBorderColor, or the visual-style border when the color equals the default
''' gray.
''' </summary>
Public Class LabelEx
    Inherits Label

    Private Const WM_PAINT As Integer = &HF

    Private _CustomBorderColor As Color = Color.FromArgb(171, 173, 179)

    ''' <summary>
    ''' Labelの枠線の色を指定します。
    ''' </summary>
    <ComponentModel.Description("Labelの枠線の色を指定します。")>
    Public Property CustomBorderColor As Color
        Get
            Return _CustomBorderColor
        End Get
        Set(value As Color)
            If _CustomBorderColor <> value Then
                _CustomBorderColor = value
                ' Refresh repaints at once so the new border shows; assigning an unchanged color
                ' skips the repaint.
                Me.Refresh()
            End If
        End Set
    End Property

    '参考：[C# Windoes ラベルに枠線を表示する]
    'https://techacademy.jp/magazine/34366
    Protected Overrides Sub WndProc(ByRef m As Message)
        '標準の描画をする
        MyBase.WndProc(m)

        If m.Msg = WM_PAINT Then
            Using g = Me.CreateGraphics()
                ' The default gray acts as a marker: choosing exactly 171, 173, 179 yields the
                ' visual-style border instead of a drawn rectangle.
                If _CustomBorderColor <> Color.FromArgb(171, 173, 179) Then
                    Dim p As New Pen(_CustomBorderColor)
                    With Me
                        ' Width - 1 and Height - 1 keep the right and bottom edges inside the
                        ' control.
                        g.DrawRectangle(p, 0, 0, .Width - 1, .Height - 1)
                    End With
                    p.Dispose()
                Else
                    ControlPaint.DrawVisualStyleBorder(g, New Rectangle(0, 0, Me.Width - 1, Me.Height - 1))
                End If
            End Using
        End If
    End Sub
End Class
