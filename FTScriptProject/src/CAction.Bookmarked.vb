Option Strict Off
Option Explicit On

Partial Public Class CAction

    Private mblnBookmarked As Boolean

    ''' <summary>
    ''' A mark the task editor puts on an action for the user to find it again. It belongs to the
    ''' editing session: it is not saved with the project and does not make the project dirty.
    ''' </summary>
    Public Property Bookmarked() As Boolean
        Get
            Bookmarked = mblnBookmarked
        End Get
        Set(ByVal Value As Boolean)
            mblnBookmarked = Value
        End Set
    End Property

End Class
