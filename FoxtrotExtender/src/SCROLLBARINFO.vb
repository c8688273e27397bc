' Mirrors the Win32 SCROLLBARINFO layout; the import supplies the marshalling attribute on the
' state array.
Imports System.Runtime.InteropServices

Public Structure SCROLLBARINFO
    Public cbSize As Integer
    Public rcScrollBar As RECT
    Public dxyLineButton As Integer
    Public xyThumbTop As Integer
    Public xyThumbBottom As Integer
    Public reserved As Integer
    ''' <summary>
    ''' Marshalled inline as exactly six integers, so the structure's native size stays fixed.
    ''' </summary>
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
    Public rgstate() As Integer
End Structure
