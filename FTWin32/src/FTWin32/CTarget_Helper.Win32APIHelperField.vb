Option Strict Off
Option Explicit On

Namespace FTWin32

    Partial Public Class CTarget_Helper

        ''' <summary>
        ''' The C# Windows API layer used for window walking and posting; created in New() (or
        ''' New(True)) next to mobjFTWin32.
        ''' </summary>
        Private mobjFenreBex As FenreBex.CWin32APIHelper

    End Class

End Namespace
