' パネルをダブルバッファリングする自作コントロール
Public Class customPanel
    Inherits Panel

    Public Sub New()
        MyBase.New()
        ' Together these styles make every paint happen in WM_PAINT into an offscreen buffer,
        ' reducing flicker.
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
    End Sub
End Class
