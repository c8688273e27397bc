Option Strict Off
Option Explicit On

Imports GalvoTra
Imports EvlaRo

''' <summary>
''' One running emulator session: the emulator's window and the HLLAPI connection that drives it.
''' CEmulators keys it by the window handle's decimal text and frees its connection when it is
''' removed.
''' </summary>
<ComClass()>
Public Class CEmulator

#Region " Local Variables "

    Private mobjDiagnostics As CDiag
    Private mhWndEmulator As IntPtr
    Private mobjHllapiConnection As CHllapiConnection

#End Region

#Region " Public Properties "

    ''' <summary>
    ''' Handed on to the HLLAPI connection, so both trace into the same log.
    ''' </summary>
    Public Property Diagnostics() As CDiag
        Get
            Return mobjDiagnostics
        End Get
        Set(value As CDiag)
            mobjDiagnostics = value
            mobjHllapiConnection.Diagnostics = value
        End Set
    End Property

    Public ReadOnly Property HllapiConnection() As CHllapiConnection
        Get
            Return mobjHllapiConnection
        End Get
    End Property

    ''' <summary>
    ''' The emulator's display window (the window whose screen position names its HLLAPI session).
    ''' </summary>
    Public ReadOnly Property WindowHandle() As IntPtr
        Get
            Return mhWndEmulator
        End Get
    End Property

#End Region

#Region " Public Methods "

    Public Sub New()
        MyBase.New()
        mhWndEmulator = IntPtr.Zero
        mobjHllapiConnection = New CHllapiConnection
    End Sub

    ''' <summary>
    ''' A session for the window of a detected emulator, with its definition and the folder of its
    ''' HLLAPI DLL (as CNewWindowQueueThread.AddNewEmulator reports them).
    ''' </summary>
    Public Sub New(ByVal hwndEmulator As IntPtr, ByVal objEmulatorDef As CEmulatorDef, ByVal strHllapiDirectory As String)
        Me.New()
        mhWndEmulator = hwndEmulator
        mobjHllapiConnection.EmulatorDef = objEmulatorDef
        mobjHllapiConnection.HllapiDirectory = strHllapiDirectory
    End Sub

    ''' <summary>
    ''' Loads the emulator's HLLAPI DLL, finds the session whose window is this emulator's window
    ''' (its ShortName) and reads the session's host type. Returns False, with the DLL freed, when
    ''' the DLL cannot be loaded or no single session matches the window.
    ''' </summary>
    Public Function Connect() As Boolean
        Dim blnResult As Boolean = False

        On Error GoTo ErrorHandler

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 2)
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound -> WindowHandle=" & Hex(mhWndEmulator.ToInt32), 2)
        End If

        If mobjHllapiConnection.ConnectDll() Then
            If mobjHllapiConnection.DetermineShortName(mhWndEmulator) Then
                mobjHllapiConnection.DetermineHostType()
                blnResult = True
            Else
                mobjHllapiConnection.FreeConnection()
            End If
        End If

ExitRoutine:
        On Error Resume Next
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Returning " & blnResult.ToString.ToUpper & " -> (ShortName='" & mobjHllapiConnection.ShortName & "')", 2)
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 2)
        End If
        Return blnResult

ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 2, genmTraceLineColor.ErrorColor)
        End If
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)
        Resume ExitRoutine
    End Function

#End Region

End Class
