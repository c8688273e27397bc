Option Strict Off
Option Explicit On
Imports FenreBex.CWin32APIHelper
Imports System.Reflection
Imports GalvoTra
Imports EvlaRo.CDiag

''' <summary>
''' Wraps Win32 session control for COM callers. Each public method first enables the shutdown
''' privilege on this process's token, then asks Windows to end the session.
''' </summary>
<ComClass()> _
Public Class CShutdown

    'object declarations
    Private mobjDiagnostics As EvlaRo.CDiag

    'API declaration
    Private mobjFenreBex As FenreBex.CWin32APIHelper

    Private Declare Function CloseHandle Lib "kernel32" (ByVal hObject As IntPtr) As Boolean

    ''' <summary>
    ''' Optional. While this is Nothing, or tracing is off, errors inside this class are dropped
    ''' without any trace.
    ''' </summary>
    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(ByVal Value As EvlaRo.CDiag)
            mobjDiagnostics = Value
        End Set
    End Property

    Public Sub New()
        Try
            ' If this fails, the helper stays Nothing and every later API call raises into the
            ' calling method's ErrorHandler.
            mobjFenreBex = New FenreBex.CWin32APIHelper
        Catch excep As System.Exception
            'WinAPIObj was not instantiated
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the privilege was enabled and Windows accepted the exit request.
    ''' Otherwise it returns False.
    ''' </summary>
    Public Function LogOff(Optional ByVal blnForce As Boolean = False) As Boolean

        Dim bSuccess As Boolean

        On Error GoTo ErrorHandler

        ' The exit call depends on SeShutdownPrivilege being enabled first, so on failure this
        ' returns the default False.
        If Not AdjustToken() Then
            Exit Function
        End If

        If blnForce Then
            ' EWX_FORCE is ORed onto the action flag, so applications are ended without being
            ' asked.
            bSuccess = CBool(mobjFenreBex.ExitWindowsExAPI(EWX_FORCE Or EWX_LOGOFF, 0))
        Else
            bSuccess = CBool(mobjFenreBex.ExitWindowsExAPI(EWX_LOGOFF, 0))
        End If

        ' Keeps the result assignment from re-entering ErrorHandler.
        On Error Resume Next

        LogOff = bSuccess

        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer
        Dim strErrDesc As String

        lngErrNum = Err.Number
        strErrDesc = Err.Description

        If Not (Diagnostics Is Nothing) Then
            If Diagnostics.IsTraceOn Then
                Diagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.gcolmTraceLineError)
            End If
        End If

        ' Continues after the failing statement, so the caller sees a Boolean rather than an
        ' exception.
        Resume Next
    End Function

    Public Function Reboot(Optional ByVal blnForce As Boolean = False) As Boolean

        Dim bSuccess As Boolean

        On Error GoTo ErrorHandler

        If Not AdjustToken() Then
            Exit Function
        End If

        If blnForce Then
            bSuccess = CBool(mobjFenreBex.ExitWindowsExAPI(EWX_FORCE Or EWX_REBOOT, 0))
        Else
            bSuccess = CBool(mobjFenreBex.ExitWindowsExAPI(EWX_REBOOT, 0))
        End If

        On Error Resume Next

        Reboot = bSuccess

        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer
        Dim strErrDesc As String

        lngErrNum = Err.Number
        strErrDesc = Err.Description

        If Not (Diagnostics Is Nothing) Then
            If Diagnostics.IsTraceOn Then
                Diagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.gcolmTraceLineError)
            End If
        End If

        Resume Next
    End Function

    Public Function ShutDown(Optional ByVal blnForce As Boolean = False) As Boolean

        Dim bSuccess As Boolean

        On Error GoTo ErrorHandler

        If Not AdjustToken() Then
            Exit Function
        End If

        If blnForce Then
            bSuccess = CBool(mobjFenreBex.ExitWindowsExAPI(EWX_FORCE Or EWX_SHUTDOWN, 0))
        Else
            bSuccess = CBool(mobjFenreBex.ExitWindowsExAPI(EWX_SHUTDOWN, 0))
        End If

        On Error Resume Next

        ShutDown = bSuccess

        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer
        Dim strErrDesc As String

        lngErrNum = Err.Number
        strErrDesc = Err.Description

        If Not (Diagnostics Is Nothing) Then
            If Diagnostics.IsTraceOn Then
                Diagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.gcolmTraceLineError)
            End If
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Enables SeShutdownPrivilege on this process's own token. Returns False if any step fails.
    ''' </summary>
    Private Function AdjustToken() As Boolean
        Dim bSuccess As Boolean

        Dim hProc As IntPtr
        Dim hToken As IntPtr
        Dim udtTokenPrivs As TOKEN_PRIVILEGES
        Dim udtPreviousPrivs As TOKEN_PRIVILEGES
        Dim cbPrevious As Integer
        Dim lngLUID As LUID
        'Separate variables needed for Lookup and Adjust API calls

        'Special Key Win 9x/NT Shutdown -----------------------------------------
        'The following code is necessary only under Windows NT/2000.

        On Error GoTo ErrorHandler

        hProc = mobjFenreBex.GetCurrentProcessAPI

        'Here we get the token for this application, so we can modify it:
        If (Not mobjFenreBex.OpenProcessTokenAPI(hProc, (TOKEN_ADJUST_PRIVILEGES Or TOKEN_QUERY), hToken)) Then
            Exit Function
        End If
        'Here we look up the privilege value for the APIs and store it in our local
        'variable:
        If (Not mobjFenreBex.LookupPrivilegeValue("SeShutdownPrivilege", lngLUID, "")) Then
            GoTo L_Return
        End If

        'Here we set up the structure that information will be passed about to and
        'from the API:
        udtTokenPrivs = New TOKEN_PRIVILEGES
        ' Exactly one privilege entry, marked enabled.
        udtTokenPrivs.PrivilegeCount = 1
        udtTokenPrivs.pLuid = lngLUID
        udtTokenPrivs.Attributes = SE_PRIVILEGE_ENABLED

        'As MSDN states, AdjustTokenPrivileges has problems, and we need the third
        'call. This may be unnecessary, but if we don't do it, a Logoff isn't forced.
        'The API worked okay without this on some WinNt boxes, but not on others:
        'Perform the API call:
        'Notice that everything used is ByVal, except for our
        'structure, which we want to update upon return:
        udtPreviousPrivs = New TOKEN_PRIVILEGES
        ' With False as the second argument, only the listed privilege changes and other
        ' privileges are left as they are. The prior state is written into udtPreviousPrivs.
        If (Not mobjFenreBex.AdjustTokenPrivilegesAPI3(hToken, False, udtTokenPrivs, udtPreviousPrivs, cbPrevious)) Then
            GoTo L_Return
        End If

        bSuccess = True

' Both failure paths jump here with bSuccess still False.
L_Return:

        On Error Resume Next

        If Not hToken.Equals(IntPtr.Zero) Then
            CloseHandle(hToken)
        End If

        AdjustToken = bSuccess

        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer
        Dim strErrDesc As String

        lngErrNum = Err.Number
        strErrDesc = Err.Description

        If Not (Diagnostics Is Nothing) Then
            If Diagnostics.IsTraceOn Then
                Diagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.gcolmTraceLineError)
            End If
        End If

        Resume Next
    End Function
End Class
