Option Strict Off
Option Explicit On

''' <summary>
''' One keyboard event that the hosted HTML document reported (key down, press or up), queued by
''' CThread_HTMLDocEventQueue to be matched against the keyboard input events CSendInput sent.
''' </summary>
Public Class CHTMLDocEvent

  Private mobjDiagnostics As EvlaRo.CDiag
  Private mobjSendInput As CSendInput
  Private menmHTMLDocEvent As GalvoTra.genmHTMLDocEvent
  Private mintKeyCode As Integer
  Private mblnAltKey As Boolean
  Private mblnCtrlKey As Boolean
  Private mblnShiftKey As Boolean

  Public Sub New(ByVal objDiagnostics As EvlaRo.CDiag, ByVal objSendInput As CSendInput, ByVal venmHTMLDocEvent As GalvoTra.genmHTMLDocEvent)
    mobjDiagnostics = objDiagnostics
    mobjSendInput = objSendInput
    menmHTMLDocEvent = venmHTMLDocEvent
  End Sub

  Public Sub New(ByVal objDiagnostics As EvlaRo.CDiag, ByVal objSendInput As CSendInput, ByVal venmHTMLDocEvent As GalvoTra.genmHTMLDocEvent, ByVal intKeyCode As Integer, ByVal blnAltKey As Boolean, ByVal blnCtrlKey As Boolean, ByVal blnShiftKey As Boolean)
    Me.New(objDiagnostics, objSendInput, venmHTMLDocEvent)
    mintKeyCode = intKeyCode
    mblnAltKey = blnAltKey
    mblnCtrlKey = blnCtrlKey
    mblnShiftKey = blnShiftKey
  End Sub

  Public ReadOnly Property HTMLDocEvent() As GalvoTra.genmHTMLDocEvent
    Get
      Return menmHTMLDocEvent
    End Get
  End Property

  ''' <summary>
  ''' One line for the trace, e.g. "OnKeyDown; KeyCode=65; ALT=False; CTRL=False; SHIFT=True".
  ''' </summary>
  Public ReadOnly Property Debug_HTMLDocEventDetails() As String
    Get
      Return System.Enum.GetName(GetType(GalvoTra.genmHTMLDocEvent), menmHTMLDocEvent) & "; KeyCode=" & mintKeyCode & "; ALT=" & mblnAltKey & "; CTRL=" & mblnCtrlKey & "; SHIFT=" & mblnShiftKey
    End Get
  End Property

End Class
