' Wraps a 32-bit window handle as an IWin32Window, so WinForms calls that take an owner window can
' accept it.
Imports System.Windows.Forms

Public Class CGeneric_Convert_IWin32WindowFromInt
    Implements IWin32Window

    Private mhwndPtr As IntPtr

    Public Sub New(handle As Int32)
        mhwndPtr = CType(handle, IntPtr)
    End Sub

    Public ReadOnly Property Handle As IntPtr Implements IWin32Window.Handle
        Get
            Return mhwndPtr
        End Get
    End Property

End Class
