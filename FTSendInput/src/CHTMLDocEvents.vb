Option Strict Off
Option Explicit On

''' <summary>
''' The queue of CHTMLDocEvent objects (1-based; index 1 is the oldest event).
''' </summary>
Public Class CHTMLDocEvents
  Inherits FTCollection.CGeneric_Collection

  Default Public Shadows ReadOnly Property Item(ByVal intPositionIndex As Integer) As CHTMLDocEvent
    Get
      Return CType(MyBase.Item(intPositionIndex), CHTMLDocEvent)
    End Get
  End Property

End Class
