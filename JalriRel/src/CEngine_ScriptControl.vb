Option Explicit On
Option Strict On
Option Compare Binary

Imports GalvoTra
Imports MiraRex
Imports EvlaRo
Imports FTWin32
Imports FenreBex

''' <summary>
''' Exposes the engine's public members and its three events to COM clients. The script control runs
''' VBScript with the FTO and Foxtrot objects available to scripts.
''' </summary>
<ComClass()>
Public Class CEngine_ScriptControl

#Region " Private Member Variables "
    '##ModelId=4C8469F1007C
    Private WithEvents mobjMSScriptEngine As MSScriptControl.ScriptControl
    '##ModelId=4C8469F1014E
    Private WithEvents mobjFTONamespace As CNamespace_FTO
    '##ModelId=4C8B88FD01C0
    Private WithEvents mobjFoxtrotNamespace As CNamespace_Foxtrot
    Private mobjFTWin32 As CWin32Helper
    Private mobjVariables As CVariables
    ''' <summary>
    ''' Set by the script control's Error handler and reset at the start of each Execute call.
    ''' Execute reads this flag rather than relying on a caught exception.
    ''' </summary>
    Private mblnVBScriptErrorOccurred As Boolean
    ''' <summary>
    ''' When False, script errors still set mblnVBScriptErrorOccurred but raise neither
    ''' FTAbortProject nor FTError.
    ''' </summary>
    Private mblnRespondToVBScriptErrors As Boolean
#End Region

#Region " Component Event Declarations "
    '##ModelId=4C8AF2180118
    Public Event FTAbortProject(ByVal bAbortScript As Boolean, ByVal intErrCode As Integer)
    '##ModelId=4C8AF2180120
    Public Event FTError(ByVal strMsg As String, ByVal strMsgTitle As String, ByVal intErrNum As Integer, ByVal intFlags As Integer)
    ' Bubble-up event to caller, i.e. CEngine class, so that it could bubble it up to engine/controller/application.
    '##ModelId=4C8B888F02AF
    Public Event UpdateExecutionStatusEvent(ByVal strStatus As String)
#End Region ' Component Event Declarations

#Region " Properties "
    '##ModelId=4C8B16C202FC
    Public Property Langauge() As String
        Get
            '##ModelId=4C8B16C202FF
            Langauge = Me.mobjMSScriptEngine.Language
        End Get
        Set(ByVal Value As String)
            '##ModelId=4C8B16C202FE
            Me.mobjMSScriptEngine.Language = Value
        End Set
    End Property

    '##ModelId=4C9799D801C2
    Public Property RespondToVBScriptErrors() As Boolean
        Get
            '##ModelId=4C9799D801C5
            RespondToVBScriptErrors = Me.mblnRespondToVBScriptErrors
        End Get
        Set(ByVal Value As Boolean)
            '##ModelId=4C9799D801D4
            Me.mblnRespondToVBScriptErrors = Value
        End Set
    End Property

    '##ModelId=4C8B16C202FD
    Public Property Variables() As CVariables
        Get
            '##ModelId=4C8B16C202F7
            Variables = mobjVariables
        End Get
        Set(ByVal Value As CVariables)
            mobjVariables = Value

            ' Both namespaces get the same CVariables object, so scripts see one shared variable
            ' set whichever prefix they use. The namespaces must already exist, which the
            ' constructor ensures unless it failed.
            Me.mobjFTONamespace.Variables = Value
            Me.mobjFoxtrotNamespace.Variables = value
        End Set
    End Property
#End Region

    Public Sub New()
        MyBase.New()
        With Me
            Try
                mobjFTWin32 = New CWin32Helper
                mobjMSScriptEngine = New MSScriptControl.ScriptControl
                mobjMSScriptEngine.Language = "VBScript"
                mobjFTONamespace = New CNamespace_FTO
                mobjFoxtrotNamespace = New CNamespace_Foxtrot

                ' AddMembers is False, so scripts reach namespace members only through the "FTO."
                ' and "Foxtrot." prefixes.
                mobjMSScriptEngine.AddObject("FTO", mobjFTONamespace, False)
                mobjMSScriptEngine.AddObject("Foxtrot", mobjFoxtrotNamespace, False)
                ' Set last. If any earlier step throws, the empty Catch leaves this False, and the
                ' objects after the failing step stay Nothing.
                mblnRespondToVBScriptErrors = True
            Catch ex As Exception
            End Try
        End With
    End Sub

    '##ModelId=4C8AF21802BF
    Public Function Evaluate(ByVal strExpression As String, Optional ByRef objResult As Object = Nothing) As Boolean

        ' Requires:     The expression to be evaluated.
        '               An optional variable to place the result in (BY REFERENCE).
        ' Effects:      Uses mobjMSScriptEngine, a VBScript control, to evaluate the
        '               given VBScript expression.   If it passes, returns True and puts
        '               any value returned from the VBScript expression in objResult.
        '               If it fails, returns False.
        ' Modifies:     objResult.

        ' <params>
        ' strExpression     = GIVEN VBScript expression to evaluate.    {test-exp-1}
        ' objResult         = GIVEN/RETURNED result, if any, of evaluating the expression.
        ' </params>
        ' <test-exp-1>
        ' DOES NOT REQUIRE TEST. Simply executes exp/value.   Must take code as is.
        ' </test-exp-1>

        On Error GoTo ErrorHandler

        Evaluate = False

        ' Eval returns the expression's value, which goes back to the caller through the ByRef
        ' objResult.
        objResult = mobjMSScriptEngine.Eval(strExpression)
        Evaluate = True
        On Error Resume Next
        Exit Function

        ' Handle any errors.
ErrorHandler:
        If Err.Number = 1002 Or Err.Number = 5 Then
            ' Bad expression.
        End If
        Exit Function
    End Function

    '##ModelId=4C8AF21802CD
    Public Function Execute(ByVal strExpression As String) As Boolean

        ' Requires:     The VBScript executable statement to be executed.
        ' Effects:      Use mobjMSScriptEngine, a VBScript control, to execute
        '               the given VBScript statement.  Returns True if statment
        '               executed, else returns False.

        ' <params>
        ' strExpression = GIVEN executable statement to execute.    {test-exec-1}
        ' </params>
        ' <test-exec-1>
        ' DOES NOT REQUIRE TEST. Simply executes exp/value.   Must take code as is.
        ' </test-exec-1>

        ' Setup local error handling.
        On Error GoTo ErrorHandler
        Execute = False

        ' Execute the useful parts of the procedure.
        mblnVBScriptErrorOccurred = False
        ' Script errors raise the control's Error event, whose handler sets
        ' mblnVBScriptErrorOccurred. That flag decides the return value.
        mobjMSScriptEngine.ExecuteStatement(strExpression)
        If mblnVBScriptErrorOccurred Then
            Exit Function
        Else
            Execute = True
        End If
        Exit Function
ErrorHandler:
        mblnVBScriptErrorOccurred = True
        Resume Next
    End Function

    '##ModelId=4C8AF21802BD
    Public Function RunVBScriptFile(ByVal strVBSFilePath As String) As Boolean

        ' Requires:     The full path of the VBScript file to run.
        ' Effects:      Uses mobjMSScriptEngine, a VBScript control, to run the
        '               given VBScript file.   If it passes, returns True.   Else
        '               returns False.

        ' <params>
        ' strVBSFilePath    = GIVEN VBScript file to run.     {test-file-1}
        ' </params>
        ' <test-file-1>
        ' Confirm that run file correctly:
        ' 1) Runs file that exists, but runs no error.  Passes.
        ' 2) Runs file that exists, but runs with an RUNTIME error.  Fails with
        '    error msg but no abort.
        ' 3) Runs file that exists, but runs with an COMPILE error.  Fails with
        '    error msg but no abort.
        ' 4) Runs file that does not exist.  Fails with error msg and abort.
        ' </test-file-1>

        ' Setup local error handling.
        Dim strScriptContent As String = String.Empty
        Dim sr As IO.TextReader

        On Error GoTo ErrorHandler
        RunVBScriptFile = False

        ' Check that script file exists.
        If Not mobjFTWin32.FileExists(strVBSFilePath, True, False) Then
            ' Script file does not exist, report error and abort.
            RaiseEvent FTAbortProject(True, 999)   ' -> causes eventual abort of this CEngine class instance.
            ' The abort is raised before the message, the same order as in the event handlers
            ' below.
            RaiseEvent FTError("The VBScript file could not be found:" & vbNewLine & vbNewLine & strVBSFilePath, "Foxtrot", 0, 48)
        Else
            ' Open text file containing VBScript program.
            sr = Nothing
            ' A StreamReader opened with only a path reads UTF-8, unless the file starts with a
            ' byte order mark naming another encoding.
            sr = New IO.StreamReader(strVBSFilePath)
            ' Now we get the original (string) text of the program.
            strScriptContent = sr.ReadToEnd()
            sr.Close()

            ' The whole file runs as one ExecuteStatement call, so the result follows the same
            ' error flag as a single statement.
            If sr IsNot Nothing Then RunVBScriptFile = Execute(strScriptContent)
        End If

        On Error Resume Next
        sr = Nothing

        Exit Function

ErrorHandler:
        Resume Next
    End Function

#Region " Component Event Handlers "

    ' If any VBScript runtime errors occur in the FTO namespace, relay them to caller, i.e. bubble them up.
    '##ModelId=4C8B16EF010E
    '##ModelId=4C8B16EF0129
    '##ModelId=4C8B16EF0138
    Private Sub mobjFTONamespace_StopTaskEvent(ByVal intMessageType As Integer, ByVal strMessage As String, ByVal strTitle As String, ByVal intMsgBoxStyle As Integer) Handles mobjFTONamespace.StopTaskEvent
        ' \Bubbleup abort project event.
        On Error GoTo ErrorHandler

        ' Abort.
        RaiseEvent FTAbortProject(True, 999)   ' -> causes eventual abort of this CEngine class instance.

        ' FTAbortProject is raised for every message type, including values outside 0 to 2. The
        ' type only chooses the message: 0 gives a fixed stop text, 1 passes the script's text,
        ' title and style through, and 2 shows nothing.
        Select Case intMessageType
            Case 0
                RaiseEvent FTError("The script has been stopped.", "Foxtrot", 0, 48)

            Case 1
                ' Take care of the alert msg.
                RaiseEvent FTError(strMessage, strTitle, 0, intMsgBoxStyle)

            Case 2
                ' Do nothing, so just return for lack of a better way of doing this.
                Exit Sub

        End Select

        Exit Sub

ErrorHandler:
        ' Resume Next means an exception from a caller's FTAbortProject handler does not stop the
        ' FTError that follows.
        Resume Next
    End Sub

    ' Bubble-up event to caller.
    '##ModelId=4C8B88E500CC
    '##ModelId=4C8B88E50246
    '##ModelId=4C8B88E50256
    Private Sub mobjFTONamespace_UpdateExecutionStatusEvent(ByVal strStatus As String) Handles mobjFTONamespace.UpdateExecutionStatusEvent
        On Error GoTo ErrorHandler

        ' Relayed unchanged. An exception from the caller's handler is absorbed here and does not
        ' reach the running script.
        RaiseEvent UpdateExecutionStatusEvent(strStatus)

        Exit Sub
ErrorHandler:
        Resume Next
    End Sub

    ' If any VBScript runtime errors occur in the Foxtrot namespace, relay them to caller, i.e. bubble them up.
    '##ModelId=4C8B8D5D0354
    '##ModelId=4C8B8D5D0389
    '##ModelId=4C8B8D5D0399
    Private Sub mobjFoxtrotNamespace_StopTaskEvent(ByVal intMessageType As Integer, ByVal strMessage As String, ByVal strTitle As String, ByVal intMsgBoxStyle As Integer) Handles mobjFoxtrotNamespace.StopTaskEvent
        ' \Bubbleup abort project event.
        On Error GoTo ErrorHandler

        ' Abort.
        RaiseEvent FTAbortProject(True, 999)   ' -> causes eventual abort of this CEngine class instance.

        ' Same handling as the FTO namespace handler. Both must change together to keep the two
        ' prefixes behaving alike.
        Select Case intMessageType
            Case 0
                RaiseEvent FTError("The script has been stopped.", "Foxtrot", 0, 48)

            Case 1
                ' Take care of the alert msg.
                RaiseEvent FTError(strMessage, strTitle, 0, intMsgBoxStyle)

            Case 2
                ' Do nothing, so just return for lack of a better way of doing this.
                Exit Sub

        End Select

        Exit Sub

ErrorHandler:
        Resume Next
    End Sub

    ' Bubble-up event to caller.
    '##ModelId=4C8B88E50290
    '##ModelId=4C8B88E50390
    '##ModelId=4C8B88E503A9
    Private Sub mobjFoxtrotNamespace_UpdateExecutionStatusEvent(ByVal strStatus As String) Handles mobjFoxtrotNamespace.UpdateExecutionStatusEvent
        On Error GoTo ErrorHandler

        RaiseEvent UpdateExecutionStatusEvent(strStatus)

        Exit Sub
ErrorHandler:
        Resume Next

    End Sub

    ' Handles a VBScript error.
    '##ModelId=4C974FE503B7
    '##ModelId=4C8AF2190049
    '##ModelId=4C8AF2180147
    Private Sub mobjMSScriptEngine_Error() Handles mobjMSScriptEngine.Error
        ' Requires:     -
        ' Effects:      Sets mblnVBScriptErrorOccurred to True so that
        '               errors in Excecute can be trapped.
        ' Modifies:     mblnVBScriptErrorOccurred.

        On Error GoTo ErrorHandler

        mblnVBScriptErrorOccurred = True

        If mblnRespondToVBScriptErrors Then
            ' To be conservative, we always abort for a VBScript error.
            With Me.mobjMSScriptEngine
                ' Both events are raised only when RespondToVBScriptErrors is True, and the abort
                ' always comes first.
                RaiseEvent FTAbortProject(True, 999)
                RaiseEvent FTError("[" & Trim(.Error.Description) & "] occurred on the following line of code (line " & _
                            .Error.Line & ", column " & .Error.Column & "):" & vbNewLine & vbNewLine & .Error.Text, _
                                   "VBScript Error", .Error.Number, 48)
                ' Cleared only after every field has been read. With RespondToVBScriptErrors
                ' False, the Error object is left as it is.
                .Error.Clear()
            End With
        End If

        On Error Resume Next

        Exit Sub
ErrorHandler:
        Resume Next
    End Sub

#End Region ' Component Event Handlers

End Class
