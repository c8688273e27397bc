Option Explicit On

Namespace Global.FOXCommonControls

    ''' <summary>A panel drawn through a double buffer (no flicker while it is dragged, e.g. the main divider).</summary>
    Public Class ccDoubleBufferedPanel
        Inherits Panel

        Public Sub New()
            Me.DoubleBuffered = True
            Me.SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
        End Sub

    End Class

End Namespace
