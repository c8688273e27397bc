Option Strict Off
Option Explicit On

Namespace FTWin32

    ''' <summary>
    ''' A point in screen pixels, such as the mouse cursor position.
    ''' </summary>
    Public Class CPointApi

        Private mintX As Integer
        Private mintY As Integer

        Public Property X() As Integer
            Get
                Return mintX
            End Get
            Set(ByVal value As Integer)
                mintX = value
            End Set
        End Property

        Public Property Y() As Integer
            Get
                Return mintY
            End Get
            Set(ByVal value As Integer)
                mintY = value
            End Set
        End Property

    End Class

End Namespace
