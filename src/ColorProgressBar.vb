''' <summary>
''' A ProgressBar that paints its own bar over its BackColor; the bar's width follows Value.
''' </summary>
Public Class ColorProgressBar
    Inherits ProgressBar

    Public Sub New()
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        e.Graphics.Clear(BackColor)
        Dim BarWidth As Integer = Width * (Value - Minimum) \ (Maximum - Minimum)
        e.Graphics.FillRectangle(Brushes.DodgerBlue, 0, 0, BarWidth, Height)
    End Sub
End Class
