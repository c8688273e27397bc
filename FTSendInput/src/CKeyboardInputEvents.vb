Option Strict Off
Option Explicit On

''' <summary>
''' The keyboard input events of one send, in order (1-based). CurKeyboardInputEventIndex points at
''' the event the HTML document is expected to report next; it passes Count once the last one has
''' been seen.
''' </summary>
Public Class CKeyboardInputEvents
  Inherits FTCollection.CGeneric_Collection

  Private mintCurKeyboardInputEventIndex As Integer = 1

  Public Property CurKeyboardInputEventIndex() As Integer
    Get
      Return mintCurKeyboardInputEventIndex
    End Get
    Set(ByVal value As Integer)
      mintCurKeyboardInputEventIndex = value
    End Set
  End Property

  ''' <summary>
  ''' Empties the list and points the index back at the first event.
  ''' </summary>
  Public Overrides Sub Clear()
    MyBase.Clear()
    mintCurKeyboardInputEventIndex = 1
  End Sub

  Default Public Shadows ReadOnly Property Item(ByVal intPositionIndex As Integer) As CKeyboardInputEvent
    Get
      Return CType(MyBase.Item(intPositionIndex), CKeyboardInputEvent)
    End Get
  End Property

  ''' <summary>
  ''' Reads the event at CurKeyboardInputEventIndex into the outputs: virtual-key or not, the key,
  ''' the scan/character code, down or up, and whether it is the last one. False (outputs
  ''' unchanged) when the index lies outside 1..Count.
  ''' </summary>
  Public Function GetCurrentInputEvent(ByRef blnEventSubType As Boolean, ByRef intVk As Integer, ByRef intSc As Integer, ByRef blnKeyDown As Boolean, ByRef blnLast As Boolean, ByRef objKeyboardInputEvent As CKeyboardInputEvent) As Boolean
    If mintCurKeyboardInputEventIndex < 1 Or mintCurKeyboardInputEventIndex > Me.Count Then Return False

    objKeyboardInputEvent = Me.Item(mintCurKeyboardInputEventIndex)
    blnEventSubType = objKeyboardInputEvent.EventSubType
    intVk = objKeyboardInputEvent.wVk
    intSc = objKeyboardInputEvent.wScan
    blnKeyDown = objKeyboardInputEvent.KeyDown
    blnLast = (mintCurKeyboardInputEventIndex = Me.Count)
    Return True
  End Function

End Class
