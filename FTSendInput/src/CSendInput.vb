Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' Sends keystrokes to the focused window with the Windows SendInput call and follows, through the
''' key events the hosted HTML document reports (CThread_HTMLDocEventQueue), whether each one
''' arrived. Fill KeyboardInputEvents, call SendKeyboardInputEvents, then watch
''' KeyboardInputEventStatus.
''' </summary>
Public Class CSendInput

#Region " SendInput declaration "

  Private Const INPUT_KEYBOARD As UInteger = 1

  <StructLayout(LayoutKind.Sequential)>
  Private Structure MOUSEINPUT
    Public dx As Integer
    Public dy As Integer
    Public mouseData As UInteger
    Public dwFlags As UInteger
    Public time As UInteger
    Public dwExtraInfo As IntPtr
  End Structure

  <StructLayout(LayoutKind.Sequential)>
  Private Structure KEYBDINPUT
    Public wVk As UShort
    Public wScan As UShort
    Public dwFlags As UInteger
    Public time As UInteger
    Public dwExtraInfo As IntPtr
  End Structure

  ''' <summary>
  ''' The union of INPUT; MOUSEINPUT is its largest member and sets its size, as on Windows.
  ''' </summary>
  <StructLayout(LayoutKind.Explicit)>
  Private Structure INPUTUNION
    <FieldOffset(0)> Public mi As MOUSEINPUT
    <FieldOffset(0)> Public ki As KEYBDINPUT
  End Structure

  <StructLayout(LayoutKind.Sequential)>
  Private Structure INPUT
    Public type As UInteger
    Public u As INPUTUNION
  End Structure

  Private Declare Function SendInput Lib "user32.dll" (ByVal nInputs As UInteger, ByVal pInputs() As INPUT, ByVal cbSize As Integer) As UInteger

#End Region

  Private mobjDiagnostics As EvlaRo.CDiag
  Private mobjKeyboardInputEvents As CKeyboardInputEvents
  Private mobjThread_HTMLDocEventQueue As CThread_HTMLDocEventQueue
  Private mobjThread_KeyboardInputEventQueue As CThread_KeyboardInputEventQueue
  Private menmKeyboardInputEventStatus As GalvoTra.genmKeyboardInputEventStatus
  Private mblnDetectNonVirtualKeys As Boolean
  Private mblnDetectVirtualKeys As Boolean

  Public Sub New()
    mobjKeyboardInputEvents = New CKeyboardInputEvents
    mobjThread_HTMLDocEventQueue = New CThread_HTMLDocEventQueue
    mobjThread_HTMLDocEventQueue.SendInputObj = Me
    mobjThread_KeyboardInputEventQueue = New CThread_KeyboardInputEventQueue
    mobjThread_KeyboardInputEventQueue.SendInputObj = Me
  End Sub

#Region " PROPERTIES "

  Public Property Diagnostics() As EvlaRo.CDiag
    Get
      Return mobjDiagnostics
    End Get
    Set(ByVal value As EvlaRo.CDiag)
      mobjDiagnostics = value
      mobjThread_HTMLDocEventQueue.Diagnostics = value
      mobjThread_KeyboardInputEventQueue.Diagnostics = value
    End Set
  End Property

  ''' <summary>
  ''' While True, the HTML document's key events of typed characters are queued for matching.
  ''' </summary>
  Public Property DetectNonVirtualKeys() As Boolean
    Get
      Return mblnDetectNonVirtualKeys
    End Get
    Set(ByVal value As Boolean)
      mblnDetectNonVirtualKeys = value
    End Set
  End Property

  ''' <summary>
  ''' While True, virtual keys (TAB, ALT, ...) of the send are being followed.
  ''' </summary>
  Public Property DetectVirtualKeys() As Boolean
    Get
      Return mblnDetectVirtualKeys
    End Get
    Set(ByVal value As Boolean)
      mblnDetectVirtualKeys = value
    End Set
  End Property

  Public ReadOnly Property KeyboardInputEvents() As CKeyboardInputEvents
    Get
      Return mobjKeyboardInputEvents
    End Get
  End Property

  Public Property KeyboardInputEventStatus() As GalvoTra.genmKeyboardInputEventStatus
    Get
      Return menmKeyboardInputEventStatus
    End Get
    Set(ByVal value As GalvoTra.genmKeyboardInputEventStatus)
      menmKeyboardInputEventStatus = value
    End Set
  End Property

  Public ReadOnly Property Thread_HTMLDocEventQueue() As CThread_HTMLDocEventQueue
    Get
      Return mobjThread_HTMLDocEventQueue
    End Get
  End Property

  Public ReadOnly Property Thread_KeyboardInputEventQueue() As CThread_KeyboardInputEventQueue
    Get
      Return mobjThread_KeyboardInputEventQueue
    End Get
  End Property

#End Region

  ''' <summary>
  ''' Starts a send of KeyboardInputEvents: status back to WaitingForFirstInputEvent, the expected
  ''' event back to the first, detection switched on for the kinds of keys in the list, the HTML
  ''' document listener started, then the sending thread. False when there is nothing to send.
  ''' </summary>
  Public Function SendKeyboardInputEvents() As Boolean
    Dim objEvent As CKeyboardInputEvent

    If mobjKeyboardInputEvents.Count = 0 Then Return False

    menmKeyboardInputEventStatus = GalvoTra.genmKeyboardInputEventStatus.WaitingForFirstInputEvent
    mobjKeyboardInputEvents.CurKeyboardInputEventIndex = 1
    mblnDetectVirtualKeys = False
    mblnDetectNonVirtualKeys = False
    For Each objEvent In mobjKeyboardInputEvents
      If objEvent.EventSubType Then mblnDetectVirtualKeys = True Else mblnDetectNonVirtualKeys = True
    Next

    mobjThread_HTMLDocEventQueue.StopThread()
    mobjThread_HTMLDocEventQueue.StartMonitoring()
    mobjThread_KeyboardInputEventQueue.StartSending()
    Return True
  End Function

  ''' <summary>
  ''' Sends one key event with SendInput; True when Windows took it.
  ''' </summary>
  Public Function SendKeyboardInputEvent(ByVal objEvent As CKeyboardInputEvent) As Boolean
    Dim aryInputs(0) As INPUT

    aryInputs(0).type = INPUT_KEYBOARD
    aryInputs(0).u.ki.wVk = objEvent.wVk
    aryInputs(0).u.ki.wScan = objEvent.wScan
    aryInputs(0).u.ki.dwFlags = objEvent.dwFlags

    Return SendInput(1, aryInputs, Marshal.SizeOf(GetType(INPUT))) = 1
  End Function

End Class
