Option Strict Off
Option Explicit On

Imports EvlaRo.modDebugging
Imports FTWin32.modAPI_Windows

<ComClass()>
Partial Public Class CHllapiConnection

    '-----------------------------------------------------------------------------------------------------
    'Module Name    :   clsConnection
    '
    '
    '************************************** THIS IS FOR THE HLLAPI INTERFACE ******************************************
    '
    'This Module:
    '   -   sets the EmulatorDef Object for the CHllapiConnection Class
    '   -   provides the following return values regarding the emulator being connected to:
    '       -   Emulator ShortName
    '       -   Hllapi compliance type
    '       -   Emulator Type
    '   -   establishes a connection to the Hllapi Emulator Interface
    '   -   identifies the ShortName of the emulator that will be used throughout the Diagnostics
    '       -   It does so by testing each Hllapi session and looks to see which one's
    '           screen coordinates match the coordinates obtained via GetWindowScreenRect.
    '
    '*************************************************************************************************************************

    'Module Level Variables
    Private mobjDiagnostics As EvlaRo.CDiag
    Private mobjEmulatorDef As CEmulatorDef
    Private mobjEmulatorDefs As CEmulatorDefs
    Private mobjFTWin32 As FTWin32.CWin32Helper
    Private mobjHllapiAPI As FTHllapiAPI.CHllapiAPI
    Private mvenmHllapiType As GalvoTra.genmHllapiType
    Private mvenmHostType As GalvoTra.genmHostType        'The New HostType value
    Private mstrShortName As String
    Private mblnSessionParamsSet As Boolean
    Private mstrHllapiDirectory As String

    ''' <summary>
    ''' Takes hwnd as a 32-bit Integer, so DetermineShortName narrows its IntPtr before calling. A
    ''' nonzero brepaint repaints the window.
    ''' </summary>
    Public Declare Function MoveWindow Lib "user32.dll" (ByVal hwnd As Integer, ByVal X As Integer, ByVal Y As Integer, _
                                                         ByVal nwidth As Integer, ByVal nHeight As Integer, ByVal brepaint As Integer) As Boolean

    '*************************************************************************************************************************

    Public WriteOnly Property Diagnostics() As EvlaRo.CDiag
        Set(value As EvlaRo.CDiag)
            '=======================================================================================================
            mobjDiagnostics = value
            ' The helpers are created in New. The checks matter only if construction failed
            ' partway, which the empty Catch hides.
            If Not mobjHllapiAPI Is Nothing Then
                mobjHllapiAPI.Diagnostics = mobjDiagnostics
            End If
            If Not mobjFTWin32 Is Nothing Then
                mobjFTWin32.Diagnostics = mobjDiagnostics
            End If
            '=======================================================================================================
        End Set
    End Property


    ''' <summary>
    ''' ConnectDll combines this directory with the EmulatorDef's HllapiFileName. It starts empty.
    ''' </summary>
    Public Property HllapiDirectory() As String
        Get
            Return mstrHllapiDirectory
        End Get
        Set(value As String)
            mstrHllapiDirectory = value
        End Set
    End Property


    Public ReadOnly Property HostType() As GalvoTra.genmHostType
        Get
            'PURPOSE:   To return the current HostType
            Return mvenmHostType
        End Get
    End Property


    Public Property EmulatorDef() As CEmulatorDef
        Get
            'PURPOSE:   Returns the EmulatorDef Object for the Class
            Return mobjEmulatorDef
        End Get
        Set(value As CEmulatorDef)
            'PURPOSE:   Sets the EmulatorDef Object for the Class
            mobjEmulatorDef = value
        End Set
    End Property


    Public Property EmulatorDefs() As CEmulatorDefs
        Get
            Return mobjEmulatorDefs
        End Get
        Set(value As CEmulatorDefs)
            '=======================================================================================================
            mobjEmulatorDefs = value
            '=======================================================================================================
        End Set
    End Property


    ''' <summary>
    ''' EmulatorDef must be set first. This getter has no error handling, so an unset EmulatorDef
    ''' raises to the caller.
    ''' </summary>
    Public ReadOnly Property EmulatorType() As GalvoTra.genmEmulatorType
        Get
            '=======================================================================================================
            Return mobjEmulatorDef.EmulatorType
            '=======================================================================================================
        End Get
    End Property


    ''' <summary>
    ''' Same precondition as EmulatorType: EmulatorDef must be set.
    ''' </summary>
    Public ReadOnly Property HllapiType() As GalvoTra.genmHllapiType
        Get
            Return mobjEmulatorDef.HllapiType

        End Get
    End Property


    ''' <summary>
    ''' Never raises. Any fault reads as False.
    ''' </summary>
    Public ReadOnly Property IsConnected() As Boolean
        Get

            'Local variable(s) to hold property VALUE
            Dim blnReturnValue As Boolean = False

            'Set property VALUE here
            '-------------------------------------------------------------------------------------------------------


            On Error GoTo L_ERROR

            'Issue the Hllapi request to obtain information
            blnReturnValue = mobjHllapiAPI.DllIsConnected
            ' Reached directly on success, or through Resume Next after a fault in DllIsConnected.
            ' In the fault case blnReturnValue is still False, so the property reports not
            ' connected.
            On Error Resume Next

            'Set the function's return value
            IsConnected = blnReturnValue

            Exit Property

L_ERROR:

            Dim lngErrNum As Integer = Err.Number  'ERROR NUMBER
            Dim strErrDesc As String = Err.Description  'ERROR DESCRIPTION

            'DEBUG
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
            End If

            'Continue with the next statement after the one that caused the error was encountered
            Resume Next

        End Get
    End Property


    Public ReadOnly Property ShortName() As String
        Get
            Return mstrShortName
        End Get
    End Property


    Public Sub New()

        'PURPOSE:   Class initialization procedure
        Try

            '=======================================================================================================
            'Interfaces for the Class
            mobjFTWin32 = New FTWin32.CWin32Helper
            ' If construction throws, the empty Catch leaves later fields unset. Methods then
            ' fault into their error handlers.
            mobjHllapiAPI = New FTHllapiAPI.CHllapiAPI
            '=======================================================================================================

            '=======================================================================================================
            'Initialize the Emulator Def Object
            mobjEmulatorDef = Nothing
            '=======================================================================================================

            '=======================================================================================================
            'Initialize Enumerations
            mvenmHllapiType = GalvoTra.genmHllapiType.NoType
            mvenmHostType = GalvoTra.genmHostType.NONE
            '=======================================================================================================

            '=======================================================================================================
            'Initialize Strings
            mstrShortName = ""
            mstrHllapiDirectory = ""
            '=======================================================================================================

        Catch ex As Exception

        End Try

    End Sub


    '-----------------------------------------------------------------------------------------------------------
    'PROCEDURE/FUNCTION:                                    CHllapiConnection
    'Function Name:     ClearInputInhibit()
    '
    'PURPOSE:           Issues the Hllapi Reset request (function 13).  When the emulator reports that
    '                   input is inhibited, the screen is unlocked.
    '
    'PARAMETERS:
    'Parameter:         'PURPOSE:
    'strReturnErr       'error text returned by the unlock request
    '
    'RETURNS:           Boolean (True when the input inhibit state was cleared or not present)
    '-----------------------------------------------------------------------------------------------------------
    Public Function ClearInputInhibit(Optional ByRef strReturnErr As String = "") As Boolean
        '=======================================================================================================

        'Initialize variable(s)
        Dim intDataLength As Integer
        Dim enmHllapiReturnCode As GalvoTra.genmHLLAPIReturnCode = 0
        Dim bytDataString() As Byte = Nothing
        Dim blnReturnValue As Boolean = False
        ' Starts at -1 so that, on the Tandem path, the call counts as failed unless the request
        ' sets it to 0.
        Dim intFunctionReturn As Integer = -1

        On Error GoTo L_ERROR

        'Trace the entrance into the function
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod())
        End If

        'Determine the length of the data buffer
        If mobjEmulatorDef.PComm4Default Then
            ' The reset buffer is 104 bytes when PComm4Default is set, otherwise 103. The same
            ' length is passed with the buffer, so both must change together.
            intDataLength = 104
        Else
            intDataLength = 103
        End If

        ' Every byte is a space, which is single-byte in the ANSI code page, so the array length
        ' equals intDataLength.
        bytDataString = System.Text.Encoding.Default.GetBytes(Space(intDataLength))

        'Issue the Hllapi Reset request
        FTHLLAPI(13, bytDataString, intDataLength, enmHllapiReturnCode, intFunctionReturn)

        If mobjEmulatorDef.HllapiType = GalvoTra.genmHllapiType.Tandem Then

            If intFunctionReturn = 0 Then

                ' On the Tandem path, the HLLAPI return code is trusted only when
                ' intFunctionReturn is 0. Any other value returns False without trying to unlock.
                If enmHllapiReturnCode = GalvoTra.genmHLLAPIReturnCode.InputInhibited Then
                    blnReturnValue = Execute_UnlockScreen(strReturnErr)
                Else
                    blnReturnValue = True
                End If

            Else

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                                                   "The TANDEM function call FAILED -> intFunctionReturn = " & intFunctionReturn.ToString, _
                                                                                   0, 0, True)
                End If

                blnReturnValue = False

            End If

        ElseIf enmHllapiReturnCode = GalvoTra.genmHLLAPIReturnCode.InputInhibited Then

            blnReturnValue = Execute_UnlockScreen(strReturnErr)

        Else

            ' No inhibit reported counts as success without issuing an unlock.
            blnReturnValue = True

        End If

L_Exit:

        ' Exit code runs with Resume Next so a fault while tracing or returning does not re-enter
        ' L_ERROR.
        On Error Resume Next

        'Trace the exit of the function
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod())
        End If

        'Set the function's return value
        ClearInputInhibit = blnReturnValue

        Exit Function


' The error handler traces the fault and resumes at the next statement. Exceptions never reach the
' caller, and the result stays at whatever was set before the fault.
L_ERROR:

        Dim lngErrNum As Integer = Err.Number  'ERROR NUMBER
        Dim strErrDesc As String = Err.Description  'ERROR DESCRIPTION

        'DEBUG
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        End If

        'Error description does not need to be overly elaborate
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        'Continue with the next statement after the one that caused the error was encountered
        Resume Next

    End Function


    ''' <summary>
    ''' Returns True only when the HLLAPI DLL was found and its ConnectDll call succeeded. Failures
    ''' are traced, not raised.
    ''' </summary>
    Public Function ConnectDll() As Boolean
        'PURPOSE:   Establish a connection with the appropriate Hllapi Emulator Interface.

        On Error GoTo L_ERROR

        'Initialize variable(s)
        Dim blnReturnValue As Boolean = False

        'Trace the entrance into the function
        If Not mobjDiagnostics Is Nothing Then
            With mobjDiagnostics
                If .IsTraceOn Then .AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 3)
            End With
        End If

        'Ensure that the EmulatorDef has been set for the class
        If mobjEmulatorDef Is Nothing Then

            If Not mobjDiagnostics Is Nothing Then
                With mobjDiagnostics
                    If .IsTraceOn Then .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                     "WARNING: mobjEmulatorDef is NOTHING -> ABORT Connect!", 3, 0, True, GalvoTra.genmTraceLineColor.ErrorMsg)
                End With
            End If

        Else

            'Connect to a the appropriate Hllapi object
            With mobjHllapiAPI

                ' The DLL path is HllapiDirectory combined with the EmulatorDef's HllapiFileName.
                Dim strDir As String = mobjFTWin32.FinishPath(mstrHllapiDirectory, mobjEmulatorDef.HllapiFileName)

                ' The DLL is loaded only when the file exists. A missing file returns False.
                If mobjFTWin32.FileExists(strDir, True, False) Then

                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                                                       "Hllapi Dll ('" & strDir & "') EXISTS -> Load the Dll", 3)
                    End If

                    blnReturnValue = .ConnectDll(strDir, mobjEmulatorDef.EmulatorType)

                    If blnReturnValue Then

                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                                                           "Call to mobjHllapiAPI.ConnectDll('" & strDir & "') -> SUCCEEDED!", 3, , , GalvoTra.genmTraceLineColor.DebugOuterFunction)
                        End If

                    Else

                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                                                           "Call to mobjHllapiAPI.ConnectDll('" & strDir & "') -> FAILED!", 3, , , GalvoTra.genmTraceLineColor.ErrorMsg)
                        End If

                    End If

                Else

                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                                                       "Hllapi Dll ('" & strDir & "') does NOT Exist -> FAILED to Load Dll!", 3, , , GalvoTra.genmTraceLineColor.ErrorMsg)
                    End If

                End If

            End With

        End If


L_Exit:

        On Error Resume Next

        'Set the function's return value
        ConnectDll = blnReturnValue

        'Trace the exit of the function
        If Not mobjDiagnostics Is Nothing Then
            With mobjDiagnostics
                If .IsTraceOn Then .AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 3)
            End With
        End If

        Exit Function


' As in the other handlers, execution resumes after the faulting statement. blnReturnValue stays
' False unless it was already set.
L_ERROR:

        Dim lngErrNum As Integer = Err.Number  'ERROR NUMBER
        Dim strErrDesc As String = Err.Description  'ERROR DESCRIPTION

        'DEBUG
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        End If

        'Error description does not need to be overly elaborate
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        'Continue with the next statement after the one that caused the error was encountered
        Resume Next


    End Function


    ''' <summary>
    ''' Reads the host type through the session status query and stores it in the class. Returns
    ''' False when there is no connection, the wait fails or the query fails. A temporary connection
    ''' is opened only when blnTemporarilyAutoConnectDll is True, and it is freed on exit.
    ''' </summary>
    Public Function DetermineHostType(Optional ByVal blnTemporarilyAutoConnectDll As Boolean = False, Optional ByRef venmHostType As GalvoTra.genmHostType = GalvoTra.genmHostType.NONE) As Boolean

        'Sub Name:          DetermineHostType()
        'Inputs:            blnTemporarilyAutoConnectDll, venmHostType
        'Returns:           Boolean (True/False)
        'Side Effects:      Stores the Emulator Host Type value in the class
        '
        '
        'PURPOSE:           This routine captures the Emulator's Host Type via the Hllapi
        '                   session status request.  When the Hllapi Connection has not been
        '                   established, it may be made temporarily.


        'Initialize variable(s)
        Dim strStringToFind As String = String.Empty
        Dim enmHostType As GalvoTra.genmHostType = 0      'The New HostType value
        Dim blnHllapiDllWasTemporarilyConnected As Boolean = False

        On Error GoTo L_ERROR

        'Initialize return variable(s)
        DetermineHostType = False
        ' Reset up front so a caller sees NONE whenever the function returns False.
        venmHostType = GalvoTra.genmHostType.NONE

        'Trace the entrance into the function
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                0, GalvoTra.genmTraceLineColor.DebugOuterFunction1)
            End If
        End If

        'Ensure that the Hllapi Connection has already been established
        If Not IsConnected Then

            'The flag(s) indicate(s) that the Hllapi connection has NOT been established
            If blnTemporarilyAutoConnectDll Then

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                     "IsConnected() = False -> blnTemporarilyAutoConnectDll = True -> TEMPORARILY CONNECT Hllapi Dll to obtain HostType", _
                                                     0, 0, False, GalvoTra.genmTraceLineColor.WarningMsg)
                    End If
                End If

                'Attempt to connect to the DLL
                ConnectDll()

                'Test that the call to "ConnectDll" was successful
                If IsConnected Then

                    'The call to "ConnectDll" WAS successful
                    blnHllapiDllWasTemporarilyConnected = True

                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                         "Hllapi was NOT Connected -> blnTemporarilyAutoConnectDll = True -> Successfully CONNECTED to Hllapi Dll (but it's a TEMP Connection)", _
                                                         0, , , GalvoTra.genmTraceLineColor.DebugOuterFunction1)
                        End If
                    End If

                Else

                    'The call to "ConnectDll" FAILED

                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                         "Hllapi was NOT Connected -> blnTemporarilyAutoConnectDll = True -> FAILED to make TEMP Connection with Hllapi Dll -> Abort Function", _
                                                         0, , , GalvoTra.genmTraceLineColor.DebugOuterFunction1)
                        End If
                    End If

                    ' L_Exit skips FreeConnection here because blnHllapiDllWasTemporarilyConnected
                    ' is still False.
                    GoTo L_Exit

                End If

            Else

                'Cannot run the test because the Hllapi connection has not been established
                'L_Exit routine will do all the trace exit logic
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                     "Hllapi was NOT Connected -> blnTemporarilyAutoConnectDll = False -> Abort Function", _
                                                     0, , , GalvoTra.genmTraceLineColor.DebugOuterFunction1)
                    End If
                End If

                GoTo L_Exit

            End If

        End If

        ' The host type is queried only after WaitForReady succeeds, with inhibited input cleared.
        ' Otherwise the function returns False.
        If WaitForReady(10, strStringToFind, "", GalvoTra.genmClearInputInhibitSettings.ClearIfInhibited) Then

            Dim intCols As Integer = 0
            Dim intRows As Integer = 0

            ' Columns and rows are requested by the query but not used afterwards.
            If Not FUNCT_QuerySessionStatus_22(intCols, intRows, enmHostType, "") Then

                strStringToFind = "Unable to search the screen.  The screen size could not be obtained."

            Else
                'Store the type of Host we have detected
                If Not enmHostType = GalvoTra.genmHostType.NONE Then
                    mvenmHostType = enmHostType
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                         "Storing Host Type -> Setting (mvenmHostType=" & _
                                                         enmHostType.ToString & ")", 0, , , GalvoTra.genmTraceLineColor.DebugOuterFunction1)
                        End If
                    End If
                End If

                '==========================================================================================================
                'All data for the Emulator Def should be captured at this point in time
                'so set the Emulator Def's variables based upon what has been found for
                'this emulator's data
                SetEmulatorSessionParams()

                'Return the HostType obtained through the call to FUNCT_QuerySessionStatus_22
                venmHostType = enmHostType

                'Return back from the function call
                DetermineHostType = True
            End If

        End If


L_Exit:

        On Error Resume Next

        'Ensure that trace happens appropriately
        If Not mobjDiagnostics Is Nothing Then

            'Trace the exit of the function
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                0, GalvoTra.genmTraceLineColor.DebugOuterFunction1)
            End If

        End If

        ' Frees only a connection this call opened. A connection that already existed is left in
        ' place.
        If blnTemporarilyAutoConnectDll And blnHllapiDllWasTemporarilyConnected Then

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                    "blnHllapiDllWasTemporarilyConnected = True -> Hllapi Connection is TEMPORARY -> Disconnect and Free the Hllapi Dll via -> FreeConnection()", _
                                                    0, , , GalvoTra.genmTraceLineColor.DebugOuterFunction1)
                End If
            End If

            'Disconnect and free the Hllapi Dll (ultimately destroys the Hllapi
            'Object and frees the memory used by the Hllapi Dll)
            FreeConnection()

        End If

        Exit Function


' Resuming may continue into later steps of the function. DetermineHostType stays False unless it
' was set before the fault.
L_ERROR:

        Dim lngErrNum As Integer = Err.Number  'ERROR NUMBER
        Dim strErrDesc As String = Err.Description  'ERROR DESCRIPTION

        'DEBUG
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        End If

        'Error description does not need to be overly elaborate
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        'Continue with the next statement after the one that caused the error was encountered
        Resume Next

    End Function


    ''' <summary>
    ''' Finds the ShortName of the HLLAPI session whose window LEFT/TOP matches the target window.
    ''' Returns True only when exactly one session matches. When several match, it moves the window
    ''' and recurses, with no limit on depth. Needs IsConnected, or a temporary connection via
    ''' blnTemporarilyAutoConnectDll, and a set EmulatorDef.
    ''' </summary>
    Public Function DetermineShortName(ByVal hwndTarget As IntPtr, _
                                        Optional ByVal blnTemporarilyAutoConnectDll As Boolean = False, _
                                        Optional ByRef strShortName As String = "", _
                                        Optional ByVal intTRACE_INDENT As Integer = 3) As Boolean
        'PURPOSE:   To identify the Hllapi ShortName for the emulator being run.  Each Hllapi session's
        '           window coordinates are compared with the Emulator's window coordinates.  When more than
        '           one session matches, the Emulator's window is moved by 1 pixel and the function calls
        '           itself until a unique ShortName is determined.
        '           blnTemporarilyAutoConnectDll=True allows this function to make a TEMP connection to the
        '           Hllapi Dll.  This connectivity is automatically disconnected when the function has completed.
        '           IMPORTANT: hwndTarget variable is EITHER the MDIClient (Top-Level CONTAINER) or the Direct Parent
        '           Window (in Client/Server apps)


        Dim rectEmulatorScreen As RECT

        'Initialize Return Variables
        Dim strTestShortName As String = String.Empty
        Dim lngLEFT As Integer = 0
        Dim lngTOP As Integer = 0
        Dim lngWidth As Integer = 0
        ' Filled by GetEmulatorWindowInfo but not used in the match.
        Dim lngHeight As Integer = 0
        Dim strCandidates(0) As String
        Dim blnWindowCandidate As Boolean = False
        Dim blnHllapiDllWasTemporarilyConnected As Boolean = False
        Dim hwndEmulatorTopWindow As IntPtr = System.IntPtr.Zero

        Dim aryarrSessions() As Char = New Char(0) {}

        On Error GoTo L_ERROR

        'Initialize return variable(s)
        DetermineShortName = False

        'Trace the entrance into the function

        If Not mobjDiagnostics Is Nothing Then

            With mobjDiagnostics
                If .IsTraceOn Then

                    .AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), intTRACE_INDENT)

                    'INPUT PARAMS
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                  "Inbound params -> hwndTarget=" & Hex(hwndTarget.ToInt32()), _
                                  intTRACE_INDENT)
                End If
            End With
        End If

        'Ensure that the Hllapi Connection has already been established
        If Not IsConnected Then

            'The flag(s) indicate(s) that the Hllapi connection has NOT been established
            If blnTemporarilyAutoConnectDll Then

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                     "IsConnected() = False -> blnTemporarilyAutoConnectDll = True -> TEMPORARILY CONNECT Hllapi Dll to obtain ShortName", _
                                                     intTRACE_INDENT, 0, False, GalvoTra.genmTraceLineColor.WarningMsg)
                    End If
                End If

                'Attempt to connect to the DLL
                ConnectDll()

                'Test that the call to "ConnectDll" was successful
                If IsConnected Then

                    'The call to "ConnectDll" WAS successful
                    blnHllapiDllWasTemporarilyConnected = True

                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                         "Hllapi was NOT Connected -> blnTemporarilyAutoConnectDll = True -> Successfully CONNECTED to Hllapi Dll (but it's a TEMP Connection)", _
                                                         intTRACE_INDENT)
                        End If
                    End If

                Else

                    'The call to "ConnectDll" FAILED

                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                         "Hllapi was NOT Connected -> blnTemporarilyAutoConnectDll = True -> FAILED to make TEMP Connection with Hllapi Dll -> Abort Function", _
                                                         intTRACE_INDENT)
                        End If
                    End If

                    GoTo L_Exit

                End If

            Else

                'Cannot run the test because the Hllapi connection has not been established
                'L_Exit routine will do all the trace exit logic
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                     "Hllapi was NOT Connected -> blnTemporarilyAutoConnectDll = False -> Abort Function", _
                                                     intTRACE_INDENT)
                    End If
                End If

                GoTo L_Exit

            End If

        End If

        'Get the screen coordinates of the Emulator's Window for the hwndTarget Object passed in to this procedure

        If mobjEmulatorDef.CoordinatesReturned = GalvoTra.genmEmulCoordinates.TopMDI Then

            'Get the TopMDI window of the emulator
            hwndEmulatorTopWindow = mobjFTWin32.GetTopParentWindow(hwndTarget)
            mobjFTWin32.GetWindowScreenRect(hwndEmulatorTopWindow, rectEmulatorScreen)

        Else

            'Get the screen coordinates of the hwndEmulator object
            mobjFTWin32.GetWindowScreenRect(hwndTarget, rectEmulatorScreen)

        End If

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                              "rectEmulatorScreen -> (L=" & rectEmulatorScreen.Left & _
                                              ", T=" & rectEmulatorScreen.Top & ", W=" & (rectEmulatorScreen.Right - rectEmulatorScreen.Left) & _
                                              ", H=" & (rectEmulatorScreen.Bottom - rectEmulatorScreen.Top) & ")", _
                                              intTRACE_INDENT)
            End If
        End If

        ' If the session list cannot be obtained, the function returns False and leaves
        ' strShortName and mstrShortName as they were.
        If Not FUNCT_QuerySessions_10(aryarrSessions) Then
            'Terminate the function
        Else

            ' Each session entry is a single Char. It is turned into a one-character ShortName
            ' under Option Strict Off.
            For intSearchCount As Integer = 0 To aryarrSessions.GetUpperBound(0)

                'Get the ShortName of the current session
                strTestShortName = aryarrSessions(intSearchCount)

                'Get the Window coordinates for the strTestShortName object
                If GetEmulatorWindowInfo(lngLEFT, lngTOP, lngWidth, lngHeight, strTestShortName) Then

                    ' Reset for every session so an earlier match does not carry over.
                    blnWindowCandidate = False

                    Dim intMoveRatio As Integer

                    If rectEmulatorScreen.Left >= 0 Then
                        ' Scale the session's reported LEFT before comparing. "/" divides as
                        ' Double, and Floor keeps the whole part. For example, 510 / 255 = 2.0,
                        ' which gives 512, while 254 stays 254 and 255 becomes 256. Reported
                        ' values from 0 to 254 pass through unchanged.
                        intMoveRatio = CInt(Math.Floor(lngLEFT / 255))
                        lngLEFT = lngLEFT + intMoveRatio

                    Else
                        ' This branch is chosen by the sign of the target window's Left, not by
                        ' the session's value. For example, 65000 - 65280 = -280, and -280 / 255 =
                        ' -1.098, which Floor turns into -2, giving -282. Math.Floor is needed
                        ' here: integer division "\" truncates toward zero and would give -281.
                        lngLEFT = lngLEFT - 65280
                        intMoveRatio = CInt(Math.Floor(lngLEFT / 255))
                        lngLEFT = lngLEFT + intMoveRatio

                    End If

                    If rectEmulatorScreen.Top >= 0 Then
                        intMoveRatio = CInt(Math.Floor(lngTOP / 255))
                        lngTOP = lngTOP + intMoveRatio

                    Else
                        ' TOP follows the same rule as LEFT. For example, 65270 - 65280 = -10, and
                        ' Floor(-10 / 255) = -1, giving -11. Width and height are read but never
                        ' compared.
                        lngTOP = lngTOP - 65280
                        intMoveRatio = CInt(Math.Floor(lngTOP / 255))
                        lngTOP = lngTOP + intMoveRatio

                    End If

                    'If the candidate window and the target have the same LEFT/TOP coordinates
                    'then the strTestShortName is considered a CANDIDATE for being the ShortName

                    If rectEmulatorScreen.Left = lngLEFT And rectEmulatorScreen.Top = lngTOP Then
                        blnWindowCandidate = True

                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                              "FOUND CANDIDATE: rectEmulatorScreen's LEFT and TOP match " & _
                                                              "-> (strTestShortName='" & strTestShortName & "')", _
                                                              intTRACE_INDENT, 0, False, GalvoTra.genmTraceLineColor.CallbacksAPI)
                            End If
                        End If

                    End If

                    If blnWindowCandidate Then

                        'The current strTestShortName is a CANDIDATE for the REAL ShortName
                        'Store it in an array
                        If strCandidates(0) <> String.Empty Then
                            ReDim Preserve strCandidates(strCandidates.GetUpperBound(0) + 1)
                        End If
                        strCandidates(strCandidates.GetUpperBound(0)) = strTestShortName


                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                                  "Found WORKING Short Name:  '" & strTestShortName & "'", _
                                                                  intTRACE_INDENT)
                            End If
                        End If

                    End If

                Else

                    ' A session whose window coordinates cannot be read is skipped and never
                    ' becomes a candidate.
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                          "FAILED to obtain the window coordinates " & _
                                                          "-> (strTestShortName='" & strTestShortName & "')", _
                                                          intTRACE_INDENT, 0, False, GalvoTra.genmTraceLineColor.CallbacksAPI)
                        End If
                    End If

                End If

            Next intSearchCount

            ' The array never shrinks, so an upper bound of 0 with an empty slot 0 means no
            ' session matched.
            If strCandidates.GetUpperBound(0) = 0 And strCandidates(0) = String.Empty Then

                'The Shortname could NOT be determined based upon the screen coordinates
                'of the emulator object

            ElseIf strCandidates.GetUpperBound(0) = 0 Then
                '   Only ONE candidate discovered -> this is the ShortName

                'Set the ShortName to be that of the CANDIDATE discovered
                strShortName = strCandidates(0)

                'Set the class varible to the true Emulator ShortName determined
                mstrShortName = strShortName

                ' mstrShortName is updated only when exactly one session matched.
                DetermineShortName = True

            Else

                'More than one strShortName candidate discovered
                'so *move* the object by 1 pixel to try to force a
                'break from the first candidate to the second
                'Attempt to move the window object to a new position
                MoveWindow(CType(If(hwndEmulatorTopWindow <> System.IntPtr.Zero, hwndEmulatorTopWindow, hwndTarget), Int32), rectEmulatorScreen.Left + 1, rectEmulatorScreen.Top, _
                           (rectEmulatorScreen.Right - rectEmulatorScreen.Left), (rectEmulatorScreen.Bottom - rectEmulatorScreen.Top), -1)

                If Not mobjDiagnostics Is Nothing Then
                    'Add Beginning Recursive Iteration Divider
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceDivider("%", intTRACE_INDENT + 1, 100, GalvoTra.genmTraceLineColor.Divider)
                End If

                'Recursive-ly Call Itself Until Unique ShortName Determined
                DetermineShortName = DetermineShortName(hwndTarget, False, strShortName, intTRACE_INDENT + 1)

                If Not mobjDiagnostics Is Nothing Then
                    'Add Ending Recursive Iteration Divider
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceDivider("%", intTRACE_INDENT + 1, 100, GalvoTra.genmTraceLineColor.Divider)
                End If

            End If

        End If

L_Exit:

        On Error Resume Next

        ' Both flags must be True. Nested calls pass False, and a failed connect never sets the
        ' second flag, so only a connection opened by this call is freed here.
        If blnTemporarilyAutoConnectDll And blnHllapiDllWasTemporarilyConnected Then

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                 "blnHllapiDllWasTemporarilyConnected = True -> Hllapi Connection is TEMPORARY -> Disconnect and Free the Hllapi Dll via -> FreeConnection()", _
                                                 intTRACE_INDENT)
                End If
            End If

            'Disconnect and free the Hllapi Dll (ultimately destroys the Hllapi
            'Object and frees the memory used by the Hllapi Dll)
            FreeConnection()

        End If

        'Ensure that trace happens appropriately
        If Not mobjDiagnostics Is Nothing Then

            If mobjDiagnostics.IsTraceOn Then
                'RETURN PARAMS
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Returning " & _
                                             CStr(DetermineShortName) & " -> (strShortName='" & strShortName & "')", intTRACE_INDENT)

                'Trace the exit of the function
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), intTRACE_INDENT)
            End If

        End If

        Exit Function


' Resume Next continues the search after the faulting statement, so a bad session does not stop
' the loop.
L_ERROR:

        Dim lngErrNum As Integer = Err.Number  'ERROR NUMBER
        Dim strErrDesc As String = Err.Description  'ERROR DESCRIPTION

        'DEBUG
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, intTRACE_INDENT)
        End If

        'Error description does not need to be overly elaborate
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        'Continue with the next statement after the one that caused the error was encountered
        Resume Next

    End Function


    ''' <summary>
    ''' Used both by callers and by the temporary-connection cleanup in DetermineHostType and
    ''' DetermineShortName.
    ''' </summary>
    Public Sub FreeConnection()
        'PURPOSE:   Disconnect the application from the Emulator Api thereby
        'PURPOSE:   terminating what it has connected to

        On Error GoTo L_ERROR

        'Document the entrance to the procedure
        If Not mobjDiagnostics Is Nothing Then
            With mobjDiagnostics
                If .IsTraceOn Then
                    .AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 1, GalvoTra.genmTraceLineColor.DebugHelperFunction)
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                    "Call FUNCT_DisconnectPS_2() -> Call FUNCT_ResetSystem_21() -> Call mobjHllapiAPI.FreeDll()", _
                                    0, 0, False, GalvoTra.genmTraceLineColor.DebugHelperFunction)
                End If
            End With
        End If

        Dim enmHllapiReturnCode As GalvoTra.genmHLLAPIReturnCode = 0

        'Hangup the connection
        FUNCT_DisconnectPS_2(enmHllapiReturnCode, "")
        FUNCT_ResetSystem_21()
        'Free the connection to the Hllapi DLL interface
        mobjHllapiAPI.FreeDll()

L_Exit:

        'Document the exit of the procedure
        On Error Resume Next
        If Not mobjDiagnostics Is Nothing Then
            With mobjDiagnostics
                If .IsTraceOn Then .AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 1, GalvoTra.genmTraceLineColor.DebugHelperFunction)
            End With
        End If

        Exit Sub


' Resuming lets the remaining disconnect steps and FreeDll run after a fault.
L_ERROR:

        Dim lngErrNum As Integer = Err.Number  'ERROR NUMBER
        Dim strErrDesc As String = Err.Description  'ERROR DESCRIPTION

        'DEBUG
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
        End If

        'Error description does not need to be overly elaborate
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        'Continue with the next statement after the one that caused the error was encountered
        Resume Next

    End Sub


    '-----------------------------------------------------------------------------------------------------------
    'Sub Name:      GetCurrentCursorRowAndCol()
    '
    'Inputs:        ByRef intCursorRow
    '               ByRef intCursorColumn
    'Returns:       Boolean (True when the cursor location was obtained)
    '
    'PURPOSE:       This function:
    ' - is used to obtain the cursor's row and column coordinates
    '
    'ISSUES:        None
    '-----------------------------------------------------------------------------------------------------------
    Public Function GetCurrentCursorRowAndCol(ByRef intCursorRow As Integer, ByRef intCursorColumn As Integer) As Boolean
        '=====================================================================================================================

        'Initialize variable(s)
        Dim intReturnColumn As Integer
        Dim intReturnRow As Integer

        On Error GoTo L_ERROR

        Dim blnResult As Boolean = False

        If Not mobjDiagnostics Is Nothing Then
            With mobjDiagnostics
                If .IsTraceOn Then
                    .AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BEFORE calling FUNCT_QueryCursorLoc_7().", _
                                  0, 0, False)
                End If
            End With
        End If

        Dim enmHllapiReturnCode As GalvoTra.genmHLLAPIReturnCode = 0

        ' The HLLAPI return code is collected but not used. Success is decided by the query's own
        ' Boolean.
        If FUNCT_QueryCursorLoc_7(intReturnRow, intReturnColumn, enmHllapiReturnCode, "") Then
            blnResult = True
        End If

        If Not mobjDiagnostics Is Nothing Then
            With mobjDiagnostics
                If .IsTraceOn Then .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                                 "AFTER calling FUNCT_QueryCursorLoc_7() -> " & _
                                                 "(blnResult=" & CStr(blnResult.ToString) & ")", _
                                                 0, 0, False)
            End With
        End If

        ' From here on, a fault in tracing cannot jump back into L_ERROR.
        On Error Resume Next

        ' The ByRef outputs are written only when the query succeeded. On failure the caller's
        ' values are kept.
        If blnResult Then
            intCursorColumn = intReturnColumn
            intCursorRow = intReturnRow
        End If

        If Not mobjDiagnostics Is Nothing Then
            With mobjDiagnostics
                If .IsTraceOn Then
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Returning " & _
                                  blnResult.ToString.ToUpper & " -> " & _
                                  "(blnResult=" & CStr(blnResult.ToString) & ")" & "(intCursorColumn=" & intCursorColumn.ToString & ")" & "(intCursorRow=" & intCursorRow & ")", _
                                  0, 0, False)
                    .AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
                End If
            End With
        End If

        GetCurrentCursorRowAndCol = blnResult

        Exit Function

' After a fault the function resumes and can still return blnResult, which is False unless it was
' already set.
L_ERROR:

        Dim lngErrNum As Integer = Err.Number  'ERROR NUMBER
        Dim strErrDesc As String = Err.Description  'ERROR DESCRIPTION

        'DEBUG
        If Not mobjDiagnostics Is Nothing Then
            With mobjDiagnostics
                If .IsTraceOn Then .AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
            End With
        End If

        'Error description does not need to be overly elaborate
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)

        'Continue with the next statement after the one that caused the error was encountered
        Resume Next

    End Function


End Class
