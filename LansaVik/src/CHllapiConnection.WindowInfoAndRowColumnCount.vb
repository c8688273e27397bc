Option Strict Off
Option Explicit On

Imports GalvoTra

Partial Public Class CHllapiConnection

    ''' <summary>
    ''' The screen position and size of a session's emulator window (HLLAPI function 103), for the
    ''' session strShortName, else the connected ShortName. All four are 0 when it fails.
    ''' </summary>
    Public Function GetEmulatorWindowInfo(ByRef intLeft As Integer, ByRef intTop As Integer, ByRef intWidth As Integer, ByRef intHeight As Integer, Optional ByVal strShortName As String = "") As Boolean
        Return FUNCT_QueryWindowCoordinates_103(intLeft, intTop, intWidth, intHeight, strShortName)
    End Function

    ''' <summary>
    ''' The number of rows and columns of the connected session's screen (HLLAPI function 22).
    ''' Both are 0 when it fails.
    ''' </summary>
    Public Function GetRowAndColumnCount(ByRef intTotalRows As Integer, ByRef intTotalCols As Integer) As Boolean
        Dim venmHostType As genmHostType = genmHostType.genmHostUnknown
        Return FUNCT_QuerySessionStatus_22(intTotalCols, intTotalRows, venmHostType, "")
    End Function

End Class
