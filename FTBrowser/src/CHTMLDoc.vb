' Wraps one MSHTML document that belongs to a browser instance and reacts to its DOM events for
' the running session. A companion event handler object, created in the constructor, delivers
' click, focus, key and mouse events to the private handlers, and the HandleHTMLDocEvent property
' turns each delivery on or off. The HTMLDoc setter passes a new document to that object and
' replays the current flags. The handlers read and write shared session and run settings: mouse
' moves, mouse-overs and mouse ups pick the target element and record its screen rectangle, clicks
' are recorded, key events are queued for the send-input object, and mouse down and mouse up
' counters detect a completed click. Settings, diagnostics and helpers arrive through property
' setters, and Dispose detaches everything once.
Imports QuataTia
Imports EvlaRo
Imports FTScriptProject
Imports FTSendInput
Imports CyleNo
Imports FTWin32
Imports mshtml
Imports GalvoTra
Imports JalriRel

<ComClass()> _
Partial Public Class CHTMLDoc
    Implements IDisposable

#Region " private vars "

    ''' <summary>
    ''' The live document whose url, domain, window and body the handlers read. The HTMLDoc setter
    ''' keeps it in step with the event handler object, and Dispose drops the reference.
    ''' </summary>
    Private mobjHTMLDoc As HTMLDocument
    ''' <summary>
    ''' Send-input object that receives queued key down and key up notices. While it is Nothing, the
    ''' key handlers only trace.
    ''' </summary>
    Private mobjFTSendInput As CSendInput
    ''' <summary>
    ''' Run settings that hold the click-detection flag and the mouse down and mouse up counters.
    ''' HandleMouseDown and HandleMouseUp skip all counting while this is Nothing.
    ''' </summary>
    Private mobjRunSettings As CRunSettings
    Private mobjTargetHelper As CTarget_Helper                              'Target helper for the browser this document belongs to
    Private mstrKey As String                                               'Key that uniquely identifies this document
    Private mstrParentBrowserKey As String                                  'Key that uniquely identifies the browser instance this document belongs to. Several CHTMLDoc instances may belong to the same browser instance.
    ''' <summary>
    ''' Only stored and written into each line built by AddHTMLDocTraceItem. It stays 0 until the
    ''' property is set.
    ''' </summary>
    Private mintWebBrowserEventThreadID As Integer                          'Collected when the 'WebBrowserEvents' fires and passed down to the CHTMLDoc class
    ''' <summary>
    ''' Set True by the mouse move and mouse up targeting paths when this document supplies the
    ''' chosen element. Apart from the constructor, only the ContainsTargetElem setter can put it
    ''' back to False.
    ''' </summary>
    Private mblnContainsTargetElem As Boolean
    ''' <summary>
    ''' The DOM sourceIndex of the chosen element, written in the same step as
    ''' mblnContainsTargetElem. It stays 0 until a target is found.
    ''' </summary>
    Private mintTargetElemSourceIndex As Integer
    Private mvenmHTMLDocumentClassType As genmHTMLDocumentClassType
    Private mstrHTMLDocFrameName As String
    ''' <summary>
    ''' Copied into the session's ElementsBrowserType on focus-in while that request flag is set.
    ''' The constructor starts it at 0.
    ''' </summary>
    Private mvenmBrowserType As genmBrowserType
    Private mhwndIEServer As IntPtr                                         'Handle to the IE Server
    Private mhwndTopParentWindow As IntPtr
    Private mhwndMainIEFrame As IntPtr                                      'Handle to the Main IE Frame (top parent window) in case we are trying to locate a modal dialog box on screen
    Private mhwndIEFrameTab As IntPtr                                       'IE Frame Tab which holds the tabbed docs but not the Browse Toolbar

    ' Flags for which HTML document events this instance handles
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

    Private mblnClassIsBeingDestroyed As Boolean                            'Set while disposing so that events arriving during clean up do not show messages
    ''' <summary>
    ''' Guards Dispose so its clean-up body runs only once. Unlike mblnClassIsBeingDestroyed, it is
    ''' set only after the body has finished.
    ''' </summary>
    Private mblnDisposedValue As Boolean

    Private WithEvents mobjTables As CHTMLTables                            'Trap errors raised from the tables

#End Region

    ''' <summary>
    ''' Creates the tables child and the DOM event handler object, and wires each event of that
    ''' object to the matching private handler. All ten handling flags start False, so no DOM event
    ''' is delivered until HandleHTMLDocEvent is set True for it. An exception here is traced and
    ''' swallowed, so construction itself never throws.
    ''' </summary>
    Public Sub New()

        Try

            ' Every trace call in this class sits behind this same test for a missing diagnostics
            ' object or tracing switched off, so tracing costs nothing when it is absent or off.
            If mobjDiagnostics IsNot Nothing AndAlso
               mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.lcNone)
            End If

            ' The tables child is created first because the Key, ParentBrowserKey, Diagnostics and
            ' TargetBrowserHelper setters pass their values down to it.
            mobjTables = New CHTMLTables
            mobjHTMLDocEventHandler = New CHTMLDocEventHandler
            ' The ten AddHandler calls here are matched one for one by the RemoveHandler calls in
            ' Dispose. Keeping them paired means that after Dispose the event handler object holds
            ' no delegate back to this instance.
            AddHandler mobjHTMLDocEventHandler.OnClick,
                       AddressOf HandleClick
            AddHandler mobjHTMLDocEventHandler.OnFocusIn,
                       AddressOf HandleFocusIn
            AddHandler mobjHTMLDocEventHandler.OnFocusOut,
                       AddressOf HandleFocusOut
            AddHandler mobjHTMLDocEventHandler.OnKeyDown,
                       AddressOf HandleKeyDown
            AddHandler mobjHTMLDocEventHandler.OnKeyPress,
                       AddressOf HandleKeyPress
            AddHandler mobjHTMLDocEventHandler.OnKeyUp,
                       AddressOf HandleKeyUp
            AddHandler mobjHTMLDocEventHandler.OnMouseDown,
                       AddressOf HandleMouseDown
            AddHandler mobjHTMLDocEventHandler.OnMouseMove,
                       AddressOf HandleMouseMove
            AddHandler mobjHTMLDocEventHandler.OnMouseOver,
                       AddressOf HandleMouseOver
            AddHandler mobjHTMLDocEventHandler.OnMouseUp,
                       AddressOf HandleMouseUp

            ' Both keys are filled in later through Key and ParentBrowserKey, which also copy them
            ' to the tables child. Trace lines show empty brackets until then.
            mstrKey = "" ' Set initially to blank.
            mstrParentBrowserKey = ""
            mblnContainsTargetElem = False
            mintTargetElemSourceIndex = 0
            mintWebBrowserEventThreadID = 0
            mvenmBrowserType = 0

            ' These flags record what HandleHTMLDocEvent has asked the event handler object to
            ' deliver. Assigning them directly here does not call AddEventHandler, so a new
            ' instance starts with nothing attached.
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

            ' Cleared here and set True only at the start of Dispose. The blocked-access paths
            ' read it to decide whether to skip their message box.
            mblnClassIsBeingDestroyed = False

        Catch ex As Exception
            If mobjDiagnostics IsNot Nothing AndAlso
               mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = [" & ex.ToString & "]")
            End If
        Finally
            If mobjDiagnostics IsNot Nothing AndAlso
               mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.lcNone)
            End If
        End Try
    End Sub

    '**********************************************************************************************
    'Dispose
    '**********************************************************************************************
    '
    ' blnDisposing is True when Dispose() is called programmatically and False when
    ' called by the Garbage Collection. mblnDisposedValue ensures the clean up is only
    ' done once.
    '
    Protected Overridable Overloads Sub Dispose(ByVal blnDisposing As Boolean)
        ' Any error during clean-up is traced, and Resume Next continues with the statement after
        ' the failing one, so one failing release does not stop the rest. Both values of
        ' blnDisposing run the same body; the value only changes the trace text.
        On Error GoTo Err_Handler

        ' Only runs once
        If Not mblnDisposedValue Then

            ' Raised before anything is released, so a DOM event that arrives while clean-up is
            ' under way reaches a handler that skips its blocked-access message box.
            mblnClassIsBeingDestroyed = True

            If mobjDiagnostics IsNot Nothing AndAlso
               mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.lcNone)
                If blnDisposing Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "blnDisposing = True -> Explicitly called programmatically")
                Else
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "blnDisposing = False -> Called by Garbage Collection via Finalize() method")
                End If
            End If

            ' The handlers are removed before the event handler object is disposed and dropped, so
            ' no later DOM event can call into this partly released instance.
            If mobjHTMLDocEventHandler IsNot Nothing Then
                RemoveHandler mobjHTMLDocEventHandler.OnClick,
                              AddressOf HandleClick
                RemoveHandler mobjHTMLDocEventHandler.OnFocusIn,
                              AddressOf HandleFocusIn
                RemoveHandler mobjHTMLDocEventHandler.OnFocusOut,
                              AddressOf HandleFocusOut
                RemoveHandler mobjHTMLDocEventHandler.OnKeyDown,
                              AddressOf HandleKeyDown
                RemoveHandler mobjHTMLDocEventHandler.OnKeyPress,
                              AddressOf HandleKeyPress
                RemoveHandler mobjHTMLDocEventHandler.OnKeyUp,
                              AddressOf HandleKeyUp
                RemoveHandler mobjHTMLDocEventHandler.OnMouseDown,
                              AddressOf HandleMouseDown
                RemoveHandler mobjHTMLDocEventHandler.OnMouseMove,
                              AddressOf HandleMouseMove
                RemoveHandler mobjHTMLDocEventHandler.OnMouseOver,
                              AddressOf HandleMouseOver
                RemoveHandler mobjHTMLDocEventHandler.OnMouseUp,
                              AddressOf HandleMouseUp
                ' The event handler object is created by this class, so it is disposed here as
                ' well as dereferenced.
                mobjHTMLDocEventHandler.Dispose()
                mobjHTMLDocEventHandler = Nothing
            End If

            ' The send-input, settings and helper objects arrive through property setters. Only
            ' the references are dropped here; they are not disposed.
            mobjFTSendInput = Nothing

            ' Apart from the event handler object, the tables child is the only object this class
            ' creates, so it is the only other one disposed.
            If mobjTables IsNot Nothing Then
                mobjTables.Dispose()
            End If
            mobjTables = Nothing

            mobjHTMLDoc = Nothing
            mobjSessionSettings = Nothing
            mobjRunSettings = Nothing
            mobjTargetHelper = Nothing

            mobjTargetBrowserHelper = Nothing

            If mobjDiagnostics IsNot Nothing AndAlso
               mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.lcNone)
            End If
            ' Diagnostics is released last so that the exit trace above can still be written.
            mobjDiagnostics = Nothing

        End If ' mblnDisposedValue

        ' Set outside the If, so a second call finds the flag already True and skips the body.
        mblnDisposedValue = True

        ' From here on errors are ignored, and Exit Sub keeps control out of Err_Handler.
        On Error Resume Next
        Exit Sub

' Logs the error number and description, then Resume Next returns to the statement after the one
' that failed, so clean-up carries on.
Err_Handler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc, 0, genmTraceLineColor.lcAlert)
        End If
        Resume Next

    End Sub ' Dispose(ByVal blnDisposing As Boolean)

    ' GC.SuppressFinalize(Me) stops the Finalize method from running again
    ' once the clean up has been done here.
    Public Overloads Sub Dispose() _
        Implements IDisposable.Dispose

        ' Passes True so the trace records an explicit call rather than finalization.
        Dispose(True)

        GC.SuppressFinalize(Me)

    End Sub ' Dispose() Implements IDisposable.Dispose

#Region " EVENTS "

    ''' <summary>
    ''' Signature shared by RefindHwndIEServer. The argument is this document's mhwndIEFrameTab, or
    ''' the handle forwarded by RefindHwndIEServer_EventHandler.
    ''' </summary>
    Public Delegate Sub RefindHwndIEServerHandler(ByVal hwndFrameTab As IntPtr)

    ''' <summary>
    ''' Raised only by mobjTables_FTError, which forwards the tables child's FTError with its
    ''' message, title, error number and flags unchanged.
    ''' </summary>
    Public Event FTError(ByVal strMsg As String, _
                         ByVal strMsgTitle As String, _
                         ByVal intErrNum As Integer, _
                         ByVal intFlags As Integer)

    ''' <summary>
    ''' Raised from HandleFocusIn while the IE server handle is still zero, and re-raised by
    ''' RefindHwndIEServer_EventHandler. VB events run synchronously, so any HwndIEServer value a
    ''' subscriber sets during the call is already in place when RaiseEvent returns.
    ''' </summary>
    Public Event RefindHwndIEServer As RefindHwndIEServerHandler

#End Region

    '**********************************************************************************************
    'PROPERTIES
    '**********************************************************************************************

#Region " PROPERTIES "

    ''' <summary>
    ''' Plain backing-field property. HandleFocusIn copies the value into the session settings when
    ''' the session asks for the browser type.
    ''' </summary>
    Public Property BrowserType() As genmBrowserType
        Get
            BrowserType = mvenmBrowserType
        End Get
        Set(ByVal venmBrowserType As genmBrowserType)
            mvenmBrowserType = venmBrowserType
        End Set
    End Property ' BrowserType() As genmBrowserType

    ''' <summary>
    ''' Reports whether the targeting handlers chose an element in this document. Those handlers
    ''' write the field directly and do not go through this setter.
    ''' </summary>
    Public Property ContainsTargetElem() As Boolean
        Get
            ContainsTargetElem = mblnContainsTargetElem
        End Get
        Set(ByVal blnContainsTargetElem As Boolean)
            mblnContainsTargetElem = blnContainsTargetElem
        End Set
    End Property ' ContainsTargetElem() As Boolean

    ''' <summary>
    ''' Precondition: set this between construction and Dispose. The setter writes into the tables
    ''' child and the event handler object without checking either for Nothing, and Dispose sets the
    ''' event handler object to Nothing.
    ''' </summary>
    Public Property Diagnostics() As CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(ByVal objDiagnostics As CDiag)
            ' Set Diagnostics in main and child classes
            mobjDiagnostics = objDiagnostics
            mobjTables.Diagnostics = mobjDiagnostics
            ' Events are handled in a CHTMLDocEventHandler class instead of this class
            mobjHTMLDocEventHandler.Diagnostics = mobjDiagnostics
        End Set
    End Property ' Diagnostics() As CDiag

    ''' <summary>
    ''' The key handlers read DetectNonVirtualKeys and the document event queue from this object on
    ''' every key down and key up.
    ''' </summary>
    Public Property FTSendInput() As CSendInput
        Get
            FTSendInput = mobjFTSendInput
        End Get
        Set(ByVal objFTSendInput As CSendInput)
            mobjFTSendInput = objFTSendInput
        End Set
    End Property ' FTSendInput as CSendInput

    ''' <summary>
    ''' Indexed by event type. The getter returns the stored flag, and any type outside the ten
    ''' handled ones reads as False. The setter stores the flag first and then asks the event
    ''' handler object to attach or detach that DOM event. An unknown type in the setter changes
    ''' nothing.
    ''' </summary>
    Public Property HandleHTMLDocEvent(ByVal venmHTMLEventType As genmHTMLEventType) As Boolean
        Get
            Select Case venmHTMLEventType
                Case genmHTMLEventType.heOnClick
                    HandleHTMLDocEvent = mblnHandleOnClick
                Case genmHTMLEventType.heOnFocusIn
                    HandleHTMLDocEvent = mblnHandleOnFocusIn
                Case genmHTMLEventType.heOnFocusOut
                    HandleHTMLDocEvent = mblnHandleOnFocusOut
                Case genmHTMLEventType.heOnKeyDown
                    HandleHTMLDocEvent = mblnHandleOnKeyDown
                Case genmHTMLEventType.heOnKeyPress
                    HandleHTMLDocEvent = mblnHandleOnKeyPress
                Case genmHTMLEventType.heOnKeyUp
                    HandleHTMLDocEvent = mblnHandleOnKeyUp
                Case genmHTMLEventType.heOnMouseDown
                    HandleHTMLDocEvent = mblnHandleOnMouseDown
                Case genmHTMLEventType.heOnMouseMove
                    HandleHTMLDocEvent = mblnHandleOnMouseMove
                Case genmHTMLEventType.heOnMouseOver
                    HandleHTMLDocEvent = mblnHandleOnMouseOver
                Case genmHTMLEventType.heOnMouseUp
                    HandleHTMLDocEvent = mblnHandleOnMouseUp
                Case Else ' Nothing
                    HandleHTMLDocEvent = False
            End Select
        End Get
        Set(ByVal blnHandleHTMLDocEvent As Boolean)
            ' Each Case follows the same pattern: record the flag, then call AddEventHandler for
            ' True or RemoveEventHandler with True for False. Only the mouse-move Case chooses the
            ' second removal argument at run time.
            Select Case venmHTMLEventType
                Case genmHTMLEventType.heOnClick
                    mblnHandleOnClick = blnHandleHTMLDocEvent
                    ' Nothing here means the handler object was never created or has been
                    ' disposed. The flag is kept anyway, so the getter still reflects the request.
                    If mobjHTMLDocEventHandler Is Nothing Then
                        ' Nothing
                    Else
                        If blnHandleHTMLDocEvent Then
                            mobjHTMLDocEventHandler.AddEventHandler(genmHTMLEventType.heOnClick)
                        Else
                            mobjHTMLDocEventHandler.RemoveEventHandler(genmHTMLEventType.heOnClick, True)
                        End If
                    End If
                Case genmHTMLEventType.heOnFocusIn
                    mblnHandleOnFocusIn = blnHandleHTMLDocEvent
                    If mobjHTMLDocEventHandler Is Nothing Then
                        ' Nothing
                    Else
                        If blnHandleHTMLDocEvent Then
                            mobjHTMLDocEventHandler.AddEventHandler(genmHTMLEventType.heOnFocusIn)
                        Else
                            mobjHTMLDocEventHandler.RemoveEventHandler(genmHTMLEventType.heOnFocusIn, True)
                        End If
                    End If
                Case genmHTMLEventType.heOnFocusOut
                    mblnHandleOnFocusOut = blnHandleHTMLDocEvent
                    If mobjHTMLDocEventHandler Is Nothing Then
                        ' Nothing
                    Else
                        If blnHandleHTMLDocEvent Then
                            mobjHTMLDocEventHandler.AddEventHandler(genmHTMLEventType.heOnFocusOut)
                        Else
                            mobjHTMLDocEventHandler.RemoveEventHandler(genmHTMLEventType.heOnFocusOut, True)
                        End If
                    End If
                Case genmHTMLEventType.heOnKeyDown
                    mblnHandleOnKeyDown = blnHandleHTMLDocEvent
                    If mobjHTMLDocEventHandler Is Nothing Then
                        ' Nothing
                    Else
                        If blnHandleHTMLDocEvent Then
                            mobjHTMLDocEventHandler.AddEventHandler(genmHTMLEventType.heOnKeyDown)
                        Else
                            mobjHTMLDocEventHandler.RemoveEventHandler(genmHTMLEventType.heOnKeyDown, True)
                        End If
                    End If
                Case genmHTMLEventType.heOnKeyPress
                    mblnHandleOnKeyPress = blnHandleHTMLDocEvent
                    If mobjHTMLDocEventHandler Is Nothing Then
                        ' Nothing
                    Else
                        If blnHandleHTMLDocEvent Then
                            mobjHTMLDocEventHandler.AddEventHandler(genmHTMLEventType.heOnKeyPress)
                        Else
                            mobjHTMLDocEventHandler.RemoveEventHandler(genmHTMLEventType.heOnKeyPress, True)
                        End If
                    End If
                Case genmHTMLEventType.heOnKeyUp
                    mblnHandleOnKeyUp = blnHandleHTMLDocEvent
                    If mobjHTMLDocEventHandler Is Nothing Then
                        ' Nothing
                    Else
                        If blnHandleHTMLDocEvent Then
                            mobjHTMLDocEventHandler.AddEventHandler(genmHTMLEventType.heOnKeyUp)
                        Else
                            mobjHTMLDocEventHandler.RemoveEventHandler(genmHTMLEventType.heOnKeyUp, True)
                        End If
                    End If
                Case genmHTMLEventType.heOnMouseDown
                    mblnHandleOnMouseDown = blnHandleHTMLDocEvent
                    If mobjHTMLDocEventHandler Is Nothing Then
                        ' Nothing
                    Else
                        If blnHandleHTMLDocEvent Then
                            mobjHTMLDocEventHandler.AddEventHandler(genmHTMLEventType.heOnMouseDown)
                        Else
                            mobjHTMLDocEventHandler.RemoveEventHandler(genmHTMLEventType.heOnMouseDown, True)
                        End If
                    End If
                ' Mouse move is the only event whose removal depends on session state, so its Case
                ' traces and tests the targeting flags before detaching.
                Case genmHTMLEventType.heOnMouseMove
                    mblnHandleOnMouseMove = blnHandleHTMLDocEvent
                    If mobjHTMLDocEventHandler Is Nothing Then
                        ' Nothing
                    Else
                        If blnHandleHTMLDocEvent Then
                            mobjHTMLDocEventHandler.AddEventHandler(genmHTMLEventType.heOnMouseMove)
                        Else

                            ' We are NOT handling the mouse move event
                            If mobjDiagnostics IsNot Nothing AndAlso
                               mobjDiagnostics.IsTraceOn AndAlso
                               mobjSessionSettings IsNot Nothing Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                             "mobjSessionSettings.Targeting(" & CStr(mobjSessionSettings.Targeting) & ") -> mobjSessionSettings.FoundTargetElem(" & CStr(mobjSessionSettings.FoundTargetElem) & ")")
                            End If

                            ' When targeting has stopped and an element was found,
                            ' RemoveEventHandler gets False instead of True. Every other removal
                            ' passes True, including one made during targeting or with no session
                            ' settings. Example: Targeting False with FoundTargetElem True takes
                            ' the False path; Targeting True takes the True path whatever
                            ' FoundTargetElem holds.
                            If mobjSessionSettings IsNot Nothing AndAlso
                               Not mobjSessionSettings.Targeting AndAlso _
                               mobjSessionSettings.FoundTargetElem Then
                                ' Targeting has finished and found its element
                                mobjHTMLDocEventHandler.RemoveEventHandler(genmHTMLEventType.heOnMouseMove, False)

                            Else
                                mobjHTMLDocEventHandler.RemoveEventHandler(genmHTMLEventType.heOnMouseMove, True)
                            End If
                        End If
                    End If
                Case genmHTMLEventType.heOnMouseOver
                    mblnHandleOnMouseOver = blnHandleHTMLDocEvent
                    If mobjHTMLDocEventHandler Is Nothing Then
                        ' Nothing
                    Else
                        If blnHandleHTMLDocEvent Then
                            mobjHTMLDocEventHandler.AddEventHandler(genmHTMLEventType.heOnMouseOver)
                        Else
                            mobjHTMLDocEventHandler.RemoveEventHandler(genmHTMLEventType.heOnMouseOver, True)
                        End If
                    End If
                Case genmHTMLEventType.heOnMouseUp
                    mblnHandleOnMouseUp = blnHandleHTMLDocEvent
                    If mobjHTMLDocEventHandler Is Nothing Then
                        ' Nothing
                    Else
                        If blnHandleHTMLDocEvent Then
                            mobjHTMLDocEventHandler.AddEventHandler(genmHTMLEventType.heOnMouseUp)
                        Else
                            mobjHTMLDocEventHandler.RemoveEventHandler(genmHTMLEventType.heOnMouseUp, True)
                        End If
                    End If
            End Select
        End Set
    End Property ' HandleHTMLDocEvent(ByVal venmHTMLEventType As genmHTMLEventType) As Boolean

    ''' <summary>
    ''' The setter ignores a re-assignment of the same object, tested by reference with Is.
    ''' Otherwise it stores the new document, gives it to the event handler object as
    ''' IHTMLDocument2, and cycles every handling flag off and back on so the attached DOM events
    ''' follow the new document.
    ''' </summary>
    Public Property HTMLDoc() As HTMLDocument
        Get
            HTMLDoc = mobjHTMLDoc
        End Get
        Set(ByVal objHTMLDoc As HTMLDocument)
            If objHTMLDoc Is mobjHTMLDoc Then
                ' Nothing to change
            Else
                ' The handler object receives the new document before the off-and-on cycle below,
                ' so both the removals and the re-additions run with the new document already in
                ' place.
                mobjHTMLDoc = objHTMLDoc
                ' Pass the new document to the event handler class
                mobjHTMLDocEventHandler.HTMLDoc = CType(objHTMLDoc, IHTMLDocument2)
                ' Keep the current flags so they can be applied again after the kill block
                Dim blnOnClick As Boolean = mblnHandleOnClick
                Dim blnOnFocusIn As Boolean = mblnHandleOnFocusIn
                Dim blnOnFocusOut As Boolean = mblnHandleOnFocusOut
                Dim blnOnKeyDown As Boolean = mblnHandleOnKeyDown
                Dim blnOnKeyPress As Boolean = mblnHandleOnKeyPress
                Dim blnOnKeyUp As Boolean = mblnHandleOnKeyUp
                Dim blnOnMouseDown As Boolean = mblnHandleOnMouseDown
                Dim blnOnMouseMove As Boolean = mblnHandleOnMouseMove
                Dim blnOnMouseOver As Boolean = mblnHandleOnMouseOver
                Dim blnOnMouseUp As Boolean = mblnHandleOnMouseUp
                ' Kill event handlers for HTML
                Me.HandleHTMLDocEvent(genmHTMLEventType.heOnClick) = False
                ' Setting each flag False through the property also overwrites the stored field,
                ' which is why the values were copied to locals first. For mouse move, the removal
                ' argument depends on the session's targeting state at this moment.
                Me.HandleHTMLDocEvent(genmHTMLEventType.heOnFocusIn) = False
                Me.HandleHTMLDocEvent(genmHTMLEventType.heOnFocusOut) = False
                Me.HandleHTMLDocEvent(genmHTMLEventType.heOnKeyDown) = False
                Me.HandleHTMLDocEvent(genmHTMLEventType.heOnKeyPress) = False
                Me.HandleHTMLDocEvent(genmHTMLEventType.heOnKeyUp) = False
                Me.HandleHTMLDocEvent(genmHTMLEventType.heOnMouseDown) = False
                Me.HandleHTMLDocEvent(genmHTMLEventType.heOnMouseMove) = False
                Me.HandleHTMLDocEvent(genmHTMLEventType.heOnMouseOver) = False
                Me.HandleHTMLDocEvent(genmHTMLEventType.heOnMouseUp) = False
                ' Fire up event handlers for HTML
                Me.HandleHTMLDocEvent(genmHTMLEventType.heOnClick) = blnOnClick
                ' Only flags that were True attach a handler again. A flag that was False is set
                ' False a second time, which calls RemoveEventHandler once more for that event.
                Me.HandleHTMLDocEvent(genmHTMLEventType.heOnFocusIn) = blnOnFocusIn
                Me.HandleHTMLDocEvent(genmHTMLEventType.heOnFocusOut) = blnOnFocusOut
                Me.HandleHTMLDocEvent(genmHTMLEventType.heOnKeyDown) = blnOnKeyDown
                Me.HandleHTMLDocEvent(genmHTMLEventType.heOnKeyPress) = blnOnKeyPress
                Me.HandleHTMLDocEvent(genmHTMLEventType.heOnKeyUp) = blnOnKeyUp
                Me.HandleHTMLDocEvent(genmHTMLEventType.heOnMouseDown) = blnOnMouseDown
                Me.HandleHTMLDocEvent(genmHTMLEventType.heOnMouseMove) = blnOnMouseMove
                Me.HandleHTMLDocEvent(genmHTMLEventType.heOnMouseOver) = blnOnMouseOver
                Me.HandleHTMLDocEvent(genmHTMLEventType.heOnMouseUp) = blnOnMouseUp
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored only. AddHTMLDocTraceItem passes it with the document to the target browser helper's
    ''' trace call.
    ''' </summary>
    Public Property HTMLDocFrameName() As String
        Get
            HTMLDocFrameName = mstrHTMLDocFrameName
        End Get
        Set(ByVal strHTMLDocFrameName As String)
            mstrHTMLDocFrameName = strHTMLDocFrameName
        End Set
    End Property

    ''' <summary>
    ''' This handle is the argument HandleFocusIn passes when it raises RefindHwndIEServer.
    ''' </summary>
    Public Property HwndIEFrameTab() As IntPtr
        Get
            HwndIEFrameTab = mhwndIEFrameTab
        End Get
        Set(ByVal hwndVal As IntPtr)
            mhwndIEFrameTab = hwndVal
        End Set
    End Property

    ''' <summary>
    ''' Zero means the handle is not known yet. In that case HandleFocusIn raises RefindHwndIEServer
    ''' before copying this value into the session's ElementsIEWndHandle.
    ''' </summary>
    Public Property HwndIEServer() As IntPtr
        Get
            HwndIEServer = mhwndIEServer
        End Get
        Set(ByVal hwndVal As IntPtr)
            mhwndIEServer = hwndVal
        End Set
    End Property

    Public Property HwndMainIEFrame() As IntPtr
        Get
            HwndMainIEFrame = mhwndMainIEFrame
        End Get
        Set(ByVal hwndVal As IntPtr)
            mhwndMainIEFrame = hwndVal
        End Set
    End Property

    Public Property HwndTopParentWindow() As IntPtr
        Get
            HwndTopParentWindow = mhwndTopParentWindow
        End Get
        Set(ByVal hwndVal As IntPtr)
            mhwndTopParentWindow = hwndVal
        End Set
    End Property

    ''' <summary>
    ''' Setting the key also writes it to the tables child as ParentDocKey, so the child carries the
    ''' same document key.
    ''' </summary>
    Public Property Key() As String
        Get
            Key = mstrKey
        End Get
        Set(ByVal strKey As String)
            ' This information gets passed down the child classes when it is set.
            mstrKey = strKey
            If mobjTables Is Nothing Then
            Else
                mobjTables.ParentDocKey = mstrKey
            End If
        End Set
    End Property

    ''' <summary>
    ''' Works like Key: the value also goes to the tables child so it carries the same browser key.
    ''' </summary>
    Public Property ParentBrowserKey() As String
        Get
            ParentBrowserKey = mstrParentBrowserKey
        End Get
        Set(ByVal strParentBrowserKey As String)
            ' This information gets passed down the child classes when it is set.
            mstrParentBrowserKey = strParentBrowserKey
            If mobjTables Is Nothing Then
            Else
                mobjTables.ParentBrowserKey = mstrParentBrowserKey
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds the click-detection flag and the counters that HandleMouseDown and HandleMouseUp
    ''' update. Both handlers do nothing with it while it is Nothing.
    ''' </summary>
    Public Property RunSettings() As CRunSettings
        Get
            RunSettings = mobjRunSettings
        End Get
        Set(ByVal objRunSettings As CRunSettings)
            mobjRunSettings = objRunSettings
        End Set
    End Property

    ''' <summary>
    ''' Shared state for the handlers. They read Targeting, FoundTargetElem, MouseSequenceTargeting
    ''' and the focus request flags from it, and write the target element, its rectangle and the
    ''' found flag back. The setter also passes it to the event handler object, without checking
    ''' that object for Nothing.
    ''' </summary>
    Public Property SessionSettings() As CSessionSettings
        Get
            SessionSettings = mobjSessionSettings
        End Get
        Set(ByVal objSessionSettings As CSessionSettings)
            ' Set SessionSettings in main and child classes
            mobjSessionSettings = objSessionSettings
            ' Events are handled in a CHTMLDocEventHandler class instead of this class
            mobjHTMLDocEventHandler.SessionSettings = mobjSessionSettings
        End Set
    End Property

    ''' <summary>
    ''' Besides storing the helper, the setter passes it to the tables child. AddHTMLDocTraceItem
    ''' and DiagnosticDumpOfHTMLProperties both call into it.
    ''' </summary>
    Public Property TargetBrowserHelper() As CTargetBrowserHelper
        Get
            TargetBrowserHelper = mobjTargetBrowserHelper
        End Get
        Set(ByVal objTargetBrowserHelper As CTargetBrowserHelper)
            mobjTargetBrowserHelper = objTargetBrowserHelper
            ' Now pass down the Target Browser to the rest
            mobjTables.TargetBrowserHelper = objTargetBrowserHelper
        End Set
    End Property

    Public Property TargetElemSourceIndex() As Integer
        Get
            TargetElemSourceIndex = mintTargetElemSourceIndex
        End Get
        Set(ByVal intTargetElemSourceIndex As Integer)
            mintTargetElemSourceIndex = intTargetElemSourceIndex
        End Set
    End Property

    Public Property TargetHelper() As CTarget_Helper
        Get
            TargetHelper = mobjTargetHelper
        End Get
        Set(ByVal objTarget_Helper As CTarget_Helper)
            mobjTargetHelper = objTarget_Helper
        End Set
    End Property

    Public ReadOnly Property Tables() As CHTMLTables
        Get
            Tables = mobjTables
        End Get
    End Property

    Public Property WebBrowserEventThreadID() As Integer
        Get
            WebBrowserEventThreadID = mintWebBrowserEventThreadID
        End Get
        Set(ByVal intWebBrowserEventThreadID As Integer)
            mintWebBrowserEventThreadID = intWebBrowserEventThreadID
        End Set
    End Property

#End Region

    '**********************************************************************************************
    'FUNCTIONS
    '**********************************************************************************************

#Region " FUNCTIONS "

    ''' <summary>
    ''' Builds one trace line from the caller's lead text plus this document's identifying keys and
    ''' event thread id, then passes it with the document and frame name to the target browser
    ''' helper, which writes it. Nothing is built when tracing is off or diagnostics are missing.
    ''' </summary>
    Public Sub AddHTMLDocTraceItem(ByRef objMethodBase As System.Reflection.MethodBase, _
                                   ByVal strLeadDetail As String, _
                                   Optional ByVal intIndentLev As Integer = 0, _
                                   Optional ByVal venmColor As genmTraceLineColor = genmTraceLineColor.lcNone)

        On Error GoTo Err_Handler

        Dim strBuildDisplayLine As String

        If mobjDiagnostics Is Nothing OrElse
           Not mobjDiagnostics.IsTraceOn Then
            ' Nothing to trace
        Else
            ' Example: lead text "Loaded" with browser key B1, document key D3 and thread 42 gives
            ' "Loaded -> ParentBrowserKey(B1) -> DocKey(D3) -> ThreadID(42)".
            strBuildDisplayLine = strLeadDetail & " -> ParentBrowserKey(" & mstrParentBrowserKey & ") -> DocKey(" & mstrKey & ") -> ThreadID(" & CStr(mintWebBrowserEventThreadID) & ")"

            ' If the target browser helper has not been assigned, this call raises, and
            ' Err_Handler traces the error instead of the line.
            mobjTargetBrowserHelper.AddHTMLDocTraceItem(objMethodBase, strBuildDisplayLine, mobjHTMLDoc, mstrHTMLDocFrameName, intIndentLev, venmColor)
        End If

        On Error Resume Next
        Exit Sub

Err_Handler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc, 0, genmTraceLineColor.lcAlert)
        End If
        Resume Next

    End Sub

    ''' <summary>
    ''' Writes a trace-only snapshot of the document after a property read has failed. It covers the
    ''' url, name and domain; the parent window's screen size, its parent window, and the current
    ''' event and its source element; the same window reached a second way through
    ''' documentElement.parentNode; and the body's client, offset and margin figures. Each risky
    ''' read follows a numbered marker item. Because Err_Handler traces the error and resumes at the
    ''' next statement, the last marker before an error line shows which read failed. It does
    ''' nothing when tracing is off.
    ''' </summary>
    Private Sub DiagnosticDumpOfHTMLProperties(ByVal intErrNum As Integer, ByVal strErrDesc As String)

        ' These COM references are held in locals so they can be released at the end, whichever
        ' branches ran.
        Dim objHTMLDOMNode As IHTMLDOMNode = Nothing
        Dim objHTMLWindow2 As IHTMLWindow2 = Nothing
        Dim objHTMLEventObj As IHTMLEventObj = Nothing
        Dim objHTMLBody As HTMLBody = Nothing

        On Error GoTo Err_Handler

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then

            With mobjDiagnostics

                .AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.lcNone)
                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                              "Call to access HTMLDocument's Property produced Err " & CStr(intErrNum) & ":'" & strErrDesc & "'", 2)
                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                              "mobjHTMLDoc.URL = '" & mobjHTMLDoc.url & "'", 1)
                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                              "mobjHTMLDoc.nameProp = '" & mobjHTMLDoc.nameProp & "'", 1)
                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                              "mobjHTMLDoc.domain = '" & mobjHTMLDoc.domain & "'", 1)

                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "1", 2)
                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                              "mobjHTMLDoc.Frames.Name = '" & mobjTargetBrowserHelper.GetFrameName(mobjHTMLDoc) & "'", 1)

                ' Each deeper read sits under a test of its parent object for Nothing, so a
                ' missing window, parent window or event gets its own trace line instead of an
                ' error.
                If mobjHTMLDoc.parentWindow Is Nothing Then
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                  "mobjHTMLDoc.parentWindow Is NOTHING", 1)
                Else
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                  "mobjHTMLDoc.parentWindow Is NOT Nothing", 1)

                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "2", 2)
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                  "mobjHTMLDoc.parentWindow.screen.height=" & CStr(mobjHTMLDoc.parentWindow.screen.height) & "; mobjHTMLDoc.parentWindow.screen.width=" & CStr(mobjHTMLDoc.parentWindow.screen.width), 1)

                    If mobjHTMLDoc.parentWindow.parent Is Nothing Then
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                      "mobjHTMLDoc.parentWindow.Parent Is NOTHING", 1)
                    Else
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                      "mobjHTMLDoc.parentWindow.parent Is NOT Nothing", 1)
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "3", 2)
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                      "mobjHTMLDoc.parentWindow.parent.screen.height=" & CStr(mobjHTMLDoc.parentWindow.parent.screen.height), 1)
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "4", 2)
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                      "mobjHTMLDoc.parentWindow.parent.screen.width=" & CStr(mobjHTMLDoc.parentWindow.parent.screen.width), 1)
                    End If 'mobjHTMLDoc.parentWindow.parent Is Nothing

                    If mobjHTMLDoc.parentWindow.event Is Nothing Then
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                      "mobjHTMLDoc.parentWindow.event Is NOTHING", 1)
                    Else
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                      "mobjHTMLDoc.parentWindow.event Is NOT Nothing", 1)

                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "5", 2)
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                      "mobjHTMLDoc.parentWindow.event.screenX=" & CStr(mobjHTMLDoc.parentWindow.event.screenX) & _
                                      ";mobjHTMLDoc.parentWindow.event.screenY=" & CStr(mobjHTMLDoc.parentWindow.event.screenY), 1)
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "6", 2)
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                      "mobjHTMLDoc.parentWindow.event.OffsetX=" & CStr(mobjHTMLDoc.parentWindow.event.offsetX) & _
                                      ";mobjHTMLDoc.parentWindow.event.OffsetY=" & CStr(mobjHTMLDoc.parentWindow.event.offsetY), 1)

                        If mobjHTMLDoc.parentWindow.event.srcElement Is Nothing Then
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                          "mobjHTMLDoc.parentWindow.event.srcElement Is NOTHING", 1)
                        Else
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                          "mobjHTMLDoc.parentWindow.event.srcElement Is NOT Nothing", 1)
                            With mobjHTMLDoc.parentWindow.event
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "7", 2)
                                mobjDiagnostics.AddElemTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                 "srcElement Details > ", .srcElement, 1, genmTraceLineColor.lcNone)
                            End With
                        End If
                    End If 'mobjHTMLDoc.parentWindow.event Is Nothing
                End If 'mobjHTMLDoc.parentWindow Is Nothing

                If mobjHTMLDoc.documentElement Is Nothing Then
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjHTMLDoc.DocumentElement Is NOTHING", 1)
                Else
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                  "mobjHTMLDoc.DocumentElement Is NOT Nothing", 1)
                    ' The parent node of documentElement is the document node, so casting it to
                    ' IHTMLDocument2 reaches the parent window by a different path from
                    ' mobjHTMLDoc.parentWindow.
                    objHTMLDOMNode = CType(mobjHTMLDoc.documentElement, IHTMLDOMNode).parentNode
                    If objHTMLDOMNode Is Nothing Then
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjHTMLDoc.DocumentElement.parentNode Is NOTHING", 1)
                    Else
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                      "mobjHTMLDoc.DocumentElement.parentNode Is NOT Nothing", 1)
                        objHTMLWindow2 = CType(objHTMLDOMNode, IHTMLDocument2).parentWindow
                        If objHTMLWindow2 Is Nothing Then
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                          "mobjHTMLDoc.DocumentElement.parentNode.parentWindow Is NOTHING", 1)
                        Else
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                          "mobjHTMLDoc.DocumentElement.parentNode.parentWindow Is NOT Nothing", 1)

                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "8", 2)
                            ' screenLeft and screenTop belong to IHTMLWindow3, so the window is
                            ' cast to that interface just for these reads.
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                          "mobjHTMLDoc.DocumentElement.parentNode.parentWindow.screenLeft=" & _
                                          CStr(CType(objHTMLWindow2, IHTMLWindow3).screenLeft) & _
                                          "; mobjHTMLDoc.DocumentElement.parentNode.parentWindow.screenTop=" & _
                                          CStr(CType(objHTMLWindow2, IHTMLWindow3).screenTop), 1)

                            objHTMLEventObj = objHTMLWindow2.event
                            If objHTMLEventObj Is Nothing Then
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                              "mobjHTMLDoc.parentWindow.event Is NOTHING", 1)
                            Else
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                              "mobjHTMLDoc.documentElement.parentNode.parentWindow.event Is NOT Nothing", 1)

                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "9", 2)
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                              "mobjHTMLDoc.documentElement.parentNode.parentWindow.event.screenX=" & CStr(objHTMLEventObj.screenX) & ";mobjHTMLDoc.documentElement.parentNode.parentWindow.event.screenY=" & CStr(objHTMLEventObj.screenY), 1)
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "10", 2)
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                              "mobjHTMLDoc.documentElement.parentNode.parentWindow.event.OffsetX=" & CStr(objHTMLEventObj.offsetX) & _
                                              ";mobjHTMLDoc.documentElement.parentNode.parentWindow.event.OffsetY=" & CStr(objHTMLEventObj.offsetY), 1)

                                If objHTMLEventObj.srcElement Is Nothing Then
                                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                  "mobjHTMLDoc.parentWindow.event.srcElement Is NOTHING", 1)
                                Else
                                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                  "mobjHTMLDoc.documentElement.parentNode.parentWindow.event.srcElement Is NOT Nothing", 1)

                                    With objHTMLEventObj
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "11", 2)
                                        mobjDiagnostics.AddElemTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                         "srcElement Details > ", .srcElement, 1, genmTraceLineColor.lcNone)
                                    End With
                                End If
                            End If 'objHTMLEventObj Is Nothing
                        End If 'objHTMLWindow2 Is Nothing
                    End If 'objHTMLDOMNode Is Nothing
                End If 'mobjHTMLDoc.documentElement Is Nothing

                If mobjHTMLDoc.body Is Nothing Then
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                  "mobjHTMLDoc.body Is NOTHING", 1)
                Else
                    ' The body is cast to the HTMLBody class so that its client, offset and margin
                    ' values can all be read from one object.
                    objHTMLBody = CType(mobjHTMLDoc.body, HTMLBody)
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                  "objHTMLBody Is NOT Nothing", 1)

                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "12", 2)
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                  "objHTMLBody.clientLeft=" & CStr(objHTMLBody.clientLeft) & _
                                  "; objHTMLBody.clientTop=" & CStr(objHTMLBody.clientTop), 1)

                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "13", 2)
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                  "objHTMLBody.clientHeight=" & CStr(objHTMLBody.clientHeight) & _
                                  "; objHTMLBody.clientWidth=" & CStr(objHTMLBody.clientWidth), 1)

                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "14", 2)
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                  "objHTMLBody.offsetLeft=" & CStr(objHTMLBody.offsetLeft) & _
                                  "; objHTMLBody.offsetTop=" & CStr(objHTMLBody.offsetTop), 1)

                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "15", 2)
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                  "objHTMLBody.offsetHeight=" & CStr(objHTMLBody.offsetHeight) & _
                                  "; objHTMLBody.offsetWidth=" & CStr(objHTMLBody.offsetWidth), 1)

                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "16", 2)
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                  "objHTMLBody.leftMargin=" & CStr(objHTMLBody.leftMargin) & _
                                  "; objHTMLBody.rightMargin=" & CStr(objHTMLBody.rightMargin), 1)

                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "17", 2)
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                  "objHTMLBody.topMargin=" & CStr(objHTMLBody.topMargin) & _
                                  "; objHTMLBody.bottomMargin=" & CStr(objHTMLBody.bottomMargin), 1)
                End If 'mobjHTMLDoc.body Is Nothing

                .AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.lcNone)

            End With
        End If 'mobjDiagnostics Is Nothing

        ' Release objects
        On Error Resume Next

        ' The release runs under Resume Next, so a failure here cannot re-enter Err_Handler.
        objHTMLDOMNode = Nothing
        objHTMLWindow2 = Nothing
        objHTMLEventObj = Nothing
        objHTMLBody = Nothing

        Exit Sub

Err_Handler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription, 0, genmTraceLineColor.lcAlert)
        End If
        Resume Next

    End Sub ' DiagnosticDumpOfHTMLProperties(ByVal intErrNum As Integer, ByVal strErrDesc As String)

    ''' <summary>
    ''' Fills the caller's CRect with the screen rectangle of the event's source element. The scale
    ''' factor is the document window screen's deviceXDPI divided by its logicalXDPI, and the same X
    ''' factor is applied to both axes. If the rectangle, the event or the source element is
    ''' Nothing, the rectangle is left untouched, so callers pass an allocated CRect. Two formulas
    ''' are used, chosen by whether the element reports an all-zero client box.
    ''' </summary>
    Private Sub GetElemScreenRect(ByVal pEvtObj As mshtml.IHTMLEventObj, _
                                  ByRef objElemScreenRect As CRect)
        ' Works out the screen rectangle of the event's source element,
        ' scaled by the screen's DPI.

        Dim mconlngTrace_Level As genmTraceLineColor = genmTraceLineColor.lcNone
        ' A Double ratio. When the two DPI values are equal it is 1, and coordinates pass through
        ' unchanged.
        Dim sngScaleFactor As Double
        Dim objHTMLElement As mshtml.IHTMLElement = Nothing

        On Error GoTo Err_Handler

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 4, mconlngTrace_Level)
        End If

        ' The guards run in order: rectangle, event, then source element. Each failure only
        ' traces, and the rectangle keeps whatever values it already had.
        If objElemScreenRect Is Nothing Then
            If mobjDiagnostics IsNot Nothing AndAlso
               mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                             "Invalid Param -> objElemScreenRect Is Nothing -> Abort!", 4, , , mconlngTrace_Level)
            End If
        ElseIf pEvtObj Is Nothing Then
            If mobjDiagnostics IsNot Nothing AndAlso
               mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                             "Invalid Param -> pEvtObj Is Nothing -> Abort!", 4, , , mconlngTrace_Level)
            End If
        ElseIf pEvtObj.srcElement Is Nothing Then
            If mobjDiagnostics IsNot Nothing AndAlso
               mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                             "pEvtObj.srcElement -> Abort!", 4, , , mconlngTrace_Level)
            End If
        Else

            objHTMLElement = pEvtObj.srcElement

            ' Scale factor between device and logical pixels
            Dim objScreen As IHTMLScreen2 = CType(mobjHTMLDoc.parentWindow.screen, IHTMLScreen2)
            ' Example: a deviceXDPI of 144 over a logicalXDPI of 96 gives 1.5.
            sngScaleFactor = objScreen.deviceXDPI / objScreen.logicalXDPI
            objScreen = Nothing

            With objElemScreenRect

                ' The offset-based formula is used only when all four client values are zero. A
                ' single non-zero value sends the element to the client-based formula. And is not
                ' short-circuiting, so all four values are read.
                If CType(objHTMLElement, IHTMLElement2).clientLeft = 0 And
                   CType(objHTMLElement, IHTMLElement2).clientTop = 0 And
                   CType(objHTMLElement, IHTMLElement2).clientWidth = 0 And
                   CType(objHTMLElement, IHTMLElement2).clientHeight = 0 Then
                    ' No client area (IE11) so use the offset values instead of the client values

                    Dim lngRecordScreenClickPosnX As Integer
                    Dim lngRecordScreenClickPosnY As Integer

                    With pEvtObj

                        ' offsetX is the click's offset within the source element, so subtracting
                        ' it from screenX gives the screen origin used for the element. Example:
                        ' screenX 500 and offsetX 20 give 480.
                        lngRecordScreenClickPosnX = .screenX - .offsetX
                        lngRecordScreenClickPosnY = .screenY - .offsetY

                    End With 'pEvtObj

                    ' Set the bound display rect
                    .Left = lngRecordScreenClickPosnX + objHTMLElement.offsetLeft
                    ' The element's offsetLeft and offsetTop are added to that origin, and the
                    ' offset sizes give Right and Bottom. Continuing the example with offsetLeft
                    ' 10 and offsetWidth 100 gives Left 490 and Right 590.
                    .Top = lngRecordScreenClickPosnY + objHTMLElement.offsetTop
                    .Right = .Left + objHTMLElement.offsetWidth
                    .Bottom = .Top + objHTMLElement.offsetHeight

                    ' Apply the scale factor
                    .Left = CInt(.Left * sngScaleFactor)
                    ' Scaling comes last, and CInt rounds each edge separately. At a factor of 1.5
                    ' the example becomes Left 735 and Right 885.
                    .Top = CInt(.Top * sngScaleFactor)
                    .Right = CInt(.Right * sngScaleFactor)
                    .Bottom = CInt(.Bottom * sngScaleFactor)
                Else
                    ' Ensure new values rounded to int via removing .x number
                    Dim dblTempLeft As Double
                    ' Here the element has a client box. The origin is the click position minus
                    ' offsetX and minus clientLeft (the left border width), scaled. The size is
                    ' the client size plus twice the border width, also scaled.
                    Dim dblTempTop As Double
                    Dim dblTempRight As Double
                    Dim dblTempBottom As Double

                    With pEvtObj
                        ' Example: screenX 500, offsetX 20, clientLeft 2 and a factor of 1.5 give
                        ' (500 - 20 - 2) * 1.5 = 717.
                        dblTempLeft = (.screenX - .offsetX - CType(objHTMLElement, IHTMLElement2).clientLeft) * sngScaleFactor
                        dblTempTop = (.screenY - .offsetY - CType(objHTMLElement, IHTMLElement2).clientTop) * sngScaleFactor
                    End With 'pEvtObj

                    ' Format with "0" turns the value into a whole-number string, Val reads it
                    ' back, and CInt stores it, so the edges hold whole pixels.
                    .Left = CInt(Val(Format(dblTempLeft, "0")))
                    .Top = CInt(Val(Format(dblTempTop, "0")))

                    ' The left border width is counted twice, standing in for both borders, and
                    ' the height does the same with clientTop. Example: clientWidth 96 and
                    ' clientLeft 2 give (96 + 4) * 1.5 = 150, so Right = 717 + 150 = 867.
                    dblTempRight = ((CType(objHTMLElement, IHTMLElement2).clientWidth + (CType(objHTMLElement, IHTMLElement2).clientLeft * 2)) * sngScaleFactor)  ' Scaled width of the element including its borders
                    .Right = CInt(.Left + dblTempRight)
                    dblTempBottom = ((CType(objHTMLElement, IHTMLElement2).clientHeight + (CType(objHTMLElement, IHTMLElement2).clientTop * 2)) * sngScaleFactor)  ' Scaled height of the element including its borders
                    .Bottom = CInt(.Top + dblTempBottom)
                    .Right = CInt(Val(Format(.Right, "0")))
                    .Bottom = CInt(Val(Format(.Bottom, "0")))
                End If

                ' The trace shows all four edges plus the width and height that the rectangle
                ' reports.
                If mobjDiagnostics IsNot Nothing AndAlso
                   mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                 "objElemScreenRect(L=" & CStr(.Left) & ", T=" & CStr(.Top) & ", R=" & CStr(.Right) & ", B=" & CStr(.Bottom) & _
                                                 ", W=" & CStr(.Width) & ", H=" & CStr(.Height) & ")", 4, , , mconlngTrace_Level)
                End If

            End With 'objElemScreenRect

        End If

        On Error Resume Next

        objHTMLElement = Nothing

        If mobjDiagnostics Is Nothing Then
            Exit Sub
        ElseIf mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 4, mconlngTrace_Level)
        End If

        Exit Sub

Err_Handler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc, 4, genmTraceLineColor.lcAlert)
        End If
        Resume Next

    End Sub ' GetElemScreenRect(ByVal pEvtObj As MSHTML.IHTMLEventObj, ByRef objElemScreenRect As CRect)

#End Region

    '**********************************************************************************************
    'EVENT SUBS = EVENTS CONTAINED IN COLLECTION OBJECTS
    '**********************************************************************************************

#Region " EVENT HANDLERS "

    ''' <summary>
    ''' Receives each click the event handler object delivers. While the session is targeting, it
    ''' cancels the page's default action. While mouse-sequence targeting is on, it first probes the
    ''' source element's tagName. A failed probe means the page refused access, so it dumps
    ''' diagnostics and shows the blocked-access message with the page's protocol and domain;
    ''' otherwise HandleClickEvent records the click. Without session settings it only traces.
    ''' </summary>
    Private Sub HandleClick(ByVal pEvtObj As mshtml.IHTMLEventObj)

        On Error GoTo Err_Handler

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            With mobjDiagnostics
                If pEvtObj Is Nothing Then
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                  "pEvtObj Is Nothing!", 1)
                Else
                    If pEvtObj.srcElement Is Nothing Then
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                      "SourceElem is NOTHING!", 1)
                    Else
                        .AddElemTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                          "SourceElem Details:", pEvtObj.srcElement, 1, genmTraceLineColor.lcNone)
                    End If
                End If
            End With 'mobjDiagnostics
        End If 'mobjDiagnostics Is Nothing

        ' An empty Then branch is how this file writes "skip when Nothing"; all the work is in the
        ' Else.
        If mobjSessionSettings Is Nothing Then
        Else
            ' While targeting, a click on the page is the selector's: the page does not act on it.
            If mobjSessionSettings.Targeting AndAlso pEvtObj IsNot Nothing Then pEvtObj.returnValue = False
            ' The two flags act separately: Targeting only decides the default-action cancel
            ' above, while MouseSequenceTargeting decides whether the click is probed and
            ' recorded.
            If mobjSessionSettings.MouseSequenceTargeting = True Then
                ' Reading the source element fails when the browser blocks access to the page (Access Denied)
                On Error Resume Next

                If mobjDiagnostics IsNot Nothing AndAlso
                   mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjSession.MouseSequenceTargeting = True", 1)
                End If
                ' Switching to Resume Next lets the code test Err.Number after the tagName read
                ' instead of jumping to Err_Handler. It stays in force for the rest of the method,
                ' so later errors in the domain building or the message box are passed over
                ' without tracing.
                Dim strTagName As String
                strTagName = pEvtObj.srcElement.tagName                       ' This call is the source of the browser permission errors

                ' Err.Number is checked right after the probe. A non-zero value sends control into
                ' the blocked-access path, and HandleClickEvent is not called for this click.
                If Err.Number <> 0 Then
                    Dim intErrNum As Integer
                    Dim strDeniedErrDesc As String
                    Dim intPos As Integer
                    Dim strProtocol As String
                    Dim strMsg As String
                    Dim strDomain As String

                    intErrNum = Err.Number
                    strDeniedErrDesc = Err.Description

                    If mobjDiagnostics IsNot Nothing AndAlso
                       mobjDiagnostics.IsTraceOn Then
                        ' The dump runs before the message box, so the trace captures the document
                        ' state at the moment of the failure.
                        Call DiagnosticDumpOfHTMLProperties(intErrNum, strDeniedErrDesc)
                    End If

                    intPos = InStr(1, mobjHTMLDoc.url, "://")
                    If intPos > 0 Then
                        strProtocol = Left(mobjHTMLDoc.url, intPos + 2)
                        strDomain = strProtocol & mobjHTMLDoc.domain
                    Else
                        strDomain = mobjHTMLDoc.domain
                    End If

                    If mblnClassIsBeingDestroyed Then
                    Else
                        strMsg = "Foxtrot is being blocked from communicating with the target." & vbCrLf & vbCrLf & _
                                 "To grant permission, add the following domain to your 'Trusted Sites' or 'Local Intranet' list in your Internet Options:" & vbCrLf & vbCrLf & _
                                 strDomain & vbCrLf & vbCrLf & _
                                 "For help, contact your system or network administrator."

                        ' MsgBox is modal and runs on the thread that delivered the DOM event, so
                        ' the handling of that event waits until the user closes the box.
                        MsgBox(strMsg, vbInformation, "Blocked")
                    End If

                Else
                    ' Only a successful probe reaches the recorder, which repeats the checks on
                    ' the event and the element.
                    HandleClickEvent(pEvtObj)
                End If
            End If
        End If

        On Error Resume Next
        Exit Sub

Err_Handler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc, 0, genmTraceLineColor.lcAlert)
        End If
        Resume Next

    End Sub ' HandleClick(ByVal pEvtObj As MSHTML.IHTMLEventObj)

    ''' <summary>
    ''' Precondition: mobjSessionSettings is not Nothing, which HandleClick has already checked. The
    ''' method tests MouseSequenceTargeting again, takes the source element while the event is still
    ''' live, fills a new CRect through GetElemScreenRect, and passes both to the session's
    ''' RaiseEvent_RecordBrowserClickAction. Unlike HandleMouseUpEvent, it does not change the
    ''' target element or the found flags.
    ''' </summary>
    Private Sub HandleClickEvent(ByRef pEvtObj As mshtml.IHTMLEventObj)
        ' Records a browser click on the event's source element

        Dim mconlngTrace_Level As genmTraceLineColor = genmTraceLineColor.lcNone
        Dim objHTMLElement As mshtml.IHTMLElement = Nothing
        Dim objElemScreenRect As CRect = Nothing

        On Error GoTo Err_Handler

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 4, mconlngTrace_Level)
        End If

        If mobjSessionSettings.MouseSequenceTargeting Then
            ' Get the source element before it disappears

            If mobjDiagnostics IsNot Nothing AndAlso
               mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                             "mobjSessionSettings.MouseSequenceTargeting = True", 4, , , mconlngTrace_Level)
            End If

            ' A missing event and a missing source element are reported separately. Both leave the
            ' session untouched, and no click is recorded.
            If pEvtObj Is Nothing Then
                If mobjDiagnostics IsNot Nothing AndAlso
                   mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                 "pEvtObj Is NOTHING! -> Abort!", 4, , , mconlngTrace_Level)
                End If
            ElseIf pEvtObj.srcElement Is Nothing Then
                If mobjDiagnostics IsNot Nothing AndAlso
                   mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                 "pEvtObj.srcElement Is NOTHING! -> Abort!", 4, , , mconlngTrace_Level)
                End If
            Else

                objHTMLElement = pEvtObj.srcElement

                If mobjDiagnostics IsNot Nothing AndAlso
                   mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddElemTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                     "pEvtObj.srcElement:", objHTMLElement, 4, mconlngTrace_Level)
                End If

                objElemScreenRect = New CRect ' Collect the rect here and then send it to SessionSettings
                GetElemScreenRect(pEvtObj, objElemScreenRect)

                ' The rectangle is handed over together with the element. This method drops its
                ' own references straight afterwards, in the clean-up block.
                mobjSessionSettings.RaiseEvent_RecordBrowserClickAction(objHTMLElement, objElemScreenRect)
            End If

        End If 'mobjSessionSettings.MouseSequenceTargeting

        On Error Resume Next

        objHTMLElement = Nothing
        objElemScreenRect = Nothing

        If mobjDiagnostics Is Nothing Then
            Exit Sub
        ElseIf mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 4, mconlngTrace_Level)
        End If

        Exit Sub

Err_Handler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc, 0, genmTraceLineColor.lcAlert)
        End If
        Resume Next

    End Sub ' HandleClickEvent(ByRef pEvtObj As mshtml.IHTMLEventObj)

    ''' <summary>
    ''' Answers up to three requests that the session posts through flags: copy this document's
    ''' browser type, supply the IE server window handle (refinding it first while it is still
    ''' zero), and measure the focussed element's screen rectangle. Each flag is tested on its own,
    ''' so one focus event can serve any combination. Without session settings it only traces.
    ''' </summary>
    Private Sub HandleFocusIn(ByVal pEvtObj As IHTMLEventObj)

        On Error GoTo Err_Handler

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            With mobjDiagnostics
                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                              "mhwndIEServer(" & Hex(mhwndIEServer.ToInt32).ToString() & ") -> mhwndIEFrameTab(" & Hex(mhwndIEFrameTab.ToInt32).ToString() & ") -> mhwndMainIEFrame(" & Hex(mhwndMainIEFrame.ToInt32).ToString() & ") -> mhwndTopParentWindow(" & Hex(mhwndTopParentWindow.ToInt32).ToString() & ")", 1)
                If pEvtObj Is Nothing Then
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                  "pEvtObj Is Nothing!", 1)
                Else
                    If pEvtObj.srcElement Is Nothing Then
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                      "SourceElem is NOTHING!", 1)
                    Else
                        .AddElemTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                          "SourceElem:", pEvtObj.srcElement, 1, genmTraceLineColor.lcNone)
                    End If
                    If pEvtObj.fromElement Is Nothing Then
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                      "fromElement is NOTHING!", 1)
                    Else
                        .AddElemTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                          "fromElement:", pEvtObj.fromElement, 1, genmTraceLineColor.lcNone)
                    End If
                End If
            End With 'mobjDiagnostics
        End If 'mobjDiagnostics Is Nothing

        If mobjSessionSettings Is Nothing Then
        Else
            ' The browser-type flag is not cleared here, so every focus-in copies the value for as
            ' long as the flag stays set.
            If mobjSessionSettings.UseFocusEventToGetBrowserType Then
                mobjSessionSettings.ElementsBrowserType = mvenmBrowserType
            End If

            If mobjSessionSettings.UseFocusEventToGetIEHwnd Then
                ' A zero handle triggers RefindHwndIEServer with the frame tab handle. Whatever a
                ' subscriber sets through HwndIEServer during that synchronous call is what gets
                ' copied below; if nothing sets it, the session receives zero.
                If mhwndIEServer = IntPtr.Zero Then
                    ' The IE Server handle is not known yet, so ask for it to be found again

                    If mobjDiagnostics IsNot Nothing AndAlso
                       mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                     "mhwndIEServer = 0 -> Refind HwndIEServer for the Browser and its Child Docs via -> RaiseEvent RefindHwndIEServer(mhwndIEFrameTab(" & Hex(mhwndIEFrameTab.ToInt32).ToString() & "))", 1)
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                     "Bef -> RaiseEvent RefindHwndIEServer(mhwndIEFrameTab(" & Hex(mhwndIEFrameTab.ToInt32).ToString() & "))", 1)
                    End If

                    RaiseEvent RefindHwndIEServer(mhwndIEFrameTab)

                    If mobjDiagnostics IsNot Nothing AndAlso
                       mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                     "Aft -> RaiseEvent RefindHwndIEServer(mhwndIEFrameTab(" & Hex(mhwndIEFrameTab.ToInt32).ToString() & ")) -> mhwndIEServer = " & Hex(mhwndIEServer.ToInt32).ToString(), 1)
                    End If
                End If 'mhwndIEServer = 0

                ' Copied whether or not a refind happened. Like the browser-type flag,
                ' UseFocusEventToGetIEHwnd is left set.
                mobjSessionSettings.ElementsIEWndHandle = mhwndIEServer
                If mobjDiagnostics IsNot Nothing AndAlso
                   mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                 "RETURN -> mhwndIEServer(" & Hex(mhwndIEServer.ToInt32).ToString() & ")", 1)
                End If

            End If 'mobjSessionSettings.UseFocusEventToGetIEHwnd
            ' Of the three requests, only the rectangle request is cleared after use, and that
            ' happens inside HandleFocusInEvent.
            If mobjSessionSettings.UseFocusEventToGetElemScreenRect Then
                HandleFocusInEvent(pEvtObj)
            End If
        End If

        On Error Resume Next
        Exit Sub

Err_Handler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc, 0, genmTraceLineColor.lcAlert)
        End If
        Resume Next
    End Sub ' HandleFocusIn(ByVal pEvtObj As MSHTML.IHTMLEventObj)

    ''' <summary>
    ''' Precondition: mobjSessionSettings is not Nothing, as HandleFocusIn checks. The method
    ''' measures the focussed element's screen rectangle into the session's ElementsScreenRect,
    ''' without the DPI scaling that GetElemScreenRect applies, then clears
    ''' UseFocusEventToGetElemScreenRect so that each request is measured once. While a request is
    ''' open it stops bubbling and finally sets returnValue False. With no open request it lets the
    ''' event bubble and sets returnValue True.
    ''' </summary>
    Private Sub HandleFocusInEvent(ByVal pEvtObj As IHTMLEventObj)
        ' Collects the screen rect of the focussed element into the session settings

        Dim mconlngTrace_Level As genmTraceLineColor = genmTraceLineColor.lcNone
        ' Starts True and is turned False only when a rectangle request is open. It becomes the
        ' event's returnValue in the clean-up block.
        Dim blnEventValue As Boolean
        Dim objHTMLElement As mshtml.IHTMLElement = Nothing

        On Error GoTo Err_Handler

        blnEventValue = True

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 4, mconlngTrace_Level)
        End If

        With mobjSessionSettings
            If .UseFocusEventToGetElemScreenRect Then
                ' Cancel the event bubbling while we take the element's screen rect
                pEvtObj.cancelBubble = True
                blnEventValue = False

                If mobjDiagnostics IsNot Nothing AndAlso
                   mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                 "mobjSessionSettings.UseFocusEventToGetElemScreenRect = True", 4, , , mconlngTrace_Level)
                End If

                ' These guards come after cancelBubble and the False return value have already
                ' been chosen. A request with no usable element therefore still ends with
                ' returnValue False, and the request flag stays set.
                If pEvtObj Is Nothing Then
                    If mobjDiagnostics IsNot Nothing AndAlso
                       mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                     "pEvtObj Is NOTHING! -> Abort!", 4, , , mconlngTrace_Level)
                    End If
                ElseIf pEvtObj.srcElement Is Nothing Then
                    If mobjDiagnostics IsNot Nothing AndAlso
                       mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                     "pEvtObj.srcElement Is NOTHING! -> Abort!", 4, , , mconlngTrace_Level)
                    End If
                Else

                    objHTMLElement = pEvtObj.srcElement

                    If mobjDiagnostics IsNot Nothing AndAlso
                       mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddElemTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                         "pEvtObj.srcElement Details:", objHTMLElement, 4, mconlngTrace_Level)
                    End If

                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                     "OnFocusIn event was TRIGGERED MANUALLY. Document.HasFocus()=" & CType(objHTMLElement.document, IHTMLDocument4).hasFocus(), 4, , , mconlngTrace_Level)
                    End If

                    If .UseFocusEventToGetElemScreenRect Then
                        Dim lngRecordScreenClickPosnX As Integer
                        Dim lngRecordScreenClickPosnY As Integer
                        Dim lngRecordWidth As Integer
                        Dim lngRecordHeight As Integer

                        ' Same zero-client-box test as GetElemScreenRect. With no client box, the
                        ' position is built by walking up the offset parents; otherwise it comes
                        ' from the click position and the border widths.
                        If CType(objHTMLElement, IHTMLElement2).clientLeft = 0 And
                           CType(objHTMLElement, IHTMLElement2).clientTop = 0 And
                           CType(objHTMLElement, IHTMLElement2).clientWidth = 0 And
                           CType(objHTMLElement, IHTMLElement2).clientHeight = 0 Then

                            ' No client area (IE11) so use the offset values and walk up the
                            ' offset parents to find the element's position on screen
                            With pEvtObj
                                lngRecordWidth = objHTMLElement.offsetWidth
                                lngRecordHeight = objHTMLElement.offsetHeight
                                ' clientX is measured from the window's client origin, so screenX
                                ' minus clientX is that origin's screen position. Example: screenX
                                ' 300 and clientX 100 give 200.
                                lngRecordScreenClickPosnX = .screenX - .clientX      ' Compound value from OS and IE
                                lngRecordScreenClickPosnY = .screenY - .clientY      ' Compound value from OS and IE

                                Dim objElem As IHTMLElement

                                ' The walk starts at the focussed element itself and climbs
                                ' offsetParent, adding each level's offset position and border
                                ' width. It ends when offsetParent returns Nothing.
                                objElem = objHTMLElement

                                Do Until objElem Is Nothing

                                    lngRecordScreenClickPosnX = lngRecordScreenClickPosnX + objElem.offsetLeft + CType(objElem, IHTMLElement2).clientLeft
                                    lngRecordScreenClickPosnY = lngRecordScreenClickPosnY + objElem.offsetTop + CType(objElem, IHTMLElement2).clientTop

                                    ' Handle the Body element by subtracting the root scroll
                                    If UCase(objElem.tagName) = "BODY" Then
                                        ' At BODY the root element's scroll offsets are
                                        ' subtracted. Example: from 200, an element at offsetLeft
                                        ' 10 inside BODY at offsetLeft 0, with a root scrollLeft
                                        ' of 40, ends at 200 + 10 + 0 - 40 = 170, given zero
                                        ' borders and no element scroll.
                                        lngRecordScreenClickPosnX = lngRecordScreenClickPosnX - CType(CType(CType(objElem, IHTMLDOMNode2).ownerDocument, IHTMLDocument3).documentElement, IHTMLElement2).scrollLeft
                                        lngRecordScreenClickPosnY = lngRecordScreenClickPosnY - CType(CType(CType(objElem, IHTMLDOMNode2).ownerDocument, IHTMLDocument3).documentElement, IHTMLElement2).scrollTop

                                        ' At this step the border of the focussed element's parent
                                        ' is added, not the border of BODY.
                                        lngRecordScreenClickPosnX = lngRecordScreenClickPosnX + CType(objHTMLElement.parentElement, IHTMLElement2).clientLeft
                                        lngRecordScreenClickPosnY = lngRecordScreenClickPosnY + CType(objHTMLElement.parentElement, IHTMLElement2).clientTop

                                    End If

                                    ' The focussed element's own scroll offsets are subtracted on
                                    ' each pass of the loop, once per level climbed.
                                    lngRecordScreenClickPosnX = lngRecordScreenClickPosnX - CType(objHTMLElement, IHTMLElement2).scrollLeft
                                    lngRecordScreenClickPosnY = lngRecordScreenClickPosnY - CType(objHTMLElement, IHTMLElement2).scrollTop

                                    objElem = objElem.offsetParent
                                Loop

                                objElem = Nothing

                            End With 'pEvtObj
                        Else
                            ' Client-box case: the same origin formula as GetElemScreenRect's
                            ' second branch, but without scaling.
                            Dim lngTmpRecordScreenClickPosnX As Integer
                            Dim lngTmpRecordScreenClickPosnY As Integer

                            With pEvtObj
                                ' Example: screenX 500, offsetX 20 and clientLeft 2 give 478.
                                lngTmpRecordScreenClickPosnX = .screenX - .offsetX - CType(objHTMLElement, IHTMLElement2).clientLeft      ' Compound value from OS and IE
                                lngTmpRecordScreenClickPosnY = .screenY - .offsetY - CType(objHTMLElement, IHTMLElement2).clientTop       ' Compound value from OS and IE
                            End With 'pEvtObj

                            lngRecordScreenClickPosnX = lngTmpRecordScreenClickPosnX
                            lngRecordScreenClickPosnY = lngTmpRecordScreenClickPosnY

                            ' Each border width is counted twice, for left plus right and for top
                            ' plus bottom. Example: clientWidth 96 with clientLeft 2 gives 100.
                            lngRecordWidth = (CType(objHTMLElement, IHTMLElement2).clientWidth + (CType(objHTMLElement, IHTMLElement2).clientLeft * 2))
                            lngRecordHeight = (CType(objHTMLElement, IHTMLElement2).clientHeight + (CType(objHTMLElement, IHTMLElement2).clientTop * 2))

                        End If

                        ' Set the bound display rect
                        .ElementsScreenRect.Left = lngRecordScreenClickPosnX
                        ' Right and Bottom are origin plus size, so Left 478 with a width of 100
                        ' spans 478 to 578.
                        .ElementsScreenRect.Top = lngRecordScreenClickPosnY
                        .ElementsScreenRect.Right = lngRecordScreenClickPosnX + lngRecordWidth
                        .ElementsScreenRect.Bottom = lngRecordScreenClickPosnY + lngRecordHeight

                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                         "ElementsScreenRect(L,T,R,B) = (" & _
                                                         CStr(.ElementsScreenRect.Left) & "," & CStr(.ElementsScreenRect.Top) & "," & _
                                                         CStr(.ElementsScreenRect.Right) & "," & CStr(.ElementsScreenRect.Bottom) & ")", 4, , , mconlngTrace_Level)
                        End If

                        ' Clearing the flag closes the request. The next focus-in neither measures
                        ' nor cancels bubbling until the session sets the flag again.
                        .UseFocusEventToGetElemScreenRect = False

                    End If 'mobjSessionSettings.UseFocusEventToGetElemScreenRect
                End If

            Else
                ' Let the event bubble as usual
                pEvtObj.cancelBubble = False

            End If 'mobjSessionSettings.UseFocusEventToGetElemScreenRect

        End With 'mobjSessionSettings

        On Error Resume Next

        objHTMLElement = Nothing

        ' Runs under Resume Next, so a Nothing event is ignored here. A False value cancels the
        ' focus event's default action after a request has been served.
        pEvtObj.returnValue = blnEventValue

        If mobjDiagnostics Is Nothing Then
            Exit Sub
        ElseIf mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 4, mconlngTrace_Level)
        End If

        Exit Sub

Err_Handler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc, 0, genmTraceLineColor.lcAlert)
        End If
        Resume Next
    End Sub ' HandleFocusInEvent(ByVal pEvtObj As MSHTML.IHTMLEventObj)

    Private Sub HandleFocusOut(ByVal pEvtObj As mshtml.IHTMLEventObj)

        ' Trace only: this handler logs the source and from elements of the focus-out event and
        ' changes no state. This level is declared without a value, so it holds the enum's
        ' default.
        Dim mconlngTrace_Level As genmTraceLineColor

        On Error GoTo Err_Handler

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            With mobjDiagnostics
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 3, mconlngTrace_Level)
                If pEvtObj Is Nothing Then
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                  "pEvtObj Is Nothing!", 3, , , mconlngTrace_Level)
                Else
                    If pEvtObj.srcElement Is Nothing Then
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                      "pEvtObj.srcElement is NOTHING!", 3, , , mconlngTrace_Level)
                    Else
                        .AddElemTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                          "pEvtObj.srcElement:", pEvtObj.srcElement, 3, mconlngTrace_Level)
                    End If
                    If pEvtObj.fromElement Is Nothing Then
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                      "pEvtObj.fromElement is NOTHING!", 3, , , mconlngTrace_Level)
                    Else
                        .AddElemTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                          "pEvtObj.fromElement:", pEvtObj.fromElement, 3, mconlngTrace_Level)
                    End If
                End If
            End With 'mobjDiagnostics
        End If 'mobjDiagnostics Is Nothing

        On Error Resume Next

        If mobjDiagnostics Is Nothing Then
            Exit Sub
        ElseIf mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 3, mconlngTrace_Level)
        End If

        Exit Sub

Err_Handler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc, 0, genmTraceLineColor.lcAlert)
        End If
        Resume Next
    End Sub ' HandleFocusOut(ByVal pEvtObj As MSHTML.IHTMLEventObj)

    ''' <summary>
    ''' Queues an OnKeyDown HTML document event for the send input class
    ''' when it is detecting non-virtual keys.
    ''' </summary>
    ''' <param name="pEvtObj"></param>
    ''' <remarks></remarks>
    Private Sub HandleKeyDown(ByVal pEvtObj As IHTMLEventObj)

        Dim mconlngTrace_Level As genmTraceLineColor

        On Error GoTo Err_Handler

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 3, mconlngTrace_Level)
        End If

        ' Nothing is queued unless the send-input object exists and its DetectNonVirtualKeys flag
        ' is set. Only the kind of event is passed on, not the event object.
        If mobjFTSendInput Is Nothing Then
        Else
            If mobjFTSendInput.DetectNonVirtualKeys Then
                If mobjDiagnostics IsNot Nothing AndAlso
                   mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                 "Call -> mobjFTSendInput.Thread_HTMLDocEventQueue.AddHTMLDocEvent(genmHTMLDocEvent.OnKeyDown)", 3, , , mconlngTrace_Level)
                End If
                ' The queue receives just OnKeyDown. The key details stay in the DOM event, which
                ' this handler does not read.
                mobjFTSendInput.Thread_HTMLDocEventQueue.AddHTMLDocEvent(genmHTMLDocEvent.OnKeyDown)
            End If
        End If

        On Error Resume Next

        If mobjDiagnostics Is Nothing Then
            Exit Sub
        ElseIf mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 3, mconlngTrace_Level)
        End If

        Exit Sub

Err_Handler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc, 0, genmTraceLineColor.lcAlert)
        End If
        Resume Next
    End Sub ' HandleKeyDown(ByVal pEvtObj As MSHTML.IHTMLEventObj)

    ''' <summary>
    ''' Key press events are only traced; the key down and key up events
    ''' are the ones that get queued.
    ''' </summary>
    ''' <param name="pEvtObj"></param>
    ''' <remarks></remarks>
    Private Sub HandleKeyPress(ByVal pEvtObj As IHTMLEventObj)

        Dim mconlngTrace_Level As genmTraceLineColor

        On Error GoTo Err_Handler

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 3, mconlngTrace_Level)
        End If

        On Error Resume Next

        If mobjDiagnostics Is Nothing Then
            Exit Sub
        ElseIf mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 3, mconlngTrace_Level)
        End If

        Exit Sub

Err_Handler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc, 0, genmTraceLineColor.lcAlert)
        End If
        Resume Next
    End Sub ' HandleKeyPress(ByVal pEvtObj As MSHTML.IHTMLEventObj)

    ''' <summary>
    ''' Works like HandleKeyDown: it queues OnKeyUp on the send-input object's document event queue
    ''' under the same DetectNonVirtualKeys condition.
    ''' </summary>
    Private Sub HandleKeyUp(ByVal pEvtObj As IHTMLEventObj)

        Dim mconlngTrace_Level As genmTraceLineColor

        On Error GoTo Err_Handler

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 3, mconlngTrace_Level)
        End If

        If mobjFTSendInput Is Nothing Then
        Else
            If mobjFTSendInput.DetectNonVirtualKeys Then
                If mobjDiagnostics IsNot Nothing AndAlso
                   mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                 "Call -> mobjFTSendInput.Thread_HTMLDocEventQueue.AddHTMLDocEvent(genmHTMLDocEvent.OnKeyUp)", 3, , , mconlngTrace_Level)
                End If
                mobjFTSendInput.Thread_HTMLDocEventQueue.AddHTMLDocEvent(genmHTMLDocEvent.OnKeyUp)
            End If
        End If

        On Error Resume Next

        If mobjDiagnostics Is Nothing Then
            Exit Sub
        ElseIf mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 3, mconlngTrace_Level)
        End If

        Exit Sub

Err_Handler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc, 0, genmTraceLineColor.lcAlert)
        End If
        Resume Next
    End Sub ' HandleKeyUp(ByVal pEvtObj As MSHTML.IHTMLEventObj)

    ''' <summary>
    ''' Counts mouse downs while click detection is on. HandleMouseUp compares its own count with
    ''' this one to decide that a click has finished. Tracing of the source and from elements comes
    ''' first and does not affect the counting.
    ''' </summary>
    Private Sub HandleMouseDown(ByVal pEvtObj As IHTMLEventObj)

        Dim mconlngTrace_Level As genmTraceLineColor

        On Error GoTo Err_Handler

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            With mobjDiagnostics
                .AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 3, mconlngTrace_Level)
                If pEvtObj Is Nothing Then
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                  "pEvtObj Is Nothing!", 3, , , mconlngTrace_Level)
                Else
                    If pEvtObj.srcElement Is Nothing Then
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                      "pEvtObj.srcElement is NOTHING!", 3, , , mconlngTrace_Level)
                    Else
                        .AddElemTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                          "pEvtObj.srcElement:", pEvtObj.srcElement, 3, mconlngTrace_Level)
                    End If
                    If pEvtObj.fromElement Is Nothing Then
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                      "pEvtObj.fromElement is NOTHING!", 3, , , mconlngTrace_Level)
                    Else
                        .AddElemTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                          "pEvtObj.fromElement:", pEvtObj.fromElement, 3, mconlngTrace_Level)
                    End If
                End If
            End With 'mobjDiagnostics
        End If 'mobjDiagnostics Is Nothing

        If mobjRunSettings Is Nothing Then
        Else
            If mobjRunSettings.DetectHTMLDocClick Then
                ' The count lives in the run settings object, so every instance given the same
                ' object adds to one shared total.
                mobjRunSettings.HTMLDocOnMouseDownEventCount += 1
                If mobjDiagnostics IsNot Nothing AndAlso
                   mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                 "mobjRunSettings.DetectHTMLDocClick = True -> Increment OnMouseDown Event Counter To -> " & CStr(mobjRunSettings.HTMLDocOnMouseDownEventCount), 3, , , mconlngTrace_Level)
                End If
            End If
        End If

        On Error Resume Next

        If mobjDiagnostics Is Nothing Then
            Exit Sub
        ElseIf mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 3, mconlngTrace_Level)
        End If

        Exit Sub

Err_Handler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc, 0, genmTraceLineColor.lcAlert)
        End If
        Resume Next
    End Sub ' HandleMouseDown(ByVal pEvtObj As MSHTML.IHTMLEventObj)

    ''' <summary>
    ''' Acts only while the session is targeting and no target has been found yet. It probes the
    ''' source element's tagName to detect denied access and shows the blocked-access message on
    ''' failure; otherwise it hands the event to HandleMouseMoveEvent, which picks the element. Once
    ''' a target is found, later moves only trace.
    ''' </summary>
    Private Sub HandleMouseMove(ByVal pEvtObj As IHTMLEventObj)

        Dim mconlngTrace_Level As genmTraceLineColor

        On Error GoTo Err_Handler

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 3, mconlngTrace_Level)
        End If

        If mobjSessionSettings Is Nothing Then
        Else
            ' Example: Targeting True with FoundTargetElem False goes on. FoundTargetElem True
            ' stops every move for as long as it stays True.
            If mobjSessionSettings.Targeting And
               Not mobjSessionSettings.FoundTargetElem Then
                If pEvtObj Is Nothing Then
                    If mobjDiagnostics IsNot Nothing AndAlso
                       mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                     "mobjSessionSettings.Targeting = True -> pEvtObj Is Nothing -> Abort", 3, , True, mconlngTrace_Level)
                    End If
                Else
                    ' Reading the source element fails when the browser blocks access to the page (Access Denied)
                    On Error Resume Next

                    ' Same access probe as in HandleClick. Resume Next makes the tagName read set
                    ' Err instead of jumping to Err_Handler, and it stays in force to the end of
                    ' the method.
                    Dim strTagName As String
                    strTagName = pEvtObj.srcElement.tagName

                    If Err.Number <> 0 Then
                        Dim intErrNum As Integer
                        Dim strDeniedErrDesc As String
                        Dim intPos As Integer
                        Dim strProtocol As String
                        Dim strMsg As String
                        Dim strDomain As String

                        intErrNum = Err.Number
                        strDeniedErrDesc = Err.Description

                        If mobjDiagnostics IsNot Nothing AndAlso
                           mobjDiagnostics.IsTraceOn Then
                            Call DiagnosticDumpOfHTMLProperties(intErrNum, strDeniedErrDesc)
                        End If

                        ' The domain text is built exactly as in HandleClick, with the scheme
                        ' included when the url contains "://".
                        intPos = InStr(1, mobjHTMLDoc.url, "://")
                        If intPos > 0 Then
                            strProtocol = Left(mobjHTMLDoc.url, intPos + 2)
                            strDomain = strProtocol & mobjHTMLDoc.domain
                        Else
                            strDomain = mobjHTMLDoc.domain
                        End If

                        If mblnClassIsBeingDestroyed Then
                        Else
                            strMsg = "Foxtrot is being blocked from communicating with the target." & vbCrLf & vbCrLf & _
                                     "To grant permission, add the following domain to your 'Trusted Sites' or 'Local Intranet' list in your Internet Options:" & vbCrLf & vbCrLf & _
                                     strDomain & vbCrLf & vbCrLf & _
                                     "For help, contact your system or network administrator."

                            MsgBox(strMsg, vbInformation, "Blocked")
                        End If

                    Else
                        ' Only reached after a successful probe, so HandleMouseMoveEvent can read
                        ' the source element.
                        HandleMouseMoveEvent(pEvtObj)
                    End If
                End If
            End If
        End If

        On Error Resume Next

        If mobjDiagnostics Is Nothing Then
            Exit Sub
        ElseIf mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 3, mconlngTrace_Level)
        End If

        Exit Sub

Err_Handler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc, 3, genmTraceLineColor.lcAlert)
        End If
        Resume Next
    End Sub ' HandleMouseMove(ByVal pEvtObj As MSHTML.IHTMLEventObj)

    ''' <summary>
    ''' Makes the element under the pointer the session's target. It sets CurrentTargetElem, calls
    ''' the session's clear event, writes the element's scaled screen rectangle into
    ''' CurrentTargetElemRect, marks this document as holding the target with its sourceIndex, and
    ''' sets FoundTargetElem True. Once FoundTargetElem is True, the test at the top fails for every
    ''' later move and mouse-over, so the first qualifying element wins. Precondition:
    ''' mobjSessionSettings is not Nothing, which both callers check.
    ''' </summary>
    Private Sub HandleMouseMoveEvent(ByVal pEvtObj As IHTMLEventObj)
        ' Stores the element under the mouse as the current target element while targeting

        Dim mconlngTrace_Level As genmTraceLineColor = genmTraceLineColor.lcNone
        Dim objHTMLElement As mshtml.IHTMLElement = Nothing

        On Error GoTo Err_Handler

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 4, mconlngTrace_Level)
        End If

        ' Checked again because HandleMouseOver calls here on MouseSequenceTargeting alone. A
        ' mouse-over therefore picks a target only when Targeting is also True and nothing has
        ' been found yet.
        If mobjSessionSettings.Targeting And _
           Not mobjSessionSettings.FoundTargetElem Then

            If mobjDiagnostics IsNot Nothing AndAlso
               mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                             "mobjSessionSettings.Targeting = True -> mobjSessionSettings.FoundTargetElem = False", 4, , , mconlngTrace_Level)
            End If

            ' A missing event or source element ends the method without touching the target, the
            ' rectangle or any flag.
            If pEvtObj Is Nothing Then
                If mobjDiagnostics IsNot Nothing AndAlso
                   mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                 "pEvtObj Is NOTHING! -> Abort!", 4, , , mconlngTrace_Level)
                End If

            ElseIf pEvtObj.srcElement Is Nothing Then
                If mobjDiagnostics IsNot Nothing AndAlso
                   mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                 "pEvtObj.srcElement Is NOTHING! -> Abort!", 4, , , mconlngTrace_Level)
                End If
            Else
                objHTMLElement = pEvtObj.srcElement
                If mobjDiagnostics IsNot Nothing AndAlso
                   mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddElemTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                     "pEvtObj.srcElement:", objHTMLElement, 4, mconlngTrace_Level)
                End If

                If mobjDiagnostics IsNot Nothing AndAlso
                   mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                 "mobjSessionSettings.Targeting = True -> Bef -> Set mobjSessionSettings.CurrentTargetElem = objTargetElem", 4, , , mconlngTrace_Level)
                End If

                ' The target element is assigned before RaiseEvent_ClearCurrentTargetElem is
                ' called, and the rectangle is written only after that call.
                mobjSessionSettings.CurrentTargetElem = objHTMLElement

                If mobjDiagnostics IsNot Nothing AndAlso
                   mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                 "mobjSessionSettings.Targeting = True -> Aft -> Set mobjSessionSettings.CurrentTargetElem = objTargetElem", 4, , , mconlngTrace_Level)
                    mobjDiagnostics.AddElemTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                     "mobjSessionSettings.CurrentTargetElem:", mobjSessionSettings.CurrentTargetElem, 4, mconlngTrace_Level)
                End If

                If mobjDiagnostics IsNot Nothing AndAlso
                   mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                 "Bef -> mobjSessionSettings.RaiseEvent_ClearCurrentTargetElem", 4, , , mconlngTrace_Level)
                End If
                mobjSessionSettings.RaiseEvent_ClearCurrentTargetElem()
                If mobjDiagnostics IsNot Nothing AndAlso
                   mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                 "Aft -> mobjSessionSettings.RaiseEvent_ClearCurrentTargetElem", 4, , , mconlngTrace_Level)
                End If
                ' GetElemScreenRect writes into the rectangle object the session already holds. If
                ' CurrentTargetElemRect is Nothing, that rectangle stays unset while the flags
                ' below are still written.
                GetElemScreenRect(pEvtObj, mobjSessionSettings.CurrentTargetElemRect)
                ' Set private flags for this document
                If mobjDiagnostics IsNot Nothing AndAlso
                   mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                 "Set THIS CHTMLDoc's properties -> mblnContainsTargetElem = True -> mintTargetElemSourceIndex = " & _
                                                 CStr(objHTMLElement.sourceIndex) & _
                                                 " -> mobjSessionSettings.FoundTargetElem = True", 4, , , mconlngTrace_Level)
                End If
                ' Err_Handler resumes at the next statement, so these three writes still run after
                ' an earlier failure in this block, and the target ends up marked as found.
                mblnContainsTargetElem = True
                mintTargetElemSourceIndex = objHTMLElement.sourceIndex
                ' Setting this True ends targeting by mouse move: HandleMouseMove and this method
                ' both require it to be False, and the mouse-move removal branch of
                ' HandleHTMLDocEvent reads it too.
                mobjSessionSettings.FoundTargetElem = True

            End If 'pEvtObj Is Nothing

        End If 'mobjSessionSettings.Targeting And Not mobjSessionSettings.FoundTargetElem

        On Error Resume Next

        objHTMLElement = Nothing

        If mobjDiagnostics Is Nothing Then
            Exit Sub
        ElseIf mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 4, mconlngTrace_Level)
        End If

        Exit Sub

Err_Handler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc, 4, genmTraceLineColor.lcAlert)
        End If
        Resume Next
    End Sub ' HandleMouseMoveEvent(ByVal pEvtObj As MSHTML.IHTMLEventObj)

    ''' <summary>
    ''' Traces the event, then, while mouse-sequence targeting is on, applies the same access probe
    ''' as the other handlers and passes a readable event to HandleMouseMoveEvent. That method's own
    ''' Targeting and FoundTargetElem test decides whether anything changes. This handler writes no
    ''' enter or exit trace.
    ''' </summary>
    Private Sub HandleMouseOver(ByVal pEvtObj As IHTMLEventObj)

        On Error GoTo Err_Handler

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            With mobjDiagnostics
                ' Unlike the other handlers, this one does not trace element details, only whether
                ' the elements are missing.
                If pEvtObj Is Nothing Then
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                  "pEvtObj Is Nothing!", 1)
                Else
                    If pEvtObj.srcElement Is Nothing Then
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                      "SourceElem is NOTHING!", 1)
                    End If
                    If pEvtObj.fromElement Is Nothing Then
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                      "fromElement is NOTHING!", 1)
                    End If
                End If 'pEvtObj Is Nothing
            End With 'mobjDiagnostics
        End If 'mobjDiagnostics Is Nothing

        If mobjSessionSettings Is Nothing Then
        Else
            If mobjSessionSettings.MouseSequenceTargeting = True Then
                ' Reading the source element fails when the browser blocks access to the page (Access Denied)
                On Error Resume Next

                Dim strTagName As String
                strTagName = pEvtObj.srcElement.tagName

                If Err.Number <> 0 Then
                    Dim intErrNum As Integer
                    Dim strDeniedErrDesc As String
                    Dim intPos As Integer
                    Dim strProtocol As String
                    Dim strMsg As String
                    Dim strDomain As String

                    intErrNum = Err.Number
                    strDeniedErrDesc = Err.Description

                    If mobjDiagnostics IsNot Nothing AndAlso
                       mobjDiagnostics.IsTraceOn Then
                        Call DiagnosticDumpOfHTMLProperties(intErrNum, strDeniedErrDesc)
                    End If

                    intPos = InStr(1, mobjHTMLDoc.url, "://")
                    If intPos > 0 Then
                        strProtocol = Left(mobjHTMLDoc.url, intPos + 2)
                        strDomain = strProtocol & mobjHTMLDoc.domain
                    Else
                        strDomain = mobjHTMLDoc.domain
                    End If

                    If mblnClassIsBeingDestroyed Then
                    Else
                        strMsg = "Foxtrot is being blocked from communicating with the target." & vbCrLf & vbCrLf & _
                                 "To grant permission, add the following domain to your 'Trusted Sites' or 'Local Intranet' list in your Internet Options:" & vbCrLf & vbCrLf & _
                                 strDomain & vbCrLf & vbCrLf & _
                                 "For help, contact your system or network administrator."

                        MsgBox(strMsg, vbInformation, "Blocked")
                    End If

                Else
                    HandleMouseMoveEvent(pEvtObj)
                End If
            End If
        End If

        Exit Sub

Err_Handler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc, 0, genmTraceLineColor.lcAlert)
        End If
        Resume Next
    End Sub ' HandleMouseOver(ByVal pEvtObj As MSHTML.IHTMLEventObj)

    ''' <summary>
    ''' Does two separate jobs. With click detection on, it counts mouse ups, and when the up count
    ''' equals the down count from HandleMouseDown it treats the click as complete and turns
    ''' detection off. With mouse-sequence targeting on, it probes the source element for denied
    ''' access and, if the element is readable, hands the event to HandleMouseUpEvent to take it as
    ''' the target and record the click.
    ''' </summary>
    Private Sub HandleMouseUp(ByVal pEvtObj As IHTMLEventObj)

        Dim mconlngTrace_Level As genmTraceLineColor

        On Error GoTo Err_Handler

        If mobjRunSettings Is Nothing Then
        Else
            If mobjRunSettings.DetectHTMLDocClick Then
                mobjRunSettings.HTMLDocOnMouseUpEventCount += 1
                If mobjDiagnostics IsNot Nothing AndAlso
                   mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                 "mobjRunSettings.DetectHTMLDocClick = True -> Increment OnMouseUp Event Counter To -> " & CStr(mobjRunSettings.HTMLDocOnMouseUpEventCount), 3, , , mconlngTrace_Level)
                End If
                ' Example: after two downs, the first up makes the up count 1 and detection stays
                ' on. The second up makes it 2, equal to the down count, so DetectHTMLDocClick is
                ' set False and later ups are not counted. Neither counter is reset here.
                If mobjRunSettings.HTMLDocOnMouseUpEventCount = mobjRunSettings.HTMLDocOnMouseDownEventCount Then
                    If mobjDiagnostics IsNot Nothing AndAlso
                       mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceDivider("*", 3, 100, mconlngTrace_Level)
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                     "Detected CLICK COMPLETION -> Found LAST OnMouseUp Event (OnMouseUpCount(" & CStr(mobjRunSettings.HTMLDocOnMouseUpEventCount) & ") = MouseDownCount(" & CStr(mobjRunSettings.HTMLDocOnMouseDownEventCount) & ")) -> Set -> mobjRunSettings.DetectHTMLDocClick = False", 3, , , mconlngTrace_Level)
                        mobjDiagnostics.AddTraceDivider("*", 3, 100, mconlngTrace_Level)
                    End If
                    mobjRunSettings.DetectHTMLDocClick = False
                End If
            End If
        End If
        ' This check runs whether or not the click-detection block ran; the two blocks share only
        ' the event.
        If mobjSessionSettings Is Nothing Then
        Else
            If mobjSessionSettings.MouseSequenceTargeting = True Then

                ' A missing event ends the method before the probe, so HandleMouseUpEvent is not
                ' called.
                If pEvtObj Is Nothing Then
                    If mobjDiagnostics IsNot Nothing AndAlso
                       mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                     "mobjSessionSettings.Targeting = True -> pEvtObj Is Nothing -> Abort", 3, , True, mconlngTrace_Level)
                    End If
                Else

                    ' Reading the source element fails when the browser blocks access to the page (Access Denied)
                    On Error Resume Next

                    If mobjDiagnostics IsNot Nothing AndAlso
                       mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                     "mobjSessionSettings.MouseSequenceTargeting = True", 3, , , mconlngTrace_Level)
                    End If

                    Dim strTagName As String
                    ' Same tagName probe as HandleClick. A failure leads to the diagnostic dump
                    ' and the blocked-access message instead of target handling.
                    strTagName = pEvtObj.srcElement.tagName

                    If Err.Number <> 0 Then
                        Dim intErrNum As Integer
                        Dim strDeniedErrDesc As String
                        Dim intPos As Integer
                        Dim strProtocol As String
                        Dim strMsg As String
                        Dim strDomain As String

                        intErrNum = Err.Number
                        strDeniedErrDesc = Err.Description

                        If mobjDiagnostics IsNot Nothing AndAlso
                           mobjDiagnostics.IsTraceOn Then
                            Call DiagnosticDumpOfHTMLProperties(intErrNum, strDeniedErrDesc)
                        End If

                        intPos = InStr(1, mobjHTMLDoc.url, "://")
                        If intPos > 0 Then
                            strProtocol = Left(mobjHTMLDoc.url, intPos + 2)
                            strDomain = strProtocol & mobjHTMLDoc.domain
                        Else
                            strDomain = mobjHTMLDoc.domain
                        End If
                        If mblnClassIsBeingDestroyed Then
                        Else
                            strMsg = "Foxtrot is being blocked from communicating with the target." & vbCrLf & vbCrLf & _
                                     "To grant permission, add the following domain to your 'Trusted Sites' or 'Local Intranet' list in your Internet Options:" & vbCrLf & vbCrLf & _
                                     strDomain & vbCrLf & vbCrLf & _
                                     "For help, contact your system or network administrator."

                            MsgBox(strMsg, vbInformation, "Blocked")
                        End If
                    Else
                        ' Element details are traced only after the probe has shown that the
                        ' element can be read.
                        If mobjDiagnostics IsNot Nothing AndAlso
                           mobjDiagnostics.IsTraceOn Then
                            If pEvtObj.srcElement Is Nothing Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                             "SourceElem is NOTHING!", 3, , , mconlngTrace_Level)
                            Else
                                mobjDiagnostics.AddElemTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                 "SourceElem Details:", pEvtObj.srcElement, 3, mconlngTrace_Level)
                            End If
                        End If

                        ' All target handling for mouse up lives in HandleMouseUpEvent; this
                        ' method only decides whether to call it.
                        HandleMouseUpEvent(pEvtObj)
                    End If
                End If
            End If
        End If

        On Error Resume Next
        Exit Sub

Err_Handler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc, 0, genmTraceLineColor.lcAlert)
        End If
        Resume Next
    End Sub ' HandleMouseUp(ByVal pEvtObj As MSHTML.IHTMLEventObj)

    ''' <summary>
    ''' Precondition: mobjSessionSettings is not Nothing. The method takes the element under the
    ''' released button as the session's target and records the click. It sets CurrentTargetElem,
    ''' calls the clear event, marks this document and FoundTargetElem, then measures a new scaled
    ''' rectangle and passes element and rectangle to RaiseEvent_RecordBrowserClickAction. Unlike
    ''' HandleMouseMoveEvent, it does not require Targeting or an unfound target, so each qualifying
    ''' mouse up replaces the target. The rectangle goes only to the record call, not into
    ''' CurrentTargetElemRect.
    ''' </summary>
    Private Sub HandleMouseUpEvent(ByRef pEvtObj As IHTMLEventObj)
        ' Stores the clicked element as the target element and records the click

        Dim mconlngTrace_Level As genmTraceLineColor = genmTraceLineColor.lcNone
        Dim objHTMLElement As mshtml.IHTMLElement = Nothing
        Dim objElemScreenRect As CRect = Nothing

        On Error GoTo Err_Handler

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 4, mconlngTrace_Level)
        End If

        If mobjSessionSettings.MouseSequenceTargeting Then
            ' Get the source element before it disappears

            If mobjDiagnostics IsNot Nothing AndAlso
               mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                             "mobjSessionSettings.MouseSequenceTargeting = True", 4, , , mconlngTrace_Level)
            End If

            ' A missing event or element ends the method without touching the target, the flags or
            ' the click record.
            If pEvtObj Is Nothing Then
                If mobjDiagnostics IsNot Nothing AndAlso
                   mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                 "pEvtObj Is NOTHING! -> Abort!", 4, , , mconlngTrace_Level)
                End If
            ElseIf pEvtObj.srcElement Is Nothing Then
                If mobjDiagnostics IsNot Nothing AndAlso
                   mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                 "pEvtObj.srcElement Is NOTHING! -> Abort!", 4, , , mconlngTrace_Level)
                End If
            Else

                objHTMLElement = pEvtObj.srcElement

                If mobjDiagnostics IsNot Nothing AndAlso
                   mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddElemTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                     "pEvtObj.srcElement:", objHTMLElement, 4, mconlngTrace_Level)
                End If

                If mobjDiagnostics IsNot Nothing AndAlso
                   mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                 "Bef -> Set mobjSessionSettings.CurrentTargetElem = objTargetElem", 4, , , mconlngTrace_Level)
                End If
                mobjSessionSettings.CurrentTargetElem = objHTMLElement
                If mobjDiagnostics IsNot Nothing AndAlso
                   mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                 "Aft -> Set mobjSessionSettings.CurrentTargetElem = objTargetElem", 4, , , mconlngTrace_Level)
                End If

                If mobjDiagnostics IsNot Nothing AndAlso
                   mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                 "Bef -> mobjSessionSettings.RaiseEvent_ClearCurrentTargetElem", 4, , , mconlngTrace_Level)
                End If
                mobjSessionSettings.RaiseEvent_ClearCurrentTargetElem()
                If mobjDiagnostics IsNot Nothing AndAlso
                   mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                 "Aft -> mobjSessionSettings.RaiseEvent_ClearCurrentTargetElem", 4, , , mconlngTrace_Level)
                End If

                ' The found flags are set before the rectangle is measured, the reverse of
                ' HandleMouseMoveEvent's order, so a failing rectangle step still leaves the
                ' target marked.
                mblnContainsTargetElem = True
                mintTargetElemSourceIndex = objHTMLElement.sourceIndex
                mobjSessionSettings.FoundTargetElem = True

                objElemScreenRect = New CRect ' Collect the rect here and then send it to SessionSettings
                GetElemScreenRect(pEvtObj, objElemScreenRect)
                ' The session receives the same CRect instance that was just filled. This method
                ' releases its own reference to it in the clean-up block below.
                mobjSessionSettings.RaiseEvent_RecordBrowserClickAction(objHTMLElement, objElemScreenRect)
            End If
        End If 'mobjSessionSettings.MouseSequenceTargeting

        On Error Resume Next

        objHTMLElement = Nothing
        objElemScreenRect = Nothing

        If mobjDiagnostics Is Nothing Then
            Exit Sub
        ElseIf mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 4, mconlngTrace_Level)
        End If

        Exit Sub

Err_Handler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc, 0, genmTraceLineColor.lcAlert)
        End If
        Resume Next
    End Sub ' HandleMouseUpEvent(ByRef pEvtObj As MSHTML.IHTMLEventObj)

#Region " EVENT HANDLERS FOR RE-RAISING EVENT RECEIVED FROM CLASSES OF MAIN CLASS"

    ''' <summary>
    ''' Forwards a refind request to this class's own subscribers with the handle unchanged. An
    ''' error raised by a subscriber is traced and swallowed here rather than passed back to the
    ''' caller.
    ''' </summary>
    Private Sub RefindHwndIEServer_EventHandler(ByVal hwndIEFrameTab As IntPtr)

        On Error GoTo Err_Handler

        RaiseEvent RefindHwndIEServer(hwndIEFrameTab)

        On Error Resume Next
        Exit Sub

Err_Handler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc, 0, genmTraceLineColor.lcAlert)
        End If
        Resume Next

    End Sub 'RefindHwndIEServer_EventHandler(ByVal hwndIEFrameTab As IntPtr)

    ''' <summary>
    ''' Bound to the tables child through WithEvents and Handles, so the link follows whatever
    ''' object mobjTables holds and ends when Dispose sets it to Nothing. The message, title, error
    ''' number and flags pass through unchanged.
    ''' </summary>
    Private Sub mobjTables_FTError(ByVal strMsg As String, _
                                   ByVal strMsgTitle As String, _
                                   ByVal intErrNum As Integer, _
                                   ByVal intFlags As Integer) _
                                   Handles mobjTables.FTError

        On Error GoTo Err_Handler

        ' Errors thrown by this class's own FTError subscribers land in Err_Handler and are only
        ' traced.
        RaiseEvent FTError(strMsg, _
                           strMsgTitle, _
                           intErrNum, _
                           intFlags)

        On Error Resume Next
        Exit Sub

Err_Handler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso
           mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDesc, 0, genmTraceLineColor.lcAlert)
        End If
        Resume Next

    End Sub ' mobjTables_FTError

#End Region

#End Region

End Class ' CHTMLDoc
