''' <summary>
''' Win32 SCROLLINFO for GetScrollInfo; cbSize must hold the structure size and fMask the parts
''' wanted before the call.
''' </summary>
Public Structure SCROLLINFO
    Public cbSize As Integer
    Public fMask As Integer
    Public nMin As Integer
    Public nMax As Integer
    Public nPage As Integer
    Public nPos As Integer
    Public nTrackPos As Integer
End Structure
