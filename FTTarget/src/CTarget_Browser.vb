' Holds the shared state for automating web-browser targets: a browser collection and a
' target-browser helper that it creates itself, plus references to many collaborating objects that
' the host assigns through properties. Several setters pass the new value on to the browser
' collection and, for some, the helper as well, so all of them share one instance. The per-event
' HTML handling switches are mirrored into the collection the same way. Those forwarding setters
' depend on objects the constructor creates, so they only work between construction and Dispose.
' Dispose disposes only the browser collection it owns and drops its references to everything
' passed in.
Imports FTBrowser
Imports MiraRex
Imports JalriRel
Imports EvlaRo
Imports GalvoTra
Imports FTScriptProject
Imports FTSendInput
Imports CyleNo
Imports QuaneRio
Imports FTTimer
Imports MeltaRia
Imports FTWin32
Imports FenreBex
Imports mshtml

<ComClass()>
Partial Public Class CTarget_Browser
    Implements IDisposable

    Private mobjConst As MiraRex.CConstants
    ''' <summary>
    ''' Declared WithEvents so that Handles clauses can bind to the events of the diagnostics
    ''' object.
    ''' </summary>
    Private WithEvents mobjDiagnostics As CDiag
    Private WithEvents mobjSessionSettings As CSessionSettings
    ''' <summary>
    ''' Created in the constructor and owned by this class: it is the only contained object that
    ''' Dispose actually disposes rather than just releasing.
    ''' </summary>
    Private WithEvents mobjBrowsers As CBrowsers
    Private mobjCurTargetBrowser As CBrowser
    Private mobjCurExecBrowser As CBrowser
    ''' <summary>
    ''' Created in the constructor and handed to mobjBrowsers there, so both start out sharing the
    ''' same helper instance.
    ''' </summary>
    Private mobjTargetBrowserHelper As CTargetBrowserHelper
    Private mobjTargetHelper As CTarget_Helper
    Private mobjRunSettings As CRunSettings
    Private mobjFTWin32 As CWin32Helper
    Private mobjFTSendInput As CSendInput
    Private mobjCurrentUser As CUser
    Private mobjEngine_Database As CEngine_Database
    Private mobjVariables As CVariables
    Private mobjLookupLists As CLookupLists
    Private mobjOrigIHTMLElem As IHTMLElement
    Private mobjIHTMLElem As IHTMLElement
    ''' <summary>
    ''' Created once in the constructor and exposed read-only, so callers read and modify this one
    ''' CRect instance rather than a copy.
    ''' </summary>
    Private mobjIHTMLElemRect As CRect
    Private mobjTimer As CTimer
    Private mobjEngine_Tokens As CEngine_Tokens
    Private mobjTargetInfoDefs As CTargetInfoDefs
    Private mobjStack As CStack
    Private mobjScriptProject As CScriptProject
    Private mobjAbort As CAbort
    Private mobjActionDefs As CActionDefs
    Private mobjTarget_Images As CTarget_Images
    ''' <summary>
    ''' Plain state exchanged through the public properties below; nothing in this class reads or
    ''' updates these three fields on its own.
    ''' </summary>
    Private mblnDetectLastSendInputChar As Boolean
    Private mblnLastSendInputCharDetected As Boolean
    Private mintLastSendInputChar As Integer
    ''' <summary>
    ''' One switch per HTML document event type, read and written through the indexed
    ''' HandleHTMLDocEvent property and kept in step with mobjBrowsers.
    ''' </summary>
    Private mblnHandleOnClick As Boolean
    Private mblnHandleOnFocusIn As Boolean
    Private mblnHandleOnFocusOut As Boolean
    Private mblnHandleOnKeyDown As Boolean
    Private mblnHandleOnKeyPress As Boolean
    Private mblnHandleOnKeyUp As Boolean
    Private mblnHandleOnMouseDown As Boolean
    Private mblnHandleOnMouseMove As Boolean
    Private mblnHandleOnMouseOver As Boolean
    Private mblnHandleOnMouseUp As Boolean
    ''' <summary>
    ''' Public events that COM and .NET clients can subscribe to; their delegate types come from the
    ''' imported libraries.
    ''' </summary>
    Public Event EmailWebpage As EmailWebpageEventHandler
    Public Event ExecuteSelectItemCombobox As ExecuteSelectItemComboboxEventHandler
    Public Event ExecuteSelectItemListbox As ExecuteSelectItemListboxEventHandler
    Public Event FTAbortProject As FTAbortProjectEventHandler
    Public Event FTError As FTErrorEventHandler
    Public Event FTNotify As FTNotifyEventHandler
    Public Event FTQuery As FTQueryEventHandler
    Public Event GetWinBMP As GetWinBMPEventHandler
    Public Event HTMLDocLog As HTMLDocLogEventHandler

    Public Property Abort() As CAbort
        Get
            Abort = mobjAbort
        End Get
        Set(ByVal Value As CAbort)
            mobjAbort = Value
        End Set
    End Property

    Public Property ActionDefs() As CActionDefs
        Get
            ActionDefs = mobjActionDefs
        End Get
        Set(ByVal Value As CActionDefs)
            mobjActionDefs = Value
        End Set
    End Property

    Public ReadOnly Property Browsers() As CBrowsers
        Get
            Browsers = mobjBrowsers
        End Get
    End Property

    Public ReadOnly Property CurExecBrowser() As CBrowser
        Get
            CurExecBrowser = mobjCurExecBrowser
        End Get
    End Property

    Public ReadOnly Property CurTargetBrowser() As CBrowser
        Get
            CurTargetBrowser = mobjCurTargetBrowser
        End Get
    End Property

    Public WriteOnly Property CurrentUser() As CUser
        Set(ByVal Value As CUser)
            mobjCurrentUser = Value
        End Set
    End Property

    Public WriteOnly Property DataEng() As CEngine_Database
        Set(ByVal Value As CEngine_Database)
            mobjEngine_Database = Value
        End Set
    End Property

    Public Property DetectLastSendInputChar() As Boolean
        Get
            DetectLastSendInputChar = mblnDetectLastSendInputChar
        End Get
        Set(ByVal Value As Boolean)
            mblnDetectLastSendInputChar = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting Diagnostics also gives the same object to the browser collection and the helper, so
    ''' tracing from all three goes to one sink.
    ''' </summary>
    Public Property Diagnostics() As CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(ByVal Value As CDiag)
            mobjDiagnostics = Value
            ' Uses the object made in the constructor, so this throws after Dispose has set
            ' mobjBrowsers to Nothing.
            mobjBrowsers.Diagnostics = Value
            mobjTargetBrowserHelper.Diagnostics = Value
        End Set
    End Property

    Public Property Engine_Tokens() As CEngine_Tokens
        Get
            Engine_Tokens = mobjEngine_Tokens
        End Get
        Set(ByVal Value As CEngine_Tokens)
            mobjEngine_Tokens = Value
        End Set
    End Property

    ''' <summary>
    ''' Also pushed into mobjBrowsers so the collection sends input through the same CSendInput.
    ''' </summary>
    Public Property FTSendInput() As CSendInput
        Get
            FTSendInput = mobjFTSendInput
        End Get
        Set(ByVal Value As CSendInput)
            mobjFTSendInput = Value
            mobjBrowsers.FTSendInput = Value
        End Set
    End Property

    ''' <summary>
    ''' Only the local reference is replaced here; mobjBrowsers keeps whichever helper it was last
    ''' given, which is the one from the constructor.
    ''' </summary>
    Public Property FTTargetBrowserHelper() As CTargetBrowserHelper
        Get
            FTTargetBrowserHelper = mobjTargetBrowserHelper
        End Get
        Set(ByVal Value As CTargetBrowserHelper)
            mobjTargetBrowserHelper = Value
        End Set
    End Property

    ''' <summary>
    ''' Shared with both the browser collection and the helper so that all Win32 calls go through
    ''' one CWin32Helper.
    ''' </summary>
    Public Property FTWin32Helper() As CWin32Helper
        Get
            FTWin32Helper = mobjFTWin32
        End Get
        Set(ByVal Value As CWin32Helper)
            mobjFTWin32 = Value
            mobjBrowsers.FTWin32Helper = Value
            mobjTargetBrowserHelper.FTWin32Helper = Value
        End Set
    End Property

    ''' <summary>
    ''' Indexed by event type. For example, setting HandleHTMLDocEvent(gevntHTMLEventType_KeyUp) =
    ''' True stores True in mblnHandleOnKeyUp and then sets the same entry on mobjBrowsers.
    ''' </summary>
    Public Property HandleHTMLDocEvent(ByVal venmHTMLEventType As genmHTMLEventType) As Boolean
        Get
            Select Case venmHTMLEventType
                Case genmHTMLEventType.gevntHTMLEventType_Click
                    HandleHTMLDocEvent = mblnHandleOnClick
                Case genmHTMLEventType.gevntHTMLEventType_FocusIn
                    HandleHTMLDocEvent = mblnHandleOnFocusIn
                Case genmHTMLEventType.gevntHTMLEventType_FocusOut
                    HandleHTMLDocEvent = mblnHandleOnFocusOut
                Case genmHTMLEventType.gevntHTMLEventType_KeyDown
                    HandleHTMLDocEvent = mblnHandleOnKeyDown
                Case genmHTMLEventType.gevntHTMLEventType_KeyPress
                    HandleHTMLDocEvent = mblnHandleOnKeyPress
                Case genmHTMLEventType.gevntHTMLEventType_KeyUp
                    HandleHTMLDocEvent = mblnHandleOnKeyUp
                Case genmHTMLEventType.gevntHTMLEventType_MouseDown
                    HandleHTMLDocEvent = mblnHandleOnMouseDown
                Case genmHTMLEventType.gevntHTMLEventType_MouseMove
                    HandleHTMLDocEvent = mblnHandleOnMouseMove
                Case genmHTMLEventType.gevntHTMLEventType_MouseOver
                    HandleHTMLDocEvent = mblnHandleOnMouseOver
                Case genmHTMLEventType.gevntHTMLEventType_MouseUp
                    HandleHTMLDocEvent = mblnHandleOnMouseUp
                ' Event types without a switch of their own always read as not handled.
                Case Else
                    HandleHTMLDocEvent = False
            End Select
        End Get
        Set(ByVal Value As Boolean)
            ' An event type not listed here changes no local flag, but the value is still passed
            ' on to mobjBrowsers below.
            Select Case venmHTMLEventType
                Case genmHTMLEventType.gevntHTMLEventType_Click
                    mblnHandleOnClick = Value
                Case genmHTMLEventType.gevntHTMLEventType_FocusIn
                    mblnHandleOnFocusIn = Value
                Case genmHTMLEventType.gevntHTMLEventType_FocusOut
                    mblnHandleOnFocusOut = Value
                Case genmHTMLEventType.gevntHTMLEventType_KeyDown
                    mblnHandleOnKeyDown = Value
                Case genmHTMLEventType.gevntHTMLEventType_KeyPress
                    mblnHandleOnKeyPress = Value
                Case genmHTMLEventType.gevntHTMLEventType_KeyUp
                    mblnHandleOnKeyUp = Value
                Case genmHTMLEventType.gevntHTMLEventType_MouseDown
                    mblnHandleOnMouseDown = Value
                Case genmHTMLEventType.gevntHTMLEventType_MouseMove
                    mblnHandleOnMouseMove = Value
                Case genmHTMLEventType.gevntHTMLEventType_MouseOver
                    mblnHandleOnMouseOver = Value
                Case genmHTMLEventType.gevntHTMLEventType_MouseUp
                    mblnHandleOnMouseUp = Value
            End Select

            ' Guarded, unlike the other forwarding setters, so this one can still be set after
            ' Dispose without throwing.
            If mobjBrowsers IsNot Nothing Then mobjBrowsers.HandleHTMLDocEvent(venmHTMLEventType) = Value
        End Set
    End Property

    ''' <summary>
    ''' The element currently being worked on, while OrigIHTMLElem keeps a separate reference. Both
    ''' are plain storage, and Dispose clears only this one.
    ''' </summary>
    Public Property IHTMLElem() As IHTMLElement
        Get
            IHTMLElem = mobjIHTMLElem
        End Get
        Set(ByVal Value As IHTMLElement)
            mobjIHTMLElem = Value
        End Set
    End Property

    Public ReadOnly Property IHTMLElemRect() As CRect
        Get
            IHTMLElemRect = mobjIHTMLElemRect
        End Get
    End Property

    Public Property LastSendInputChar() As Integer
        Get
            LastSendInputChar = mintLastSendInputChar
        End Get
        Set(ByVal Value As Integer)
            mintLastSendInputChar = Value
        End Set
    End Property

    Public Property LastSendInputCharDetected() As Boolean
        Get
            LastSendInputCharDetected = mblnLastSendInputCharDetected
        End Get
        Set(ByVal Value As Boolean)
            mblnLastSendInputCharDetected = Value
        End Set
    End Property

    Public WriteOnly Property LookupLists() As CLookupLists
        Set(ByVal Value As CLookupLists)
            mobjLookupLists = Value
        End Set
    End Property

    Public Property OrigIHTMLElem() As IHTMLElement
        Get
            OrigIHTMLElem = mobjOrigIHTMLElem
        End Get
        Set(ByVal Value As IHTMLElement)
            mobjOrigIHTMLElem = Value
        End Set
    End Property

    ''' <summary>
    ''' Run settings are shared with the browser collection and the helper so all three act on the
    ''' same configuration.
    ''' </summary>
    Public Property RunSettings() As CRunSettings
        Get
            RunSettings = mobjRunSettings
        End Get
        Set(ByVal Value As CRunSettings)
            mobjRunSettings = Value
            mobjBrowsers.RunSettings = Value
            mobjTargetBrowserHelper.RunSettings = Value
        End Set
    End Property

    Public Property ScriptProject() As CScriptProject
        Get
            ScriptProject = mobjScriptProject
        End Get
        Set(ByVal Value As CScriptProject)
            mobjScriptProject = Value
        End Set
    End Property

    ''' <summary>
    ''' Session settings are shared in the same way as RunSettings: this class, the collection and
    ''' the helper all hold one instance.
    ''' </summary>
    Public Property SessionSettings() As CSessionSettings
        Get
            SessionSettings = mobjSessionSettings
        End Get
        Set(ByVal Value As CSessionSettings)
            mobjSessionSettings = Value
            mobjBrowsers.SessionSettings = Value
            mobjTargetBrowserHelper.SessionSettings = Value
        End Set
    End Property

    Public Property Stack() As CStack
        Get
            Stack = mobjStack
        End Get
        Set(ByVal Value As CStack)
            mobjStack = Value
        End Set
    End Property

    ''' <summary>
    ''' The same helper as FTTargetBrowserHelper, exposed read-only under a second name.
    ''' </summary>
    Public ReadOnly Property TargetBrowserHelper() As CTargetBrowserHelper
        Get
            TargetBrowserHelper = mobjTargetBrowserHelper
        End Get
    End Property

    Public Property Target_Images() As CTarget_Images
        Get
            Target_Images = mobjTarget_Images
        End Get
        Set(ByVal Value As CTarget_Images)
            mobjTarget_Images = Value
        End Set
    End Property

    ''' <summary>
    ''' Forwarded to the browser collection only; the target-browser helper does not receive this
    ''' object.
    ''' </summary>
    Public Property TargetHelper() As CTarget_Helper
        Get
            TargetHelper = mobjTargetHelper
        End Get
        Set(ByVal Value As CTarget_Helper)
            mobjTargetHelper = Value
            mobjBrowsers.TargetHelper = Value
        End Set
    End Property

    Public Property TargetInfoDefs() As CTargetInfoDefs
        Get
            TargetInfoDefs = mobjTargetInfoDefs
        End Get
        Set(ByVal Value As CTargetInfoDefs)
            mobjTargetInfoDefs = Value
        End Set
    End Property

    Public WriteOnly Property Variables() As CVariables
        Set(ByVal Value As CVariables)
            mobjVariables = Value
        End Set
    End Property

    Public Sub New()
        '-- CONSTRUCTOR initializations

        Try
            ' Tracing only runs when a CDiag is attached with tracing switched on; the same check
            ' guards every trace call in this class.
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.gTraceLineColor_Black)
            End If

            mobjConst = New MiraRex.CConstants()
            ' The helper must exist before the collection is given it two lines below.
            mobjTargetBrowserHelper = New CTargetBrowserHelper
            mobjBrowsers = New CBrowsers
            mobjBrowsers.TargetBrowserHelper = mobjTargetBrowserHelper
            ' Built here so IHTMLElemRect never returns Nothing before Dispose.
            mobjIHTMLElemRect = New CRect
            mobjTimer = New CTimer
            ' The switches start off, so no HTML document event is handled until
            ' HandleHTMLDocEvent sets it.
            mblnHandleOnClick = False
            mblnHandleOnFocusIn = False
            mblnHandleOnFocusOut = False
            mblnHandleOnKeyDown = False
            mblnHandleOnKeyPress = False
            mblnHandleOnKeyUp = False
            mblnHandleOnMouseDown = False
            mblnHandleOnMouseMove = False
            mblnHandleOnMouseOver = False
            mblnHandleOnMouseUp = False

        Catch objException As Exception
        Finally
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.gTraceLineColor_Black)
            End If
        End Try
    End Sub

#Region "IDisposable Support... Following code added to allow dispose to be called"

    ''' <summary>
    ''' Makes Dispose run its cleanup only once; later calls skip straight to setting this flag
    ''' again.
    ''' </summary>
    Private mblnDisposedValue As Boolean        ' To detect redundant calls

    ''' <summary>
    ''' blnDisposing is True when called through the public Dispose and False otherwise. It only
    ''' changes the trace message; the cleanup steps are the same in both cases.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal blnDisposing As Boolean)
        ' Any runtime error below jumps to PROC_ERR, which logs it and resumes at the next
        ' statement. A failure in one cleanup step therefore does not stop the remaining
        ' references from being cleared.
        On Error GoTo PROC_ERR

        If Not mblnDisposedValue Then
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.gTraceLineColor_Black)
                If blnDisposing Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                        "blnDisposing = True -> Explicitly called programmatically", 0, 0, False, genmTraceLineColor.gTraceLineColor_Black, True, False)
                Else
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                        "blnDisposing = False -> Called by Garbage Collection via Finalize() method", 0, 0, False, genmTraceLineColor.gTraceLineColor_Black, True, False)
                End If
            End If

            '-- DISPOSE OF CONTAINED OBJECTS

            If mobjBrowsers IsNot Nothing Then
                ' The browser collection is the only object this class created that also needs its
                ' own Dispose. The other objects it made are simply released below.
                mobjBrowsers.Dispose()
                mobjBrowsers = Nothing
            End If

            '-- CLEAR REFERENCES TO PASSED-IN OBJECTS

            mobjFTWin32 = Nothing
            ' These references are set to Nothing without being disposed, because the host that
            ' assigned them through the properties still owns them.
            mobjConst = Nothing
            mobjTargetBrowserHelper = Nothing
            mobjTargetHelper = Nothing
            mobjFTSendInput = Nothing
            mobjEngine_Tokens = Nothing
            mobjTargetInfoDefs = Nothing
            mobjStack = Nothing
            mobjScriptProject = Nothing
            mobjAbort = Nothing
            mobjActionDefs = Nothing
            mobjCurrentUser = Nothing
            mobjEngine_Database = Nothing
            mobjVariables = Nothing
            mobjLookupLists = Nothing
            mobjCurTargetBrowser = Nothing
            mobjCurExecBrowser = Nothing
            mobjIHTMLElem = Nothing
            mobjIHTMLElemRect = Nothing
            mobjTimer = Nothing

            '-- SESSION SETTINGS

            mobjSessionSettings = Nothing
            mobjRunSettings = Nothing

            ' The exit trace has to run before mobjDiagnostics is cleared on the next line, since
            ' it is the last use of that object.
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.gTraceLineColor_Black)
            End If
            mobjDiagnostics = Nothing
        End If
        ' Set even when cleanup logged errors, so a second call does not try again.
        mblnDisposedValue = True
        On Error Resume Next
        Exit Sub

' Records the error number and text in the trace when tracing is on. Resume Next then continues
' with the statement after the one that failed.
PROC_ERR:
        Dim intErrNum As Integer
        Dim strErrDesc As String

        intErrNum = Err.Number
        strErrDesc = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, genmTraceLineColor.gTraceLineColor_Red)
        End If
        Resume Next
    End Sub

#Region " IDisposable Support "

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs the shared cleanup with blnDisposing = True, then tells the garbage collector not
        ' to call a finalizer for this instance.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

End Class
