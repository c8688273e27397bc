Option Explicit On

Namespace Global.FOXClientLicense

    ''' <summary>
    ''' The Protection PLUS licence API as the program calls it (licence file FTSuite.lf and the
    ''' semaphore licences FTESxx.net). The API host is outside the program: the calls hand on to
    ''' the stand-in in stubs/Licensing, which always refuses.
    ''' </summary>
    Public Module modppAPI

        Public Const PP_SUCCESS As Integer = Global.Licensing.PPApi.PP_SUCCESS
        Public Const PP_FAILURE As Integer = Global.Licensing.PPApi.PP_FAILURE

        Public Function pp_lfopen(ByVal strLicenseFilePath As String, ByVal intFlags As Integer, ByRef ptrHandle As IntPtr) As Integer
            Return Global.Licensing.PPApi.pp_lfopen(strLicenseFilePath, intFlags, ptrHandle)
        End Function

        Public Function pp_lfclose(ByVal ptrHandle As IntPtr) As Integer
            Return Global.Licensing.PPApi.pp_lfclose(ptrHandle)
        End Function

        Public Function pp_semopen(ByVal ptrLicenseHandle As IntPtr, ByVal strSemaphorePath As String, ByRef ptrSemaphoreHandle As IntPtr) As Integer
            Return Global.Licensing.PPApi.pp_semopen(ptrLicenseHandle, strSemaphorePath, ptrSemaphoreHandle)
        End Function

        Public Function pp_semclose(ByVal ptrSemaphoreHandle As IntPtr) As Integer
            Return Global.Licensing.PPApi.pp_semclose(ptrSemaphoreHandle)
        End Function

        Public Function pp_lasterrortext() As String
            Return Global.Licensing.PPApi.pp_lasterrortext()
        End Function

    End Module

End Namespace
