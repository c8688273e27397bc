Option Strict On
Option Explicit On

''' <summary>
''' STAND-IN for the Protection PLUS licence API (the host that opens the licence file FTSuite.lf
''' and hands out semaphore licences). The real library cannot be had; this stand-in has only the
''' calls the main program makes, and it always refuses: no licence file is ever opened and no
''' semaphore licence is ever granted. Closing a handle that was never granted is accepted.
''' </summary>
Public Module PPApi

    Public Const PP_SUCCESS As Integer = 0
    Public Const PP_FAILURE As Integer = 1

    ''' <summary>Error code of a refusal: no valid licence file at the path.</summary>
    Public Const PP_ERR_NO_LICENSE As Integer = 17

    Private mstrLastError As String = String.Empty

    ''' <summary>Opens the licence file: always refused; the handle stays zero.</summary>
    Public Function pp_lfopen(ByVal strLicenseFilePath As String, ByVal intFlags As Integer, ByRef ptrHandle As IntPtr) As Integer
        ptrHandle = IntPtr.Zero
        mstrLastError = "No valid licence was found" & If(String.IsNullOrEmpty(strLicenseFilePath), "", " in '" & strLicenseFilePath & "'") & "."
        Return PP_FAILURE
    End Function

    ''' <summary>Closes a licence file handle.</summary>
    Public Function pp_lfclose(ByVal ptrHandle As IntPtr) As Integer
        Return PP_SUCCESS
    End Function

    ''' <summary>Takes one semaphore (concurrent-use) licence: always refused.</summary>
    Public Function pp_semopen(ByVal ptrLicenseHandle As IntPtr, ByVal strSemaphorePath As String, ByRef ptrSemaphoreHandle As IntPtr) As Integer
        ptrSemaphoreHandle = IntPtr.Zero
        mstrLastError = "No licence is available for this session."
        Return PP_FAILURE
    End Function

    ''' <summary>Gives a semaphore licence back.</summary>
    Public Function pp_semclose(ByVal ptrSemaphoreHandle As IntPtr) As Integer
        Return PP_SUCCESS
    End Function

    ''' <summary>Number of the last refusal.</summary>
    Public Function pp_lasterror() As Integer
        Return PP_ERR_NO_LICENSE
    End Function

    ''' <summary>Text of the last refusal.</summary>
    Public Function pp_lasterrortext() As String
        Return mstrLastError
    End Function

End Module
