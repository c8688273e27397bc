Option Strict Off
Option Explicit On

''' <summary>
''' One simulated key event as SendInput takes it (the KEYBDINPUT fields). EventSubType is True for
''' a virtual-key event (wVk, e.g. TAB or ALT) and False for a character sent as Unicode in wScan.
''' </summary>
Public Class CKeyboardInputEvent

  Public Const KEYEVENTF_EXTENDEDKEY As UInteger = &H1UI
  Public Const KEYEVENTF_KEYUP As UInteger = &H2UI
  Public Const KEYEVENTF_UNICODE As UInteger = &H4UI

  Public wVk As UShort
  Public wScan As UShort
  Public dwFlags As UInteger

  Public Sub New()
  End Sub

  ''' <summary>
  ''' A virtual-key event when blnVirtualKey is True (intVk is the key), otherwise a Unicode
  ''' character event (intSc is the character code).
  ''' </summary>
  Public Sub New(ByVal intVk As Integer, ByVal intSc As Integer, ByVal blnKeyDown As Boolean, ByVal blnVirtualKey As Boolean)
    wVk = CUShort(IIf(blnVirtualKey, intVk, 0))
    wScan = CUShort(intSc)
    dwFlags = CUInt(IIf(blnVirtualKey, 0UI, KEYEVENTF_UNICODE)) Or CUInt(IIf(blnKeyDown, 0UI, KEYEVENTF_KEYUP))
  End Sub

  Public ReadOnly Property EventSubType() As Boolean
    Get
      Return (dwFlags And KEYEVENTF_UNICODE) = 0
    End Get
  End Property

  Public ReadOnly Property KeyDown() As Boolean
    Get
      Return (dwFlags And KEYEVENTF_KEYUP) = 0
    End Get
  End Property

End Class
