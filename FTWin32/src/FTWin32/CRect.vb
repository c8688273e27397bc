' Keeps a screen rectangle as four edges that are set one by one, works out its size from them on
' each read, and can take over another rectangle's edges.
Option Strict Off
Option Explicit On

Namespace FTWin32

    ''' <summary>
    ''' A screen rectangle kept as its four edges; Width and Height follow from them, so Left 100
    ''' and Right 900 give a Width of 800.
    ''' </summary>
    Public Class CRect

        ''' <summary>
        ''' The edges are stored as given, with no ordering check, so a Right smaller than Left is
        ''' kept as it is.
        ''' </summary>
        Private mintLeft As Integer
        Private mintTop As Integer
        Private mintRight As Integer
        Private mintBottom As Integer

        Public Property Left() As Integer
            Get
                Return mintLeft
            End Get
            Set(ByVal value As Integer)
                mintLeft = value
            End Set
        End Property

        Public Property Top() As Integer
            Get
                Return mintTop
            End Get
            Set(ByVal value As Integer)
                mintTop = value
            End Set
        End Property

        Public Property Right() As Integer
            Get
                Return mintRight
            End Get
            Set(ByVal value As Integer)
                mintRight = value
            End Set
        End Property

        Public Property Bottom() As Integer
            Get
                Return mintBottom
            End Get
            Set(ByVal value As Integer)
                mintBottom = value
            End Set
        End Property

        Public ReadOnly Property Width() As Integer
            Get
                ' Nothing is clamped: Left 900 and Right 100 give -800, so callers that need a
                ' real area check for a positive Width.
                Return mintRight - mintLeft
            End Get
        End Property

        Public ReadOnly Property Height() As Integer
            Get
                ' Top 50 and Bottom 650 give 600.
                Return mintBottom - mintTop
            End Get
        End Property

        ''' <summary>
        ''' Takes over the four edges of objSource.
        ''' </summary>
        Public Sub Copy(ByVal objSource As CRect)
            ' A Nothing objSource fails on this first read, before any edge has changed.
            mintLeft = objSource.Left
            mintTop = objSource.Top
            mintRight = objSource.Right
            mintBottom = objSource.Bottom
        End Sub

    End Class

End Namespace
