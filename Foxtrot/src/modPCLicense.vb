Option Explicit On

''' <summary>
''' Foxtrot.modPCLicense: the program-wide licence state of this computer. The session starter
''' keeps the semaphore licence it obtained in gptrSemaphoreFileHandle; the main form gives it back
''' (modppAPI.pp_semclose) when the user signs out or the program closes.
''' </summary>
Public Module modPCLicense

    ''' <summary>Handle of the semaphore licence held by this session (IntPtr.Zero: none).</summary>
    Public gptrSemaphoreFileHandle As IntPtr = IntPtr.Zero

    ''' <summary>True for the FoxtrotX product build.</summary>
    Public gblnFoxtrotX As Boolean = False

    ''' <summary>True for the build made for the Contentverse partner.</summary>
    Public gblnCompuThinkContentverseBuild As Boolean = False

    ''' <summary>Window of the help program, once opened (IntPtr.Zero: not open).</summary>
    Public ghwndFTHelpAppHandle As IntPtr = IntPtr.Zero

End Module
