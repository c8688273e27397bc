Option Strict Off
Option Explicit On

Imports GalvoTra
Imports EvlaRo

''' <summary>
''' The HLLAPI (terminal emulator) technology: the emulator definitions, the project's emulator
''' connections (letters A-Z) and the running emulator sessions. Windows handed to AddWindowHandle
''' are checked against the definitions on the queue's own thread; each one that is a supported
''' emulator becomes a connected CEmulator in Emulators, keyed by its handle's decimal text.
''' </summary>
<ComClass()>
Public Class CTarget_Hllapi

#Region " Local Variables "

    Private mobjDiagnostics As CDiag
    Private mobjEmulatorDefs As CEmulatorDefs
    Private mobjEmulatorConnections As CEmulatorConnections
    Private mobjEmulators As CEmulators
    Private WithEvents mobjNewWindowQueueThread As CNewWindowQueueThread
    Private mobjFTWin32 As FTWin32.CWin32Helper

    Private Const GW_HWNDNEXT As Integer = 2
    Private Const GW_CHILD As Integer = 5

    Private Declare Ansi Function GetWindow Lib "user32" (ByVal hwnd As IntPtr, ByVal wCmd As Integer) As IntPtr

#End Region

#Region " Public Properties "

    Public Property Diagnostics() As CDiag
        Get
            Return mobjDiagnostics
        End Get
        Set(value As CDiag)
            mobjDiagnostics = value
            mobjEmulatorDefs.Diagnostics = value
            mobjEmulatorConnections.Diagnostics = value
            mobjEmulators.Diagnostics = value
            mobjNewWindowQueueThread.Diagnostics = value
            mobjFTWin32.Diagnostics = value
        End Set
    End Property

    Public ReadOnly Property EmulatorConnections() As CEmulatorConnections
        Get
            Return mobjEmulatorConnections
        End Get
    End Property

    Public ReadOnly Property EmulatorDefs() As CEmulatorDefs
        Get
            Return mobjEmulatorDefs
        End Get
    End Property

    Public ReadOnly Property Emulators() As CEmulators
        Get
            Return mobjEmulators
        End Get
    End Property

#End Region

#Region " Public Methods "

    Public Sub New()
        MyBase.New()
        mobjEmulatorDefs = New CEmulatorDefs
        mobjEmulatorConnections = New CEmulatorConnections
        mobjEmulatorConnections.EmulatorDefs = mobjEmulatorDefs
        mobjEmulators = New CEmulators
        mobjNewWindowQueueThread = New CNewWindowQueueThread(mobjEmulatorDefs)
        mobjFTWin32 = New FTWin32.CWin32Helper
    End Sub

    ''' <summary>
    ''' Queues a newly created window to be checked for a supported emulator.
    ''' </summary>
    Public Sub AddWindowHandle(ByVal hwndNewWindow As IntPtr)
        mobjNewWindowQueueThread.AddWindowHandle(hwndNewWindow)
    End Sub

    ''' <summary>
    ''' Drops (and disconnects) the emulators whose window is gone, then queues every window on the
    ''' desktop and waits for the queue, so the emulators already running are detected; those
    ''' already held are kept.
    ''' </summary>
    Public Sub RefreshEmulatorCollection()
        Dim intIndex As Integer
        Dim objEmulator As CEmulator

        On Error GoTo ErrorHandler

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 2)
        End If

        For intIndex = mobjEmulators.Count To 1 Step -1
            objEmulator = mobjEmulators(intIndex)
            If Not mobjFTWin32.IsWindow(objEmulator.WindowHandle) Then
                mobjEmulators.Remove(objEmulator.WindowHandle.ToInt32.ToString)
            End If
        Next intIndex

        QueueWindowAndChildren(mobjFTWin32.GetDesktopWindowHandle())
        ' The queue's thread examines the windows; the emulators it finds are there on return.
        Dim dtmUntil As Date = Now.AddSeconds(30)
        Do Until mobjNewWindowQueueThread.IsIdle OrElse Now > dtmUntil
            Threading.Thread.Sleep(20)
        Loop

ExitRoutine:
        On Error Resume Next
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 2)
        End If
        Exit Sub

ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 2, genmTraceLineColor.ErrorColor)
        End If
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)
        Resume Next
    End Sub

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Queues every descendant window of hwndParent (the desktop's children are the top-level
    ''' windows).
    ''' </summary>
    Private Sub QueueWindowAndChildren(ByVal hwndParent As IntPtr)
        Dim hwndChild As IntPtr = GetWindow(hwndParent, GW_CHILD)

        Do While hwndChild <> IntPtr.Zero
            mobjNewWindowQueueThread.AddWindowHandle(hwndChild)
            QueueWindowAndChildren(hwndChild)
            hwndChild = GetWindow(hwndChild, GW_HWNDNEXT)
        Loop
    End Sub

    ''' <summary>
    ''' Runs on the queue's thread. A window already held as an emulator is left as it is; one whose
    ''' session cannot be connected is not added.
    ''' </summary>
    Private Sub mobjNewWindowQueueThread_AddNewEmulator(ByVal hwndTarget As IntPtr, ByRef objMatchingEmulatorDef As CEmulatorDef, ByVal strMatchingEmulatorExeDirectory As String, ByVal strMatchingEmulatorHllapiDirectory As String) Handles mobjNewWindowQueueThread.AddNewEmulator
        Dim strKey As String = hwndTarget.ToInt32.ToString
        Dim objEmulator As CEmulator

        Try
            If mobjEmulators.ItemExistsByKey(strKey) Then Exit Sub

            objEmulator = New CEmulator(hwndTarget, objMatchingEmulatorDef, strMatchingEmulatorHllapiDirectory)
            objEmulator.Diagnostics = mobjDiagnostics

            If objEmulator.Connect() Then
                mobjEmulators.AddEmulator(objEmulator, strKey)
            End If

        Catch ex As Exception
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & ex.ToString & "'", 2, 0, True, genmTraceLineColor.ErrorColor, True, False)
            End If
        End Try
    End Sub

#End Region

End Class
