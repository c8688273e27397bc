' Wraps one Internet Explorer window or embedded SHDocVw WebBrowser control for an automation run.
' It holds that window's SHDocVw objects, window handles and run objects, and keeps a CHTMLDocs
' collection of the main document and frame documents in step with them, since most setters
' forward their value to that collection. Browser events arrive through
' mobjWebBrowserEventHandler, whose eight events InitializeWebBrowserEventHandlers wires to the
' private Handle methods. Those handlers update RunSettings.BrowserStatus, mblnLoadingTopDoc, the
' local status value and the document collection. Errors are traced through mobjDiagnostics, and
' the method goes on at the next statement. Dispose unhooks the handlers and drops every
' reference.
Imports System.Reflection
Imports GalvoTra

''' <summary>
''' ComClass makes Visual Basic generate a COM class, a COM interface for the public members and an
''' event interface for the public events, so COM clients see the same properties, methods and
''' events that .NET callers use.
''' </summary>
<ComClass()> _
Public Class CBrowser
    Implements IDisposable

    ''' <summary>
    ''' Raised only from mobjHTMLDocs_FTError, which passes the message, title, error number and
    ''' flags from the collection's own FTError unchanged, so a subscriber here receives errors that
    ''' come from the document collection.
    ''' </summary>
    Public Event FTError As FTErrorEventHandler
    Public Event WinLog(ByVal strMsg As String, ByVal intAPIRetCode As Integer, ByVal strCallerName As String)
    Public Event WinLogSimpleEntry(ByVal strMsg As String, ByVal intNumOfBlankLines As Integer)

    ''' <summary>
    ''' Raised only from mobjHTMLDocs_RefindHwndIEServer with the frame tab handle it received. This
    ''' class does not look up a new Internet Explorer_Server handle itself; a subscriber is
    ''' expected to find it and assign HwndIEServer.
    ''' </summary>
    Public Event RefindHwndIEServer As RefindHwndIEServerHandler

    ''' <summary>
    ''' GetTable raises this to ask a subscriber for the CHTMLDoc that holds an element. The second
    ''' argument is ByRef and starts as Nothing, so if there is no subscriber, or the subscriber
    ''' leaves it unset, GetTable finds no parent document and returns no table.
    ''' </summary>
    Public Event FindElementsParentDoc(ByRef objElem As mshtml.IHTMLElement, ByRef objReturnedParentDoc As CHTMLDoc)

    'FTBrowser.dll classes

    Private WithEvents mobjHTMLDocs As CHTMLDocs

    ''' <summary>
    ''' InternetExplorer object for the window. It is set only through IEControl, which stores
    ''' Nothing as well, and in this class it is used only for trace lines and is released in
    ''' Dispose.
    ''' </summary>
    Private mobjIE As SHDocVw.InternetExplorer

    ''' <summary>
    ''' Main WebBrowser reference. Its Document is the yardstick for the top document in
    ''' BeforeNavigate2 and DocumentComplete, and RefreshDocuments reads the documents from it. The
    ''' WebBrowser setter never replaces it with Nothing, so once set it keeps a value until
    ''' Dispose.
    ''' </summary>
    Private mobjWebBrowser As SHDocVw.WebBrowser
    ''' <summary>
    ''' WebBrowser_V1 view of the window. Unlike mobjWebBrowser it is stored exactly as given,
    ''' including Nothing, and apart from trace lines and Dispose nothing here reads it.
    ''' </summary>
    Private mobjWebBrowserV1 As SHDocVw.WebBrowser_V1

    ''' <summary>
    ''' Helper whose GetSHDocVwBrowserFromHandle maps an Internet Explorer_Server handle to SHDocVw
    ''' objects and a document. SetIEControlFromEmbeddedBrowserHandle and
    ''' RefreshDocCollection_NonIEWindow call it without a Nothing check, so FTBrowserIE must be
    ''' assigned first.
    ''' </summary>
    Private mobjFTBrowserIE As CInternetExplorer
    ''' <summary>
    ''' Created in the constructor. It reads window class names for trace lines and receives the
    ''' diagnostics object from the Diagnostics setter. Dispose sets it to Nothing, so the
    ''' Diagnostics setter cannot be used after Dispose without raising an error.
    ''' </summary>
    Private mobjFTWin32 As FTWin32.CWin32Helper
    ''' <summary>
    ''' Run settings object whose BrowserStatus the event handlers set to Loading and Ready. The
    ''' handlers use it without a Nothing check, so RunSettings must be set before events for a
    ''' supported browser type arrive.
    ''' </summary>
    Private mobjRunSettings As JalriRel.CRunSettings

    ''' <summary>
    ''' Stored here and handed on to mobjHTMLDocs by the TargetHelper setter; this class makes no
    ''' calls on it.
    ''' </summary>
    Private mobjTargetHelper As FTWin32.CTarget_Helper

    ''' <summary>
    ''' Stored here and handed on to mobjHTMLDocs by the FTSendInput setter; this class sends no
    ''' input itself.
    ''' </summary>
    Private mobjFTSendInput As FTSendInput.CSendInput

    ' Browser Run properties

    Private mstrKey As String
    ''' <summary>
    ''' Starts at -1 in the constructor and keeps that value until the Cookie setter runs. The
    ''' setter copies each value to the event handler object, and every handler prints it in its
    ''' trace lines so that output from several browsers can be told apart.
    ''' </summary>
    Private mintCookie As Integer
    ''' <summary>
    ''' Handle of the Internet Explorer_Server window. RefreshDocCollection_NonIEWindow reads the
    ''' main document from it, and both refresh methods and the setter push it into mobjHTMLDocs.
    ''' </summary>
    Private mhwndIEServer As IntPtr

    ''' <summary>
    ''' Handle of the main frame window. It is stored here for the trace lines and forwarded to
    ''' mobjHTMLDocs both by the setter and by each refresh.
    ''' </summary>
    Private mhwndMainIEFrame As System.IntPtr

    ''' <summary>
    ''' Handle of the frame tab window that holds this browser. It is forwarded to mobjHTMLDocs in
    ''' the same way as the other handles.
    ''' </summary>
    Private mhwndIEFrameTab As System.IntPtr

    ''' <summary>
    ''' Stored and copied only; nothing in this class derives it or checks it against the tab
    ''' handle.
    ''' </summary>
    Private mintIETabIndex As Integer

    ''' <summary>
    ''' Handle of the top-level parent window. It is forwarded to mobjHTMLDocs by the setter and by
    ''' both refresh methods.
    ''' </summary>
    Private mhwndTopParentWindow As System.IntPtr

    ''' <summary>
    ''' True from a BeforeNavigate2 on the top document until DocumentComplete reports that same
    ''' document. While it is True, frames that complete are added to the collection but do not
    ''' count as a new main document.
    ''' </summary>
    Private mblnLoadingTopDoc As Boolean
    ''' <summary>
    ''' Set by HandleDownloadBegin and cleared by HandleDownloadComplete, both only for a supported
    ''' browser type.
    ''' </summary>
    Private mblnDownloadBegin As Boolean
    ''' <summary>
    ''' Flag exposed through MarkedForRemoval and copied by no method here; this class never reads
    ''' it.
    ''' </summary>
    Private mblnMarkedForRemoval As Boolean

    ''' <summary>
    ''' UNDEFINED until BrowserType is set. While it is UNDEFINED or OTHER_SHDOCVW_CONTROL, every
    ''' event handler skips its work, so the type has to be set before navigation events can update
    ''' anything.
    ''' </summary>
    Private mvenmBrowserType As GalvoTra.genmBrowserType

    ' New Browser Event tracking properties
    '
    ' NOTE: When choosing default values to initialize these local HTML Doc Event Type Logic Flags
    '       it is important to keep in mind why the flag is needed in the logic. The flag is cleared
    '       AFTER the specific Browser Event has been successfully handled, and so it is cleared so as
    '       to detect if and when the specific Browser Event gets asynchronously raised in the future.
    '
    '       If we want to KNOW whether the Browser Event has occurred at the very beginning of the Run,
    '       then we should set the Local Flag to FALSE. This enables us to test the state of the Flag
    '       at the very beginning of the Run to get a bead on whether or not we can safely synchronize
    '       against this Browser Event and have some assurance that it will ever happen during the Run.
    '
    '       On the other hand if we want to KNOW at the very beginning of the Run whether the specific
    '       Browser Event has occurred, then we should initialize the Local Flag to TRUE. This enables
    '       us to again test the Flag at the start of a Run to validate that the Browser is still in a
    '       sane state and that at least the Browser Event has happened at least once in the past.

    Private mblnHandleOnClick As Boolean
    ''' <summary>
    ''' Like mblnHandleOnClick above, each of these flags mirrors one HTML event type.
    ''' HandleHTMLDocEvent is the only way to read or write them, and it forwards every write to
    ''' mobjHTMLDocs, so the copy here and the collection's copy stay equal.
    ''' </summary>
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
    ''' Status of the current navigation. It starts at Handled, and every handler tests for Handled
    ''' before changing it, so it moves only after a caller sets Idle through LocalBrowserStatus.
    ''' From Idle, any event other than the final ones gives DetectedOtherEvent. The last
    ''' ProgressChange and DocumentComplete then lead to Handled in either order, through
    ''' FinalProgressChange or DocumentComplete.
    ''' </summary>
    Private mvenmLocalBrowserStatus As GalvoTra.genmLocalBrowserStatus

    ' Constructor
    Public Sub New()

        ' Builds the owned objects before any setter can forward to them: the document collection,
        ' the Win32 helper, and a new event handler object that is also given to mobjHTMLDocs, so
        ' both share one handler object. It then resets the key, cookie, flags, type and status to
        ' known starting values.
        Try
            ' Tracing happens only if mobjDiagnostics already holds an object when the constructor
            ' runs; the Diagnostics setter cannot have run yet for this instance.
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)

                End If

            End If

            Me.mobjHTMLDocs = New FTBrowser.CHTMLDocs
            Me.mobjFTWin32 = New FTWin32.CWin32Helper
            ' Each CBrowser makes its own handler object here. The Cookie, WebBrowser and
            ' Diagnostics setters configure it later, InitializeWebBrowserEventHandlers subscribes
            ' to it, and Dispose disposes it.
            mobjWebBrowserEventHandler = New QuataTia.CWebBrowserEventHandler
            Me.mobjHTMLDocs.WebBrowserEventHandler = mobjWebBrowserEventHandler

            Me.mstrKey = ""
            Me.mintCookie = -1

            Me.mblnLoadingTopDoc = False
            Me.mblnDownloadBegin = False
            Me.mblnMarkedForRemoval = False

            Me.mvenmBrowserType = GalvoTra.genmBrowserType.UNDEFINED

            Me.mintIETabIndex = 0

            ' Starting at Handled means browser events that arrive before a caller sets Idle leave
            ' the status alone.
            Me.mvenmLocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.Handled

            Me.mblnHandleOnClick = False
            Me.mblnHandleOnFocusIn = False
            Me.mblnHandleOnFocusOut = False
            Me.mblnHandleOnKeyDown = False
            Me.mblnHandleOnKeyPress = False
            Me.mblnHandleOnKeyUp = False
            Me.mblnHandleOnMouseDown = False
            Me.mblnHandleOnMouseMove = False
            Me.mblnHandleOnMouseOver = False
            Me.mblnHandleOnMouseUp = False

        Catch ex As Exception
            ' A failure during construction is only traced, never rethrown, so the object is
            ' returned with whatever fields were set before the failing statement.
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = [" & ex.ToString & "]")

                End If

            End If

        Finally
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)

                End If

            End If

        End Try

    End Sub

    Public Property Cookie() As Integer
        Get
            Return Me.mintCookie

        End Get
        Set(value As Integer)
            ' The same value goes to the event handler object, so both report the same cookie.
            Me.mintCookie = value
            mobjWebBrowserEventHandler.Cookie = value

        End Set
    End Property
    Public Property MarkedForRemoval() As Boolean
        Get
            Return Me.mblnMarkedForRemoval

        End Get
        Set(value As Boolean)
            Me.mblnMarkedForRemoval = value

        End Set
    End Property
    Public Property BrowserType() As GalvoTra.genmBrowserType
        Get
            Return Me.mvenmBrowserType

        End Get
        Set(value As GalvoTra.genmBrowserType)
            Me.mvenmBrowserType = value
            ' Also pushed into mobjHTMLDocs. Both refresh methods push the stored type again just
            ' before refreshing, so the collection uses the current type even if it was changed
            ' elsewhere in the meantime.
            Me.mobjHTMLDocs.BrowserType = value

        End Set
    End Property
    Public Property Key() As String
        Get
            Return Me.mstrKey

        End Get
        Set(value As String)
            Me.mstrKey = value
            ' Key is the only forwarding setter that checks mobjHTMLDocs for Nothing, so it can
            ' still be assigned after Dispose has cleared the collection. RefreshDocuments also
            ' passes the key on again before each refresh.
            If Me.mobjHTMLDocs IsNot Nothing Then
                Me.mobjHTMLDocs.ParentBrowserKey = Me.mstrKey

            End If

        End Set
    End Property
    ''' <summary>
    ''' Indexed property over the ten event flags. For an event type outside the ten listed cases,
    ''' Get returns False and Set changes no local flag.
    ''' </summary>
    Public Property HandleHTMLDocEvent(ByVal venmHTMLEventType As GalvoTra.genmHTMLEventType) As Boolean
        Get
            Dim blnRetVal As Boolean

            Select Case venmHTMLEventType
                Case genmHTMLEventType.Click
                    blnRetVal = Me.mblnHandleOnClick
                Case genmHTMLEventType.FocusIn
                    blnRetVal = Me.mblnHandleOnFocusIn
                Case genmHTMLEventType.FocusOut
                    blnRetVal = Me.mblnHandleOnFocusOut
                Case genmHTMLEventType.KeyDown
                    blnRetVal = Me.mblnHandleOnKeyDown
                Case genmHTMLEventType.KeyPress
                    blnRetVal = Me.mblnHandleOnKeyPress
                Case genmHTMLEventType.KeyUp
                    blnRetVal = Me.mblnHandleOnKeyUp
                Case genmHTMLEventType.MouseDown
                    blnRetVal = Me.mblnHandleOnMouseDown
                Case genmHTMLEventType.MouseMove
                    blnRetVal = Me.mblnHandleOnMouseMove
                Case genmHTMLEventType.MouseOver
                    blnRetVal = Me.mblnHandleOnMouseOver
                Case genmHTMLEventType.MouseUp
                    blnRetVal = Me.mblnHandleOnMouseUp
                Case Else
                    blnRetVal = False
            End Select

            Return blnRetVal

        End Get
        Set(value As Boolean)
            Select Case venmHTMLEventType
                Case genmHTMLEventType.Click
                    Me.mblnHandleOnClick = value
                Case genmHTMLEventType.FocusIn
                    Me.mblnHandleOnFocusIn = value
                Case genmHTMLEventType.FocusOut
                    Me.mblnHandleOnFocusOut = value
                Case genmHTMLEventType.KeyDown
                    Me.mblnHandleOnKeyDown = value
                Case genmHTMLEventType.KeyPress
                    Me.mblnHandleOnKeyPress = value
                Case genmHTMLEventType.KeyUp
                    Me.mblnHandleOnKeyUp = value
                Case genmHTMLEventType.MouseDown
                    Me.mblnHandleOnMouseDown = value
                Case genmHTMLEventType.MouseMove
                    Me.mblnHandleOnMouseMove = value
                Case genmHTMLEventType.MouseOver
                    Me.mblnHandleOnMouseOver = value
                Case genmHTMLEventType.MouseUp
                    Me.mblnHandleOnMouseUp = value
            End Select

            ' Runs for every event type, so mobjHTMLDocs receives each write even when no local
            ' flag matched.
            Me.mobjHTMLDocs.HandleHTMLDocEvent(venmHTMLEventType) = value

        End Set
    End Property
    ''' <summary>
    ''' No local field backs this property. Get and Set go straight to mobjHTMLDocs, so the value is
    ''' whatever the collection holds, including the document stored by DocumentComplete or either
    ''' refresh method.
    ''' </summary>
    Public Property MainHTMLDoc() As mshtml.HTMLDocument
        Get
            Return Me.mobjHTMLDocs.MainHTMLDoc

        End Get
        Set(value As mshtml.HTMLDocument)
            Me.mobjHTMLDocs.MainHTMLDoc = value

        End Set
    End Property
    ''' <summary>
    ''' Kept locally for trace lines and for the refresh methods, and also pushed into mobjHTMLDocs
    ''' at once, so both copies agree after each assignment.
    ''' </summary>
    Public Property HwndIEServer() As System.IntPtr
        Get
            Return Me.mhwndIEServer

        End Get
        Set(value As System.IntPtr)
            Me.mhwndIEServer = value
            Me.mobjHTMLDocs.HwndIEServer = value

        End Set
    End Property

    Public Property HwndMainIEFrame() As System.IntPtr
        Get
            Return Me.mhwndMainIEFrame

        End Get
        Set(value As System.IntPtr)
            ' Fix for BUG# 120 (22 FEB 2012)
            Me.mhwndMainIEFrame = value
            ' The frame handle goes to mobjHTMLDocs at the same moment it is stored here.
            Me.mobjHTMLDocs.HwndMainIEFrame = value

        End Set
    End Property

    Public Property HwndIEFrameTab() As System.IntPtr
        Get
            ' Fix for BUG# 120 (22 FEB 2012)
            Return Me.mhwndIEFrameTab

        End Get
        Set(value As System.IntPtr)
            ' Fix for BUG# 120 (22 FEB 2012)
            Me.mhwndIEFrameTab = value
            ' Forwarded the same way as the other window handles; RefreshDocuments and
            ' RefreshDocuments_IEWindow push the stored value again before refreshing.
            Me.mobjHTMLDocs.HwndIEFrameTab = value

        End Set
    End Property
    ''' <summary>
    ''' Unlike the window handles, the tab index is not forwarded to mobjHTMLDocs; it is only
    ''' stored, returned and copied.
    ''' </summary>
    Public Property IETabIndex() As Integer
        Get
            Return Me.mintIETabIndex

        End Get
        Set(value As Integer)
            Me.mintIETabIndex = value

        End Set
    End Property
    Public Property HwndTopParentWindow() As System.IntPtr
        Get
            Return Me.mhwndTopParentWindow

        End Get
        Set(value As System.IntPtr)
            Me.mhwndTopParentWindow = value
            ' Forwarded to mobjHTMLDocs as well; the refresh methods also pass it on again.
            Me.mobjHTMLDocs.HwndTopParentWindow = value

        End Set
    End Property
    ''' <summary>
    ''' Assigning Nothing is ignored, so the stored WebBrowser survives. Any other value replaces
    ''' it, is passed to the event handler object, and causes all eight handlers to be removed,
    ''' added again and registered again.
    ''' </summary>
    Public Property WebBrowser() As SHDocVw.WebBrowser
        Get
            Return Me.mobjWebBrowser

        End Get
        Set(value As SHDocVw.WebBrowser)

            ' Fix for BUG# 172 (20 NOV 2011)

            On Error GoTo ErrorHandler

            ' This branch is taken, for example, when Copy reads a source with no WebBrowser or
            ' when SetIEControlFromEmbeddedBrowserHandle gets no WebBrowser from its lookup; in
            ' both cases the existing reference and its handlers remain.
            If value Is Nothing Then
                ' Preserve the stored Browser Window ShDocVw.WebBrowser object reference!

            Else
                Me.mobjWebBrowser = value

                ' The handler object receives the new browser before
                ' InitializeWebBrowserEventHandlers calls AddEventHandler for each event type, so
                ' those registrations run after the handler already holds this browser.
                mobjWebBrowserEventHandler.WebBrowser = Me.mobjWebBrowser

                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "STORE reference to WebBrowser control -> mobjWebBrowser.hWnd=" & Hex(Me.mobjWebBrowser.HWND))

                    End If

                End If

                ' Runs on every non-Nothing assignment. The RemoveHandler step inside it keeps
                ' repeated assignments from subscribing any handler twice.
                Me.InitializeWebBrowserEventHandlers()

            End If

            ' From here on, errors during the return are ignored rather than sent to ErrorHandler.
            On Error Resume Next

            Return

' Error path shared in shape by most methods here: the error number and text are traced when
' tracing is on, then Resume Next continues with the statement after the one that failed, so a
' failing step is skipped and the member goes on.
ErrorHandler:
            Dim erroffset As Integer = Err.Number
            Dim errmsg As String = Err.Description
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), erroffset, errmsg)

                End If

            End If

            Resume Next

        End Set
    End Property

    ''' <summary>
    ''' Unlike WebBrowser, this setter stores Nothing too, so assigning Nothing clears the
    ''' reference.
    ''' </summary>
    Public Property WebBrowserV1() As SHDocVw.WebBrowser_V1
        Get
            Return Me.mobjWebBrowserV1

        End Get
        Set(value As SHDocVw.WebBrowser_V1)
            Try
                ' Always Re-Register the Browser Window ShDocVw.WebBrowser_V1 object reference
                '
                '   Exactly like the registration process for the mobjIE (InternetExplorer) object!

                Me.mobjWebBrowserV1 = value

                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        If value Is Nothing Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "STORE reference to WebBrowserV1 control -> Set mobjWebBrowserV1 = Nothing")
                        Else
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "STORE reference to WebBrowserV1 control -> mobjWebBrowserV1 Is NOT Nothing")
                        End If

                    End If

                End If

            Catch ex As Exception
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = [" & ex.ToString & "]")

                    End If

                End If

            End Try

        End Set
    End Property

    ''' <summary>
    ''' Stores the value exactly as given, including Nothing. The trace line for a non-Nothing value
    ''' also reads its HWND and asks mobjFTWin32 for that window's class name.
    ''' </summary>
    Public Property IEControl() As SHDocVw.InternetExplorer
        Get
            Return Me.mobjIE

        End Get
        Set(value As SHDocVw.InternetExplorer)
            Try

                ' Preserve the stored Browser Window ShDocVw.InternetExplorer object reference!

                Me.mobjIE = value

                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        If value Is Nothing Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "STORE reference to IE control > Set mobjIE = Nothing")
                        Else
                            ' An error in this trace line lands in the Catch block after the field
                            ' has already been stored, so a failed trace never undoes the
                            ' assignment.
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "STORE reference to IE control -> Set mobjIE = objIE -> objIE.hWnd=" & Hex(value.HWND) & " -> ClassName='" & Me.mobjFTWin32.GetWndClassName(New IntPtr(value.HWND)) & "'")
                        End If

                    End If

                End If

            Catch ex As Exception
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = [" & ex.ToString & "]")

                    End If

                End If

            End Try

        End Set
    End Property

    ''' <summary>
    ''' Plain reference to the helper that resolves window handles to SHDocVw objects; it is not
    ''' forwarded anywhere.
    ''' </summary>
    Public Property FTBrowserIE() As CInternetExplorer
        Get
            Return Me.mobjFTBrowserIE

        End Get
        Set(value As CInternetExplorer)
            Me.mobjFTBrowserIE = value

        End Set
    End Property

    Public Property TargetHelper() As FTWin32.CTarget_Helper
        Get
            Return Me.mobjTargetHelper

        End Get
        Set(value As FTWin32.CTarget_Helper)
            Me.mobjTargetHelper = value
            ' Forwarded so the document collection uses the same helper object as this browser.
            Me.mobjHTMLDocs.TargetHelper = value

        End Set
    End Property

    Public Property FTSendInput() As FTSendInput.CSendInput
        Get
            Return Me.mobjFTSendInput

        End Get
        Set(value As FTSendInput.CSendInput)
            Me.mobjFTSendInput = value
            ' Forwarded so the document collection uses the same input object as this browser.
            Me.mobjHTMLDocs.FTSendInput = value

        End Set
    End Property

    ''' <summary>
    ''' Callers set Idle here to start tracking a navigation; after that, the event handlers move
    ''' the value towards Handled as events arrive.
    ''' </summary>
    Public Property LocalBrowserStatus() As GalvoTra.genmLocalBrowserStatus
        Get
            Return Me.mvenmLocalBrowserStatus

        End Get
        Set(value As GalvoTra.genmLocalBrowserStatus)
            Me.mvenmLocalBrowserStatus = value

        End Set
    End Property

    Public Property RunSettings() As JalriRel.CRunSettings
        Get
            Return Me.mobjRunSettings

        End Get
        Set(value As JalriRel.CRunSettings)
            Me.mobjRunSettings = value
            ' Forwarded to mobjHTMLDocs. The handlers here write BrowserStatus on the same object,
            ' so both sides see the same status.
            Me.mobjHTMLDocs.RunSettings = value

        End Set
    End Property
    ''' <summary>
    ''' The getter returns mobjDiagnostics, which every method here checks before tracing. The
    ''' setter gives the same object to mobjFTWin32, the event handler object and mobjHTMLDocs, so
    ''' one assignment sets the diagnostics object for all of them.
    ''' </summary>
    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Return mobjDiagnostics

        End Get
        Set(value As EvlaRo.CDiag)
            mobjDiagnostics = value
            Me.mobjFTWin32.Diagnostics = mobjDiagnostics

            mobjWebBrowserEventHandler.Diagnostics = value
            Me.mobjHTMLDocs.Diagnostics = value

        End Set
    End Property
    Public Property TargetBrowserHelper() As CyleNo.CTargetBrowserHelper
        Get
            ' GetTable and the trace lines in the handlers call this helper without a Nothing
            ' check, for frame names and table-cell lookups.
            Return mobjTargetBrowserHelper

        End Get
        Set(value As CyleNo.CTargetBrowserHelper)
            mobjTargetBrowserHelper = value
            ' Forwarded so the collection and this browser share one helper.
            Me.mobjHTMLDocs.TargetBrowserHelper = value

        End Set
    End Property

    Public Property SessionSettings() As JalriRel.CSessionSettings
        Get
            Return mobjSessionSettings

        End Get
        Set(value As JalriRel.CSessionSettings)
            mobjSessionSettings = value
            ' Stored and forwarded to mobjHTMLDocs; nothing else in this class reads it.
            Me.mobjHTMLDocs.SessionSettings = value

        End Set
    End Property
    ''' <summary>
    ''' Returns the collection object itself, so changes a caller makes to it change this browser's
    ''' documents.
    ''' </summary>
    Public ReadOnly Property HTMLDocs() As CHTMLDocs
        Get
            Return Me.mobjHTMLDocs

        End Get
    End Property

    ' Cleanup
    Protected Overridable Sub Dispose(ByVal blnDisposing As Boolean)

        ' The guarded body runs once. mblnDisposedValue is set even when the block is skipped, and
        ' errors in any step are traced and skipped with Resume Next, so the references after a
        ' failing step are still released.
        On Error GoTo ErrorHandler

        ' The diagnostics lines distinguish a call from the public Dispose (True) from a call with
        ' False; the cleanup below is the same either way.
        If Not Me.mblnDisposedValue Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
                    If blnDisposing Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "blnDisposing = True -> Explicitly called programmatically")
                    Else
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "blnDisposing = False -> Called by Garbage Collection via Finalize() method")
                    End If

                End If

            End If

            If mobjWebBrowserEventHandler IsNot Nothing Then
                ' The handler object is disposed first, then this object's delegates are removed.
                ' RemoveWebBrowserEventHandlers must mirror the AddHandler list in
                ' InitializeWebBrowserEventHandlers. Otherwise the handler object keeps references
                ' to this CBrowser's methods and its handler count does not drop.
                mobjWebBrowserEventHandler.Dispose()

                ' Fix for BUG: 0000258: Defect: Diagnostic WebBrowser Event Handler Count must be 1 at the end of a Run (DATE: 13 FEB 2012)
                Call RemoveWebBrowserEventHandlers()

                ' Cleared after the RemoveHandler calls, because RemoveWebBrowserEventHandlers
                ' reads this variable to reach the events.
                mobjWebBrowserEventHandler = Nothing
            End If

            Me.mobjWebBrowser = Nothing
            Me.mobjWebBrowserV1 = Nothing

            Me.mobjIE = Nothing     ' Useful to close zombie Browser windows

            ' The collection is disposed while the reference is still valid, and only then set to
            ' Nothing a few lines below. Because mobjHTMLDocs is declared WithEvents, setting it
            ' to Nothing also removes the FTError and RefindHwndIEServer handlers.
            Me.mobjHTMLDocs.Dispose()
            mobjFTBrowserIE = Nothing

            ' After this line, the Diagnostics setter and the IEControl trace line, which both use
            ' mobjFTWin32, no longer have a helper to call.
            Me.mobjFTWin32 = Nothing
            Me.mobjHTMLDocs = Nothing

            ' Free up all the other globally "Dimed" Class variables that set at the top
            ' of the module so they would not have to be passed via the arg list of every
            ' procedure

            mobjSessionSettings = Nothing
            Me.mobjRunSettings = Nothing

            Me.mobjTargetHelper = Nothing

            Me.mobjFTSendInput = Nothing

            mobjTargetBrowserHelper = Nothing

            ' The exit trace is written before mobjDiagnostics is cleared below; after that, no
            ' later error in this object is traced.
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)

                End If

            End If

            ' All trace checks in this class read this same variable, so clearing it turns off
            ' tracing for every member of this object.
            mobjDiagnostics = Nothing

        End If

        ' Set outside the If block, so a second Dispose call skips the whole cleanup.
        Me.mblnDisposedValue = True

        On Error Resume Next

        Return

ErrorHandler:
        Dim erroffset As Integer = Err.Number
        Dim errmsg As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), erroffset, errmsg)

            End If

        End If

        Resume Next

    End Sub

#Region " IDisposable Support "
    ' Do not change this code. Put cleanup code in Dispose(ByVal blnDisposing As Boolean)

    ' IDisposable

    Private mblnDisposedValue As Boolean   ' To detect redundant calls

    ''' <summary>
    ''' Runs the cleanup with True, then tells the garbage collector not to call a finalizer for
    ''' this object.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code. Put cleanup code in Dispose(ByVal blnDisposing As Boolean)

        Me.Dispose(True)
        GC.SuppressFinalize(Me)

    End Sub

#End Region

    ''' <summary>
    ''' Linear search of mobjHTMLDocs that compares COM references with Is. A document counts only
    ''' if it is the very object a CHTMLDoc wraps; another document with the same URL does not
    ''' match. An empty collection returns False.
    ''' </summary>
    Public Function ContainsDoc(ByRef objTargetDoc As mshtml.HTMLDocument) As Boolean

        Dim objHTMLDoc As FTBrowser.CHTMLDoc

        On Error GoTo ErrorHandler

        ' Defaults to False, so a search that finds nothing, or an error before the loop starts,
        ' returns False.
        ContainsDoc = False

        For Each objHTMLDoc In Me.mobjHTMLDocs
            If objTargetDoc Is objHTMLDoc.HTMLDoc Then
                ContainsDoc = True
                Exit For
            End If

        Next

        On Error Resume Next

        Exit Function

ErrorHandler:
        Dim erroffset As Integer = Err.Number
        Dim errmsg As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), erroffset, errmsg)

            End If

        End If

        Resume Next

    End Function

    ''' <summary>
    ''' Copies another CBrowser's settings into this one through the public setters, so each value
    ''' is forwarded to mobjHTMLDocs or the event handler object just as a direct assignment would
    ''' be. A Nothing source is traced and nothing changes. Cookie, HwndIEServer and
    ''' MarkedForRemoval are not among the copied values.
    ''' </summary>
    Public Sub Copy(ByRef objSource As CBrowser)

        On Error GoTo ErrorHandler

        If objSource Is Nothing Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Incoming objSource (FTBrowser.CBrowser) is NOTHING -> Exit Funct")

                End If

            End If

            Exit Sub

        End If

        ' Diagnostics is copied first, so the WebBrowser setter below can already trace, and
        ' mobjHTMLDocs receives the diagnostics object before the other forwarded values.
        Me.Diagnostics = objSource.Diagnostics
        Me.LocalBrowserStatus = objSource.LocalBrowserStatus

        Me.RunSettings = objSource.RunSettings
        ' A source with no WebBrowser leaves this object's browser and handlers unchanged, because
        ' that setter ignores Nothing. A non-Nothing source browser re-subscribes and re-registers
        ' all eight handlers here.
        Me.WebBrowser = objSource.WebBrowser
        Me.BrowserType = objSource.BrowserType
        Me.SessionSettings = objSource.SessionSettings

        Me.FTSendInput = objSource.FTSendInput

        Me.TargetBrowserHelper = objSource.TargetBrowserHelper
        Me.TargetHelper = objSource.TargetHelper

        ' The ten event flags are copied one by one through the indexed property, so each write
        ' also reaches mobjHTMLDocs.
        Me.HandleHTMLDocEvent(genmHTMLEventType.Click) = objSource.HandleHTMLDocEvent(genmHTMLEventType.Click)
        Me.HandleHTMLDocEvent(genmHTMLEventType.FocusIn) = objSource.HandleHTMLDocEvent(genmHTMLEventType.FocusIn)
        Me.HandleHTMLDocEvent(genmHTMLEventType.FocusOut) = objSource.HandleHTMLDocEvent(genmHTMLEventType.FocusOut)
        Me.HandleHTMLDocEvent(genmHTMLEventType.KeyDown) = objSource.HandleHTMLDocEvent(genmHTMLEventType.KeyDown)
        Me.HandleHTMLDocEvent(genmHTMLEventType.KeyPress) = objSource.HandleHTMLDocEvent(genmHTMLEventType.KeyPress)
        Me.HandleHTMLDocEvent(genmHTMLEventType.KeyUp) = objSource.HandleHTMLDocEvent(genmHTMLEventType.KeyUp)
        Me.HandleHTMLDocEvent(genmHTMLEventType.MouseDown) = objSource.HandleHTMLDocEvent(genmHTMLEventType.MouseDown)
        Me.HandleHTMLDocEvent(genmHTMLEventType.MouseMove) = objSource.HandleHTMLDocEvent(genmHTMLEventType.MouseMove)
        Me.HandleHTMLDocEvent(genmHTMLEventType.MouseOver) = objSource.HandleHTMLDocEvent(genmHTMLEventType.MouseOver)
        Me.HandleHTMLDocEvent(genmHTMLEventType.MouseUp) = objSource.HandleHTMLDocEvent(genmHTMLEventType.MouseUp)

        Me.FTBrowserIE = objSource.FTBrowserIE

        ' Unlike WebBrowser, these two setters accept Nothing, so a source without them clears
        ' them here.
        Me.WebBrowserV1 = objSource.WebBrowserV1
        Me.IEControl = objSource.IEControl

        Me.HwndTopParentWindow = objSource.HwndTopParentWindow

        Me.HwndMainIEFrame = objSource.HwndMainIEFrame

        Me.HwndIEFrameTab = objSource.HwndIEFrameTab
        Me.IETabIndex = objSource.IETabIndex

        Me.Key = objSource.Key
        ' Read from the source's collection and written into this object's collection, because
        ' MainHTMLDoc has no field in either object.
        Me.MainHTMLDoc = objSource.MainHTMLDoc

        On Error Resume Next

        Return

ErrorHandler:
        Dim erroffset As Integer = Err.Number
        Dim errmsg As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), erroffset, errmsg)

            End If

        End If

        Resume Next

    End Sub

    ''' <summary>
    ''' Writes one summary line with the key, cookie and four window handles at intIndentLev, then
    ''' one line for the main document one level deeper. Nothing is written unless tracing is on.
    ''' </summary>
    Public Sub DiagnosticDump_Browser(ByRef objMethodBase As MethodBase, ByVal strIntroDescriptionLine As String, Optional ByVal intIndentLev As Integer = 0, Optional ByVal venmColor As genmTraceLineColor = genmTraceLineColor.BLACK)

        ' Variables:

        Dim strDescription As String
        Dim objHTMLDoc As FTBrowser.CHTMLDoc

        strDescription = ""
        objHTMLDoc = Nothing

        On Error GoTo ErrorHandler

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                ' A numeric key is shown in hex: Key "255" gives CInt 255 and Hex "FF", so the
                ' line reads Key(FF). Any other key is printed as it stands.
                If IsNumeric(Me.mstrKey) Then
                    strDescription = strIntroDescriptionLine & " Key(" & Hex(CInt(Me.mstrKey)) & ") -> Cookie(" & CStr(Me.mintCookie) & ") -> IEServer(" & Hex(Me.mhwndIEServer.ToInt32) & ") -> IEFrameTab(" & Hex(Me.mhwndIEFrameTab.ToInt32) & ") -> MainIEFrame(" & Hex(Me.mhwndMainIEFrame.ToInt32) & ") -> TopParentWindow(" & Hex(Me.mhwndTopParentWindow.ToInt32) & ")"
                Else
                    strDescription = strIntroDescriptionLine & " Key(" & Me.mstrKey & ") -> Cookie(" & CStr(Me.mintCookie) & ") -> IEServer(" & Hex(Me.mhwndIEServer.ToInt32) & ") -> IEFrameTab(" & Hex(Me.mhwndIEFrameTab.ToInt32) & ") -> MainIEFrame(" & Hex(Me.mhwndMainIEFrame.ToInt32) & ") -> TopParentWindow(" & Hex(Me.mhwndTopParentWindow.ToInt32) & ")"
                End If

                mobjDiagnostics.AddTraceItem(objMethodBase, strDescription, intIndentLev)

                ' Three outcomes for the main document: a CHTMLDoc exists and traces itself; no
                ' CHTMLDoc and no main document prints NOTHING; a main document without a CHTMLDoc
                ' is traced through mobjTargetBrowserHelper instead.
                objHTMLDoc = Me.mobjHTMLDocs.GetMainCHTMLDoc

                If objHTMLDoc IsNot Nothing Then
                    objHTMLDoc.AddHTMLDocTraceItem(objMethodBase, "MainHTMLDoc: ", intIndentLev + 1, venmColor)
                Else
                    If Me.mobjHTMLDocs.MainHTMLDoc Is Nothing Then
                        mobjDiagnostics.AddTraceItem(objMethodBase, "MainHTMLDoc: NOTHING", intIndentLev + 1, venmColor)
                    Else
                        mobjTargetBrowserHelper.AddHTMLDocTraceItem(objMethodBase, "CHTMLDoc Collection is empty -> MainHTMLDoc: ", Me.mobjHTMLDocs.MainHTMLDoc, "", intIndentLev + 1, venmColor)
                    End If

                End If

            End If

        End If

        On Error Resume Next

        Return

ErrorHandler:
        Dim erroffset As Integer = Err.Number
        Dim errmsg As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), erroffset, errmsg)

            End If

        End If

        Resume Next

    End Sub

    ''' <summary>
    ''' Turns a ready state into its name followed by its numeric value; READYSTATE_COMPLETE, for
    ''' example, gives "READYSTATE_COMPLETE (4)". A value outside the five named states gives an
    ''' empty string, which the trace lines in the handlers print as it is.
    ''' </summary>
    Public Function GetReadyStateString(ByVal venmReadyState As SHDocVw.tagREADYSTATE) As String

        On Error GoTo ErrorHandler

        GetReadyStateString = ""

        Select Case venmReadyState
            Case SHDocVw.tagREADYSTATE.READYSTATE_UNINITIALIZED
                ' Concatenating the enum member with & writes its underlying number, not its name,
                ' so the name in each result comes only from the literal text.
                GetReadyStateString = "READYSTATE_UNINITIALIZED (" & SHDocVw.tagREADYSTATE.READYSTATE_UNINITIALIZED & ")"

            Case SHDocVw.tagREADYSTATE.READYSTATE_LOADING
                GetReadyStateString = "READYSTATE_LOADING (" & SHDocVw.tagREADYSTATE.READYSTATE_LOADING & ")"

            Case SHDocVw.tagREADYSTATE.READYSTATE_LOADED
                GetReadyStateString = "READYSTATE_LOADED (" & SHDocVw.tagREADYSTATE.READYSTATE_LOADED & ")"

            Case SHDocVw.tagREADYSTATE.READYSTATE_INTERACTIVE
                GetReadyStateString = "READYSTATE_INTERACTIVE (" & SHDocVw.tagREADYSTATE.READYSTATE_INTERACTIVE & ")"

            Case SHDocVw.tagREADYSTATE.READYSTATE_COMPLETE
                GetReadyStateString = "READYSTATE_COMPLETE (" & SHDocVw.tagREADYSTATE.READYSTATE_COMPLETE & ")"

        End Select

        On Error Resume Next

        Exit Function

ErrorHandler:
        Dim erroffset As Integer = Err.Number
        Dim errmsg As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), erroffset, errmsg)

            End If

        End If

        Resume Next

    End Function

    ''' <summary>
    ''' Finds the CHTMLTable for an element that is a table, a table cell, or anything inside a
    ''' cell. The element, or its enclosing cell, is passed to FindElementsParentDoc to get the
    ''' CHTMLDoc that holds it, and that document's Tables collection maps it to a CHTMLTable.
    ''' Returns Nothing for a Nothing element, for one outside any table cell, or when the parent
    ''' document or table is not found.
    ''' </summary>
    Public Function GetTable(ByRef objIHTMLElem As mshtml.IHTMLElement) As FTScriptProject.CHTMLTable

        ' Variables 

        Dim objTable As FTScriptProject.CHTMLTable

        Dim objTableCell As mshtml.IHTMLElement
        Dim objParentDoc As FTBrowser.CHTMLDoc

        objTable = Nothing
        objTableCell = Nothing
        objParentDoc = Nothing

        On Error GoTo ErrorHandler

        ' A Nothing element jumps straight to ExitPoint and returns Nothing.
        If objIHTMLElem Is Nothing Then
            GoTo ExitPoint

        End If

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)

            End If

        End If

        ' Exact comparison with the upper-case names; Or evaluates all three comparisons. A TABLE,
        ' TD or TH element is passed on as it is, so FindTableFromElem receives the table or the
        ' cell directly.
        If objIHTMLElem.tagName = "TABLE" Or objIHTMLElem.tagName = "TD" Or objIHTMLElem.tagName = "TH" Then
            ' Yes the target element has been validated to be a HTML Table or HTML Table Cell TAG

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Target Element IS either a TABLE or a TABLE CELL (TagName='" & objIHTMLElem.tagName & "').")

                End If

            End If

            ' Get a valid reference to the HTML Doc that is the parent of the table object. The parent
            ' HTML Doc could be a MAIN Doc with No Frames or the parent HTML Doc of the Table is a sub
            ' HTML Doc contained inside of a Frame object, etc.

            RaiseEvent FindElementsParentDoc(objIHTMLElem, objParentDoc)
            ' objParentDoc is filled only if a FindElementsParentDoc subscriber sets the ByRef
            ' argument; otherwise it stays Nothing and this path returns no table.
            If objParentDoc IsNot Nothing Then
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        With mobjDiagnostics
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Successfully FOUND the Target Element's PARENT DOCUMENT.")
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objDoc.HTMLDoc.URL = '" & objParentDoc.HTMLDoc.url & "'", 1)
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objDoc.HTMLDoc.nameProp = '" & objParentDoc.HTMLDoc.nameProp & "'", 1)
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objDoc.HTMLDoc.Frames.Name = '" & mobjTargetBrowserHelper.GetFrameName(objParentDoc.HTMLDoc) & "'", 1)
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "CACHED FrameName -> objDoc.HTMLDocFrameName = '" & objParentDoc.HTMLDocFrameName & "'", 1)
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objDoc.HTMLDoc.domain = '" & objParentDoc.HTMLDoc.domain & "'", 1)
                        End With

                    End If

                End If

                ' Get a valid reference to the CHTMLTable object for type specified (objIHTMLElem), update
                ' it with the updated references to the current State of the HTML Table Object and all of
                ' its populated rows and cell references.

                objTable = objParentDoc.Tables.FindTableFromElem(objIHTMLElem)
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        If objTable IsNot Nothing Then
                            ' Reading Table, the row and column totals and PositionIndex happens
                            ' only when tracing is on; the lookup result itself does not depend on
                            ' them.
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Successfully FOUND the Target Element's CHTMLTable -> SourceIndex=" & objTable.Table.sourceIndex & "; Total Rows=" & objTable.GetTotalRows & "; Total Columns=" & CStr(objTable.GetTotalColumns()) & "; Position Index=" & objTable.PositionIndex)
                        Else
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FAILED to find the Target Element's associated CHTMLTable.")
                        End If

                    End If

                End If

            Else
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Could NOT locate the Target Element's PARENT DOCUMENT.")

                    End If

                End If

            End If

        ElseIf mobjTargetBrowserHelper.IsInTableCell(objIHTMLElem) Then
            ' Element is located within a Table Cell Element, so we identify and return the 
            ' HTMLTable object that is the parent of the table cell (passed in via the 
            ' "objElem" element as input to this function)

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Target Element IS INSIDE a TABLE CELL -> Target Element's TagName='" & objIHTMLElem.tagName & "'")

                End If

            End If

            ' FIRST locate the parent Table Cell object

            objTableCell = mobjTargetBrowserHelper.FindParentTableCellElem(objIHTMLElem)
            ' From here on only the cell, not the original element, is passed along: both the
            ' parent document lookup and FindTableFromElem work from the enclosing TD or TH. A
            ' Nothing cell ends the search with no table.
            If objTableCell IsNot Nothing Then
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "SUCCESSFULLY FOUND the Target Element's PARENT TABLE CELL -> SourceIndex=" & objTableCell.sourceIndex & "; TagName='" & objTableCell.tagName & "'")

                    End If

                End If

                ' SECOND identify the HTMLDoc object that physically contains the identified Parent Table Cell
                ' Element. And we need the reference to this HTMLDoc in order to get a valid reference to the
                ' CTable object associated with the HTML Table Element that corresponds to the target
                ' CTableCell object reference

                RaiseEvent FindElementsParentDoc(objTableCell, objParentDoc)
                If objParentDoc IsNot Nothing Then
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            With mobjDiagnostics
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Successfully FOUND the Target Element's PARENT DOCUMENT.")
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objDoc.HTMLDoc.URL = '" & objParentDoc.HTMLDoc.url & "'", 1)
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objDoc.HTMLDoc.nameProp = '" & objParentDoc.HTMLDoc.nameProp & "'", 1)
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objDoc.HTMLDoc.Frames.Name = '" & mobjTargetBrowserHelper.GetFrameName(objParentDoc.HTMLDoc) & "'", 1)
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "CACHED FrameName -> objDoc.HTMLDocFrameName = '" & objParentDoc.HTMLDocFrameName & "'", 1)
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objDoc.HTMLDoc.domain = '" & objParentDoc.HTMLDoc.domain & "'", 1)
                            End With

                        End If

                    End If

                    ' Get a valid reference to the CHTMLTable object that is the parent of the target
                    ' Table Cell element

                    objTable = objParentDoc.Tables.FindTableFromElem(objTableCell)
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            If objTable IsNot Nothing Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Successfully FOUND the Target Element's CHTMLTable -> SourceIndex=" & objTable.Table.sourceIndex & "; Total Rows=" & objTable.GetTotalRows & "; Total Columns=" & CStr(objTable.GetTotalColumns()) & "; Position Index=" & objTable.PositionIndex)
                            Else
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FAILED to find the Target Element's associated CHTMLTable.")
                            End If

                        End If

                    End If

                Else
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Could NOT locate the Table Cell's PARENT DOCUMENT.")

                        End If

                    End If

                End If

            Else
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Could NOT locate the Target Element's PARENT TABLE CELL.")

                    End If

                End If

            End If

        End If

' Single exit for success, failure and the error path. Resume ExitPoint also lands here, so an
' error returns whatever objTable held at that moment, often Nothing.
ExitPoint:
        On Error Resume Next

        objTableCell = Nothing

        ' Both branches return objTable; the only difference is whether the exit is traced.
        If mobjDiagnostics Is Nothing Then
            GetTable = objTable
            Exit Function

        Else
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)

            End If

            GetTable = objTable
            Exit Function

        End If

ErrorHandler:
        Dim erroffset As Integer = Err.Number
        Dim errmsg As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), erroffset, errmsg)

            End If

        End If

        ' Unlike most methods here, an error ends the search and jumps to ExitPoint instead of
        ' going on at the next statement.
        Resume ExitPoint

    End Function

    Friend Sub RefreshDocuments()

        ' Updates the collection of Web Browser Loaded Documents with the latest snapshot 
        ' of the loaded documents at this point in time

        On Error GoTo ErrorHandler

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)

            End If

        End If

        ' Without a WebBrowser there is nothing to read the document from, so the collection is
        ' left unchanged.
        If Me.mobjWebBrowser Is Nothing Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This Browser object's mobjWebBrowser is NOTHING!")

                End If

            End If

        Else
            If Me.mobjWebBrowser.Document IsNot Nothing Then
                ' UCase makes the type name test case-insensitive. Any other document type, such
                ' as a folder view, leaves the collection unchanged.
                If UCase(TypeName(Me.mobjWebBrowser.Document)) = "HTMLDOCUMENT" Or UCase(TypeName(Me.mobjWebBrowser.Document)) = "HTMLDOCUMENTCLASS" Then

                    ' Browser is loaded with an HTMLDocument. 

                    ' However we have to dig deeper to find out if the HTMLDocument that is loaded into the 
                    ' Browser is the current Main HTMLDocumet object or ...

                    ' If there are any active Child Frames/Windows within the Browser Window, then
                    ' the Main HTMLDocument will have "Child Frame" HTMLDocuments also loaded into the Browser

                    ' Rule: When the Parent HTMLDocument (i.e., the Main HTMLDoc object) object is detected, 
                    '   all Child Docs are REFRESHED or UPDATED according to Rules listed as we iterate through
                    '   the Frame Collection.
                    '
                    ' If this section of code is executing, then the primary/parent HTMLDoc object has been detected
                    ' and we also need to update the collection reference to the main HTMLDoc object

                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This Browser object currently contains an HTMLDocument -> TypeName(mobjWebBrowser.Document)='" & TypeName(Me.mobjWebBrowser.Document) & "'. Store ALL Browser's MAIN and Child Frame Docs in Collection.")

                        End If

                    End If

                    ' Every stored value is pushed into mobjHTMLDocs first, so the collection's
                    ' RefreshDocuments works from this browser's current key, main document, type
                    ' and handles rather than values set earlier.
                    With mobjHTMLDocs
                        .Diagnostics = mobjDiagnostics
                        .ParentBrowserKey = mstrKey
                        .MainHTMLDoc = Me.mobjWebBrowser.Document
                        .BrowserType = Me.mvenmBrowserType
                        .HwndIEServer = Me.mhwndIEServer
                        .HwndTopParentWindow = mhwndTopParentWindow

                        .HwndIEFrameTab = Me.mhwndIEFrameTab
                        .HwndMainIEFrame = Me.mhwndMainIEFrame

                        ' The same Document object set as MainHTMLDoc above is the starting point
                        ' of the collection's refresh.
                        .RefreshDocuments(Me.mobjWebBrowser.Document)

                    End With

                Else

                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This Browser object does NOT currently contain an HTMLDocument -> TypeName(mobjWebBrowser.Document)='" & TypeName(Me.mobjWebBrowser.Document) & "'")

                        End If

                    End If

                End If

            End If

        End If

        On Error Resume Next

        If mobjDiagnostics Is Nothing Then
            Exit Sub

        Else
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)

            End If

        End If

        Exit Sub

ErrorHandler:
        Dim erroffset As Integer = Err.Number
        Dim errmsg As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), erroffset, errmsg)

            End If

        End If

        Resume Next

    End Sub

    ''' <summary>
    ''' Gets the main document from the Internet Explorer_Server window handle instead of from
    ''' mobjWebBrowser, then hands it to RefreshDocuments_IEWindow. FTBrowserIE and HwndIEServer
    ''' must be set first; if no document comes back, the collection is left as it was.
    ''' </summary>
    Public Sub RefreshDocCollection_NonIEWindow()

        Dim objMainDoc As mshtml.HTMLDocument

        objMainDoc = Nothing

        On Error GoTo ErrorHandler

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)

            End If

        End If

        ' Retrieve a valid reference to the ShDocVw.WebBrowser Browser Window's reference to the
        ' Main HTMLDocument object assicated with the "Internet Explorer_Server" hwnd (mhwndIEServer)
        '
        ' If the ShDocVw.WebBrowser object returns a "valid" Main HTMLDocument object, then we know
        ' this page has been loaded and is alive. We proceed to obtaining valid reference to all 
        ' HTMLDocuments Loaded and updating/adding to the Collection

        mobjFTBrowserIE.GetSHDocVwBrowserFromHandle(Me.mhwndIEServer, Nothing, Nothing, Nothing, objMainDoc)

        ' Only the fifth output, the document, is used here; the three SHDocVw outputs are passed
        ' as Nothing.
        If objMainDoc Is Nothing Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FAILED to retrieve HTMLDocument from IE Server Window -> mhwndIEServer(" & Hex(Me.mhwndIEServer.ToInt32).ToString & ") -> Do NOT Add the Browser object to the Collection!", 1)

                End If

            End If

        Else
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "SUCCESSFULLY retrieved HTMLDocument from IE Server Window -> mhwndIEServer(" & Hex(Me.mhwndIEServer.ToInt32).ToString & ") -> objHTMLDoc.Title='" & objMainDoc.title & "'", 1)

                End If

            End If

            ' Handle problematic Embedded Pages with multiple documents (loaded in frames 
            ' and/or as isolated windows) that still have one or more pages loading 
            ' without processing Script, etc.

            Me.RefreshDocuments_IEWindow(objMainDoc)

        End If

        On Error Resume Next

        objMainDoc = Nothing

        If mobjDiagnostics Is Nothing Then
            Exit Sub

        Else
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)

            End If

        End If

        Exit Sub

ErrorHandler:
        Dim erroffset As Integer = Err.Number
        Dim errmsg As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), erroffset, errmsg)

            End If

        End If

        Resume Next

    End Sub
    ''' <summary>
    ''' Same refresh as RefreshDocuments, but it starts from a document supplied by the caller, and
    ''' its trace lines use indent level 2. It does not pass ParentBrowserKey on; the Key setter
    ''' already keeps that value in step.
    ''' </summary>
    Friend Sub RefreshDocuments_IEWindow(ByRef objMainDoc As mshtml.HTMLDocument)

        ' Updates the collection of Web Browser Loaded Documents with the latest snapshot 
        ' of the loaded documents at this point in time

        On Error GoTo ErrorHandler

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 2)

            End If

        End If

        ' UCase makes the test case-insensitive. A Nothing document has the TypeName "Nothing" and
        ' is rejected here like any other type that is not an HTML document.
        If UCase(TypeName(objMainDoc)) = "HTMLDOCUMENT" Or UCase(TypeName(objMainDoc)) = "HTMLDOCUMENTCLASS" Then
            ' We are checking to see if the incoming HTMLDocument has loaded into
            ' the embedded Browser window

            ' Browser is loaded with an HTMLDocument. 

            ' However we have to dig deeper to find out if the HTMLDocument that is loaded into the 
            ' Browser is the current Main HTMLDocumet object or ...

            ' If there are any active Child Frames/Windows within the Browser Window, then
            ' the Main HTMLDocument will have "Child Frame" HTMLDocuments also loaded into the Browser

            ' Rule: When the Parent HTMLDocument (i.e., the Main HTMLDoc object) object is detected, 
            '   all Child Docs are REFRESHED or UPDATED according to Rules listed as we iterate through
            '   the Frame Collection.
            '
            ' If this section of code is executing, then the primary/parent HTMLDoc object has been detected
            ' and we also need to update the collection reference to the main HTMLDoc object

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This Browser object currently contains an HTMLDocument -> TypeName(objMainDoc)='" & TypeName(objMainDoc) & "'. Store ALL Browser's MAIN and Child Frame Docs in Collection.", 2)

                End If

            End If

            With mobjHTMLDocs
                .Diagnostics = mobjDiagnostics
                .MainHTMLDoc = objMainDoc
                .BrowserType = Me.mvenmBrowserType
                .HwndIEServer = mhwndIEServer
                .HwndTopParentWindow = mhwndTopParentWindow

                .HwndIEFrameTab = Me.mhwndIEFrameTab
                .HwndMainIEFrame = Me.mhwndMainIEFrame

                .RefreshDocuments(objMainDoc)

            End With

        Else
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This Browser object does NOT currently contain an HTMLDocument -> TypeName(objMainDoc)='" & TypeName(objMainDoc) & "'", 2)

                End If

            End If

        End If

        On Error Resume Next

        If mobjDiagnostics Is Nothing Then
            Exit Sub

        Else
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 2)

            End If

        End If

        Exit Sub

ErrorHandler:
        Dim erroffset As Integer = Err.Number
        Dim errmsg As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), erroffset, errmsg)

            End If

        End If

        Resume Next

    End Sub
    ''' <summary>
    ''' Looks up the SHDocVw objects behind an Internet Explorer_Server handle through FTBrowserIE
    ''' and stores them through the WebBrowser, IEControl and WebBrowserV1 setters. It returns the
    ''' lookup's Boolean result; a zero handle returns False and changes nothing.
    ''' </summary>
    Public Function SetIEControlFromEmbeddedBrowserHandle(ByVal hwndIEServer As System.IntPtr) As Boolean

        ' Variables:

        Dim mobjIE As SHDocVw.InternetExplorer
        Dim mobjWebBrowser As SHDocVw.WebBrowser
        Dim mobjWebBrowserV1 As SHDocVw.WebBrowser_V1

        ' The three locals declared above have the same names as fields and hide them in this
        ' function; the fields are reached only through Me. or through the property setters.
        mobjIE = Nothing
        mobjWebBrowser = Nothing
        mobjWebBrowserV1 = Nothing

        ' False remains the result for a zero handle and for any error before the lookup returns.
        SetIEControlFromEmbeddedBrowserHandle = False

        On Error GoTo ErrorHandler

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)

            End If

        End If

        If hwndIEServer = IntPtr.Zero Then
            ' ## 7 APR 2011: Do not exit prematurely and remap ptr object to another object
            '                Otherwise you will get side effect bugs and just confusion!

        Else
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Bef call to -> mobjFTBrowserIE.GetSHDocVwBrowserFromHandle(hWndIEServer = " & Hex(hwndIEServer.ToInt32).ToString & ")", 1)

                End If

            End If

            ' The lookup fills the three locals ByRef; its Boolean return value becomes this
            ' function's result.
            SetIEControlFromEmbeddedBrowserHandle = mobjFTBrowserIE.GetSHDocVwBrowserFromHandle(hwndIEServer, mobjIE, mobjWebBrowser, mobjWebBrowserV1)

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Aft call to -> mobjFTBrowserIE.GetSHDocVwBrowserFromHandle(hWndIEServer = " & Hex(hwndIEServer.ToInt32).ToString & ") -> Return = " & CStr(SetIEControlFromEmbeddedBrowserHandle), 1)

                End If

            End If

            ' ## 7 APR 2011: The private module level variable assignment the ByRef objects are assigned here

            WebBrowser = mobjWebBrowser

            ' The setters decide what sticks. WebBrowser above ignores Nothing, so a failed lookup
            ' keeps the old browser and its handlers, while IEControl and WebBrowserV1 overwrite
            ' their fields with Nothing.
            IEControl = mobjIE

            WebBrowserV1 = mobjWebBrowserV1

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    With mobjDiagnostics
                        ' These checks read the fields, not the locals, so after a failed lookup
                        ' they can report the WebBrowser that was kept from before.
                        If Me.mobjWebBrowser Is Nothing Then
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjWebBrowser Is Nothing", 1)
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "GetSHDocVwBrowserFromHandle() -> FAILED to get a reference to the ShDocVw.WebBrowser object for -> 'Internet Explorer_Server' Window (" & Hex(hwndIEServer.ToInt32).ToString & ")", 1)
                        Else
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjWebBrowser Is NOT Nothing", 1)
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "GetSHDocVwBrowserFromHandle() -> SUCCESSFULLY returned ShDocVw.WebBrowser object for -> 'Internet Explorer_Server' Window (" & Hex(hwndIEServer.ToInt32).ToString & ") -> mobjWebBrowser.LocationURL='" & Me.mobjWebBrowser.LocationURL & "'", 1)
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjWebBrowser.hwnd = " & Hex(Me.mobjWebBrowser.HWND) & " -> ClassName(" & Hex(Me.mobjWebBrowser.HWND) & ") = '" & Me.mobjFTWin32.GetWndClassName(New IntPtr(Me.mobjWebBrowser.HWND)) & "'")

                        End If

                        If Me.mobjIE Is Nothing Then
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjIE Is Nothing", 1)
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "GetSHDocVwBrowserFromHandle() -> FAILED to get a reference to the ShDocVw.InternetExplorer object for -> 'Internet Explorer_Server' Window (" & Hex(hwndIEServer.ToInt32).ToString & ")", 1)
                        Else
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjIE Is NOT Nothing", 1)
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "GetSHDocVwBrowserFromHandle() -> SUCCESSFULLY returned ShDocVw.InternetExplorer object for -> 'Internet Explorer_Server' Window (" & Hex(hwndIEServer.ToInt32) & ") -> mobjIE.LocationURL='" & Me.mobjIE.LocationURL & "'", 1)
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjIE.hwnd = " & Hex(Me.mobjIE.HWND) & " -> ClassName(" & Hex(Me.mobjIE.HWND) & ") = '" & Me.mobjFTWin32.GetWndClassName(New IntPtr(Me.mobjIE.HWND)) & "'")

                        End If

                        If Me.mobjWebBrowserV1 Is Nothing Then
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjWebBrowserV1 Is Nothing", 1)
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "GetSHDocVwBrowserFromHandle() -> FAILED to get a reference to the ShDocVw.WebBrowser_V1 object for -> 'Internet Explorer_Server' Window (" & Hex(hwndIEServer.ToInt32) & ")", 1)
                        Else
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjWebBrowserV1 Is NOT Nothing", 1)
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "GetSHDocVwBrowserFromHandle() -> SUCCESSFULLY returned ShDocVw.WebBrowser_V1 object for -> 'Internet Explorer_Server' Window (" & Hex(hwndIEServer.ToInt32) & ") -> mobjWebBrowserV1.LocationURL='" & Me.mobjWebBrowserV1.LocationURL & "'", 1)
                        End If

                    End With

                End If

            End If

        End If

        On Error Resume Next

        ' Only the local references are released; the fields keep the objects stored through the
        ' setters.
        mobjWebBrowser = Nothing
        mobjIE = Nothing
        mobjWebBrowserV1 = Nothing

        If mobjDiagnostics Is Nothing Then
            Exit Function

        Else
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)

            End If

            Exit Function

        End If

ErrorHandler:
        Dim erroffset As Integer = Err.Number
        Dim errmsg As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), erroffset, errmsg)

            End If

        End If

        Resume Next

    End Function

    ''' <summary>
    ''' Handler for BeforeNavigate2 from the event handler object. For a supported browser type it
    ''' sets RunSettings.BrowserStatus to Loading, moves Idle to DetectedOtherEvent, and sets
    ''' mblnLoadingTopDoc when the navigating object's Document is the same object as
    ''' mobjWebBrowser.Document. Cancel and the other ByRef arguments are only read for tracing.
    ''' </summary>
    Private Sub HandleBeforeNavigate2(ByVal pDisp As Object, _
                                ByRef URL As Object, _
                                ByRef Flags As Object, _
                                ByRef TargetFrameName As Object, _
                                ByRef PostData As Object, _
                                ByRef Headers As Object, _
                                ByRef Cancel As Boolean, _
                                ByVal intWebBrowserEventThreadID As Integer)

        ' When the EventHandler options are invoked, we already have a singleton instance
        ' of the CWebBrowserEventHandler class with event handlers registered on the object. 
        ' Add custom handlers as needed...

        ' If the web browser is "BUSY" simply exit (Remember: "Some" of the Web Browser Events 
        ' fire asychronously)

        ' Variables:
        Dim objWebBrowser As SHDocVw.WebBrowser
        objWebBrowser = Nothing

        ' Show this message when this event fires
        On Error GoTo ErrorHandler

        ' The thread's apartment state is traced on entry, which shows on which kind of thread
        ' each event arrived.
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, "Cookie(" & CStr(Me.mintCookie) & ") -> Thread = " & System.Threading.Thread.CurrentThread.GetApartmentState.ToString, , genmTraceLineColor.BLACK)

            End If

        End If

        ' OTHER_SHDOCVW_CONTROL and UNDEFINED skip all work, including the Loading status. Every
        ' handler below repeats this test, so BrowserType must be set before navigation events can
        ' change anything.
        If Me.mvenmBrowserType = GalvoTra.genmBrowserType.OTHER_SHDOCVW_CONTROL Or _
            Me.mvenmBrowserType = GalvoTra.genmBrowserType.UNDEFINED Then
            ' Inside the ELSE part of this test is where all the web browser event handling
            ' code appears in this sub.

            ' SKIP all processing for -> genmBrowserType.OTHER_SHDOCVW_CONTROL
            ' because it is a FREE FORMAT HTML PAGE with no defined DOM Tree

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, "Cookie(" & CStr(Me.mintCookie) & ") -> Unsupported BrowserType(" & Me.mvenmBrowserType.ToString & ") -> Abort", , genmTraceLineColor.BLACK)

                End If

            End If

        Else
            ' Change the current Browser Status log to BrowserStatuys.Loading

            Me.mobjRunSettings.BrowserStatus = genmBrowserStatus.Loading

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    With mobjDiagnostics
                        .AddTraceDivider("*")
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Update Browser Status -> mobjSession.Run.BrowserStatus = genmBrowserStatus_Loading", 1)
                        .AddTraceDivider("*")

                        ' Browser Run properties

                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This CBrowser -> BrowserType(" & Me.mvenmBrowserType.ToString & ")", 1)

                        If IsNumeric(Me.mstrKey) Then
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This CBrowser -> Key(" & Hex(CInt(Me.mstrKey)) & ") -> Cookie(" & CStr(Me.mintCookie) & ") -> IEServer(" & Hex(Me.mhwndIEServer.ToInt32) & ") -> IEFrameTab(" & Hex(Me.mhwndIEFrameTab.ToInt32) & ") -> MainIEFrame(" & Hex(Me.mhwndMainIEFrame.ToInt32) & ") -> TopParentWindow(" & Hex(Me.mhwndTopParentWindow.ToInt32) & ")", 1)
                        Else
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This CBrowser -> Key(" & Me.mstrKey & ") -> Cookie(" & CStr(Me.mintCookie) & ") -> IEServer(" & Hex(Me.mhwndIEServer.ToInt32) & ") -> IEFrameTab(" & Hex(Me.mhwndIEFrameTab.ToInt32) & ") -> MainIEFrame(" & Hex(Me.mhwndMainIEFrame.ToInt32) & ") -> TopParentWindow(" & Hex(Me.mhwndTopParentWindow.ToInt32) & ")", 1)
                        End If

                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Incoming -> TargetURL = " & CStr(URL), 1)

                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Incoming -> TargetFrameName = '" & CStr(TargetFrameName) & "'", 1, 0, False, genmTraceLineColor.BLACK, True, True)
                        ' mobjWebBrowser is read here without a Nothing check; if it is not set,
                        ' the error handler skips the line and the handler goes on.
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjWebBrowser.ReadyState = " & Me.GetReadyStateString(Me.mobjWebBrowser.ReadyState), 1)
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjWebBrowser.Busy = " & CStr(Me.mobjWebBrowser.Busy), 1)

                        If Me.mobjWebBrowser.Document Is Nothing Then
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjWebBrowser.Document IS NOTHING.", 1)
                        Else
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjWebBrowser.Document Is NOT Nothing.", 1)
                        End If

                        If Me.mobjHTMLDocs.MainHTMLDoc Is Nothing Then
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjHTMLDocs.MainHTMLDoc.Document IS NOTHING.", 1)
                        Else
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjHTMLDocs.MainHTMLDoc Is NOT Nothing.", 1)
                        End If

                    End With

                End If

            End If

            ' Only Idle moves, to DetectedOtherEvent. Handled, DetectedOtherEvent,
            ' DocumentComplete and FinalProgressChange are left alone, so a navigation in progress
            ' does not reset the pairing of DocumentComplete with the last ProgressChange.
            If Not Me.mvenmLocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.Handled Then
                If Me.mvenmLocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.Idle Then
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("+--")
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mvenmLocalBrowserStatus = " & Me.mvenmLocalBrowserStatus.ToString & " -> Change To -> DetectedOtherEvent", 1)

                        End If

                    End If

                    Me.mvenmLocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.DetectedOtherEvent

                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("+--")

                        End If

                    End If

                End If

            End If

            ' Reference the object variable of the common Dispinterface object -> DWebBrowserEvents2, 
            ' so we can access the ShDocVw.WebBrowser object methods and properties, as applicable for
            ' the intWebBrowserEventType -> BeforeNavigate

            ' ##############################################################################################

            ' This object's [ShDocVw.WebBrowser] reference should already have been retrieved from the
            ' describing HTMLDocument object!

            ' This variable has changed from -> DWebBrowserEvents to -> DWebBrowserEvents2 (V11)

            objWebBrowser = CType(pDisp, SHDocVw.WebBrowser)

            ' ##############################################################################################

            If objWebBrowser Is Nothing Then
                ' Reached when pDisp is Nothing, and also after a failed cast, which the error
                ' handler skips with objWebBrowser still Nothing.
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "(objWebBrowser Is Nothing) > LEAVING Event Handler.")

                    End If

                End If

            Else
                ' "ShDocVw.WebBrowser" object successfully casted from "DWebBrowserEvents2.pDisp argument
                ' i.e, objWebBrowser object variable now points to a valid ShDocVw.WebBrowser object.
                '
                ' The objWebBrowser (ShDocVw.WebBrowser) object has all the same properties of the 
                ' objIE (SHDocVw.InternetExplorer) object. The objWebBrowser object can be "Casted/Type Converted" 
                ' into a objIE object and called with the same member properties that the objIE object uses.

                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        With mobjDiagnostics
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objWebBrowser.LocationName = '" & objWebBrowser.LocationName & "'", 1)
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objWebBrowser.LocationURL = '" & objWebBrowser.LocationURL & "'", 1)

                            If Not objWebBrowser.Document Is Nothing Then
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objWebBrowser.Document.URL = '" & CType(objWebBrowser.Document, mshtml.HTMLDocument).url & "'", 1)
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objWebBrowser.Document.nameProp = '" & CType(objWebBrowser.Document, mshtml.HTMLDocument).nameProp & "'", 1)
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objWebBrowser.Document.Frames.Name = '" & mobjTargetBrowserHelper.GetFrameName(CType(objWebBrowser.Document, mshtml.HTMLDocument)) & "'", 1)
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objWebBrowser.Document.domain = '" & CType(objWebBrowser.Document, mshtml.HTMLDocument).domain & "'", 1)

                            End If

                        End With

                    End If

                End If

                ' Identity test on the Document. The browser object for the top window gives the
                ' same Document as mobjWebBrowser, while a frame's browser object gives its own,
                ' so only a top navigation sets mblnLoadingTopDoc. A Nothing Document leaves the
                ' flag unchanged.
                If Not objWebBrowser.Document Is Nothing Then
                    If objWebBrowser.Document Is mobjWebBrowser.Document Then
                        'this is the main document.any new frames/tabs in same ie window will fire this state first then 
                        'fire Document.any new windows will fire doc complete first.
                        'don't process if navigating to same page or navigation is loading will be called.
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "(objWebBrowser.Document Is mobjWebBrowser.Document) > TOP Document STARTED Loading > Set mblnLoadingTopDoc = True.", 1)

                            End If

                        End If

                        ' Stays True until DocumentComplete sees this same top document again.
                        mblnLoadingTopDoc = True
                    Else
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "NOT (objWebBrowser.Document Is mobjWebBrowser.Document) > CHILD (Frame) Document STARTED Loading.", 1)

                            End If

                        End If

                        'don't process next event until it is complete. the frames will fire dcoument.any new windows will fire doc complete first.
                    End If

                Else
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objWebBrowser.Document Is NOTHING > NO Action taken!", 1)

                        End If

                    End If

                End If

            End If

        End If

        On Error Resume Next

        objWebBrowser = Nothing

        If mobjDiagnostics Is Nothing Then
            Exit Sub

        Else
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, "Cookie(" & CStr(Me.mintCookie) & ")", , genmTraceLineColor.BLACK)

            End If

            Exit Sub

        End If

ErrorHandler:
        Dim erroffset As Integer = Err.Number
        Dim errmsg As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), erroffset, errmsg)

            End If

        End If

        Resume Next

    End Sub

    ''' <summary>
    ''' Decides whether the completed document is the top document or a frame, adds it to
    ''' mobjHTMLDocs, prunes stale entries, advances the local status and, when a new main document
    ''' is tracked, sets RunSettings.BrowserStatus to Ready. blnKeepThreadAlive is returned True
    ''' only when a document was added to the collection.
    ''' </summary>
    Private Sub HandleDocumentComplete(ByVal pDisp As Object, _
                                       ByRef URL As Object, _
                                       ByVal intWebBrowserEventThreadID As Integer, _
                                       ByRef blnKeepThreadAlive As Boolean)

        ' Variables:

        Dim blnNewMainHTMLDocToTrack As Boolean
        Dim strWebBrowserType As String
        Dim objWebBrowser As SHDocVw.WebBrowser

        strWebBrowserType = String.Empty
        objWebBrowser = Nothing

        ' Show this message when this event fires
        On Error GoTo ErrorHandler

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, "Cookie(" & CStr(Me.mintCookie) & ") -> ThreadID(" & intWebBrowserEventThreadID & ") -> Thread = " & System.Threading.Thread.CurrentThread.GetApartmentState.ToString, , genmTraceLineColor.BLACK)

            End If

        End If

        ' Reset first, so every path that adds no document, whether an unsupported type, a Nothing
        ' browser or document, or a folder view, returns False.
        blnKeepThreadAlive = False

        If Me.mvenmBrowserType = GalvoTra.genmBrowserType.OTHER_SHDOCVW_CONTROL Or _
            Me.mvenmBrowserType = GalvoTra.genmBrowserType.UNDEFINED Then
            ' Inside the ELSE part of this test is where all the web browser event handling
            ' code appears in this sub.

            ' SKIP all processing for -> genmBrowserType.OTHER_SHDOCVW_CONTROL
            ' because it is a FREE FORMAT HTML PAGE with no defined DOM Tree

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, "Cookie(" & CStr(Me.mintCookie) & ") -> Unsupported BrowserType(" & Me.mvenmBrowserType.ToString & ") -> Abort", , genmTraceLineColor.BLACK)

                End If

            End If

        Else
            ' Set True only when the top document completes or a frame reloads outside a top-level
            ' load; at the end it decides whether BrowserStatus becomes Ready.
            blnNewMainHTMLDocToTrack = False

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    With mobjDiagnostics
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This CBrowser -> BrowserType(" & Me.mvenmBrowserType.ToString & ")", 1)

                        If IsNumeric(Me.mstrKey) Then
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This CBrowser -> Key(" & Hex(CInt(Me.mstrKey)) & ") -> Cookie(" & CStr(Me.mintCookie) & ") -> IEServer(" & Hex(Me.mhwndIEServer.ToInt32) & ") -> IEFrameTab(" & Hex(Me.mhwndIEFrameTab.ToInt32) & ") -> MainIEFrame(" & Hex(Me.mhwndMainIEFrame.ToInt32) & ") -> TopParentWindow(" & Hex(Me.mhwndTopParentWindow.ToInt32) & ")", 1)
                        Else
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This CBrowser -> Key(" & Me.mstrKey & ") -> Cookie(" & CStr(Me.mintCookie) & ") -> IEServer(" & Hex(Me.mhwndIEServer.ToInt32) & ") -> IEFrameTab(" & Hex(Me.mhwndIEFrameTab.ToInt32) & ") -> MainIEFrame(" & Hex(Me.mhwndMainIEFrame.ToInt32) & ") -> TopParentWindow(" & Hex(Me.mhwndTopParentWindow.ToInt32) & ")", 1)
                        End If

                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Incoming -> URL = " & CStr(URL), 1)

                    End With

                End If

            End If

            ' Reference the object variable of the common Dispinterface object -> DWebBrowserEvents2, so
            ' we can access the WebBrowser object ShDocVw methods and properties for when the 
            ' DocumentComplete event fires

            objWebBrowser = CType(pDisp, SHDocVw.WebBrowser)

            If objWebBrowser Is Nothing Then
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "(objIncomingWebBrowser Is Nothing) > LEAVING Event Handler.")

                    End If

                End If

            Else
                ' "ShDocVw.WebBrowser" object successfully casted from "DWebBrowserEvents2.pDisp argument
                ' i.e, objWebBrowser object variable now points to a valid ShDocVw.WebBrowser object.
                '
                ' The objWebBrowser (ShDocVw.WebBrowser) object has all the same properties of the 
                ' objIE (SHDocVw.InternetExplorer) object. The objWebBrowser object can be "Casted/Type Converted" 
                ' into a objIE object and called with the same member properties that the objIE object uses.

                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        With mobjDiagnostics
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjWebBrowser.ReadyState = " & Me.GetReadyStateString(Me.mobjWebBrowser.ReadyState), 1)
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjWebBrowser.Busy = " & CStr(Me.mobjWebBrowser.Busy), 1)
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjWebBrowser.hwnd (IEFrame Window) = " & Hex(Me.mobjWebBrowser.HWND), 1)

                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIncomingWebBrowser.ReadyState = " & Me.GetReadyStateString(objWebBrowser.ReadyState), 1)
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIncomingWebBrowser.Busy = " & CStr(objWebBrowser.Busy), 1)
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIncomingWebBrowser.hwnd (IEFrame Window) = " & Hex(objWebBrowser.HWND), 1)

                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIncomingWebBrowser.LocationName = '" & objWebBrowser.LocationName & "'", 2)
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIncomingWebBrowser.LocationURL = '" & objWebBrowser.LocationURL & "'", 2)

                            If Not objWebBrowser.Document Is Nothing Then
                                strWebBrowserType = TypeName(objWebBrowser.Document)
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "TypeName(objIncomingWebBrowser.Document) = '" & strWebBrowserType & "'", 1)
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIncomingWebBrowser.Document.URL = '" & CType(objWebBrowser.Document, mshtml.HTMLDocument).url & "'", 2)
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIncomingWebBrowser.Document.nameProp = '" & CType(objWebBrowser.Document, mshtml.HTMLDocument).nameProp & "'", 2)
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIncomingWebBrowser.Document.Frames.Name = '" & mobjTargetBrowserHelper.GetFrameName(CType(objWebBrowser.Document, mshtml.HTMLDocument)) & "'", 2)
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIncomingWebBrowser.Document.domain = '" & CType(objWebBrowser.Document, mshtml.HTMLDocument).domain & "'", 2)

                            End If

                            strWebBrowserType = TypeName(objWebBrowser)
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "TypeName(objIncomingWebBrowser) = '" & strWebBrowserType & "'", 1)

                            ' Only traced: a type name other than IWEBBROWSER2 is reported as a
                            ' child frame here, but the decision below uses document identity
                            ' instead.
                            If UCase(strWebBrowserType) <> "IWEBBROWSER2" Then
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIncomingWebBrowser is NOT of type 'IWEBBROWSER2' > It MUST be a CHILD Frame Document", 2)

                            End If

                            If mobjHTMLDocs.MainHTMLDoc Is Nothing Then
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjHTMLDocs.MainHTMLDoc.Document IS NOTHING.", 1)
                            Else
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjHTMLDocs.MainHTMLDoc Is NOT Nothing.", 1)
                            End If

                        End With

                    End If

                End If

                ' A completed navigation with no document adds nothing; the status update after
                ' the branch still runs.
                If objWebBrowser.Document Is Nothing Then
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "(objIncomingWebBrowser.Document Is Nothing) > LEAVING Event Handler.")

                        End If

                    End If

                Else
                    ' A Document of type IShellFolderViewDual3 is a shell folder view rather than
                    ' an HTML page, so nothing is added.
                    If TypeName(objWebBrowser.Document) = "IShellFolderViewDual3" Then
                        ' A browser other than IE can be installed as the "viewing browser", however, the core
                        ' Windows Explorer browser CANNOT be removed

                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "(TypeName(objIncomingWebBrowser.Document)='IShellFolderViewDual3') > LEAVING Event Handler.")

                            End If

                        End If

                    Else  ' Else of check: Not TypeName(objIncomingWebBrowser.Document) = "IShellFolderViewDual3"
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                If objWebBrowser.Document Is mobjWebBrowser.Document Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "(objIncomingWebBrowser.Document IS mobjWebBrowser.Document) - TOP Document.")

                                Else
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "(objIncomingWebBrowser.Document is NOT mobjWebBrowser.Document) - CHILD Frame Document.")

                                End If

                            End If

                        End If

                        ' First-document case: no BeforeNavigate2 marked a top load and the
                        ' collection has no main document yet, as in a newly opened window. The
                        ' flag is forced True, so a new window whose first event is
                        ' DocumentComplete takes the top-load branch below instead of the frame
                        ' reload branch.
                        If Me.mblnLoadingTopDoc = False And mobjHTMLDocs.MainHTMLDoc Is Nothing Then
                            ' We have not yet seen or captured the Main HTML Document of this Browser Window.

                            ' A Top level Browser NAV can be delayed and a Frame Document can be RE-LOADED
                            ' and the blnLoadingTopDoc flag will be false. In this scenario and validity 
                            ' requirement to add another NON-Top level parent HTML Doc to the Collection. 

                            If mobjDiagnostics IsNot Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Detected SPECIAL CASE > NEW IE Window Launched > Correct flag status > mblnLoadingTopDoc = True")

                                End If

                            End If

                            Me.mblnLoadingTopDoc = True

                        End If

                        ' During a top load, frames that complete first are added without touching
                        ' MainHTMLDoc. Only the top document clears the flag, becomes MainHTMLDoc
                        ' and counts as a new main document.
                        If Me.mblnLoadingTopDoc Then
                            ' we are loading main or top doc
                            If mobjDiagnostics IsNot Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mblnLoadingTopDoc = True")

                                End If

                            End If

                            ' The same identity test as in BeforeNavigate2, so the top document
                            ' here is the one whose navigation set the flag.
                            If objWebBrowser.Document Is mobjWebBrowser.Document Then
                                ' the top doc has completed loading.

                                Me.mblnLoadingTopDoc = False

                                If mobjDiagnostics IsNot Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Bef -> Set MainHTMLDoc = objIncomingWebBrowser.Document")

                                    End If

                                End If

                                ' Assigned through the MainHTMLDoc property, so the document is
                                ' stored in mobjHTMLDocs, not in a field of this class.
                                MainHTMLDoc = CType(objWebBrowser.Document, mshtml.HTMLDocument)

                                If mobjDiagnostics IsNot Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Aft -> Set MainHTMLDoc = objIncomingWebBrowser.Document")

                                    End If

                                End If

                                blnNewMainHTMLDocToTrack = True

                            Else
                                If mobjDiagnostics IsNot Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "NOT (objIncomingWebBrowser.Document Is mobjWebBrowser.Document) > FRAME Document has completed loading but TOP Document has NOT yet completed loading.")

                                    End If

                                End If

                            End If

                            ' Every completed document of a top load, top or frame, is added with
                            ' the thread id of the event that reported it.
                            Call mobjHTMLDocs.AddHTMLDoc(objWebBrowser.Document, intWebBrowserEventThreadID)
                            blnKeepThreadAlive = True

                        Else
                            ' A "Child" frame is being re-loaded. Create a new HTMLDoc from the 
                            ' incoming HTMLDoc (objWB.Document)

                            If mobjDiagnostics IsNot Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "(mblnLoadingTopDoc = FALSE) - A FRAME is being RE-LOADED.")

                                End If

                            End If

                            ' Outside a top load, each completed frame is added and also counts as
                            ' a new main document, so BrowserStatus becomes Ready at the end.
                            Call mobjHTMLDocs.AddHTMLDoc(objWebBrowser.Document, intWebBrowserEventThreadID)
                            blnKeepThreadAlive = True

                            ' In the odd case that the Browser Window -> Selection Window Dropdown list is "Empty"
                            '   i.e., NO Child Target Windows appear in the Dropdown window
                            '
                            '   When a Child Window gets RE-Selected via the Browser Window -> Selection Window Dropdown list,
                            '   we arrive at this point in the code.
                            '
                            ' We need to "FORCE" an "Auto-Sync" with the Browser object so the specific Child
                            ' Target window gets SET as the CURRENT Target Window!!!

                            blnNewMainHTMLDocToTrack = True

                        End If

                        ' Remove any stale CHTMLDoc objects from the Collection after the full HTMLDoc collection
                        ' is updated -> with the AddHTMLDoc() method

                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE call to > mobjHTMLDocs.RemoveStaleDocuments")

                            End If

                        End If

                        ' RemoveStaleDocuments returns True when it removed at least one entry.
                        ' Only then is a full collection forced and the thread made to wait until
                        ' pending finalizers have run, so removed objects are finalized before
                        ' this handler goes on.
                        If Me.mobjHTMLDocs.RemoveStaleDocuments Then
                            ' One or more Documents were removed from the collection and need to
                            ' call the GC

                            If mobjDiagnostics IsNot Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceDivider("-", 0)
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Found and removed one or more CHTMLDoc objects from Collection -> Call -> GC.Collect")
                                    mobjDiagnostics.AddTraceDivider("-", 0)

                                End If

                            End If

                            GC.Collect()

                            If mobjDiagnostics IsNot Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Bef Call -> GC.WaitForPendingFinalizers")

                                End If

                            End If

                            GC.WaitForPendingFinalizers()

                            If mobjDiagnostics IsNot Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Aft Call -> GC.WaitForPendingFinalizers")

                                End If

                            End If

                        Else
                            If mobjDiagnostics IsNot Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Found NO Stale CHTMLDoc objects in Collection")

                                End If

                            End If

                        End If

                    End If

                End If

            End If

        End If

        ' The status update and the Ready step below run under On Error Resume Next and outside
        ' the browser type test, so they happen even when the type check skipped all the work
        ' above.
        On Error Resume Next

        objWebBrowser = Nothing

        ' Completes the status pairing. If the last ProgressChange came first
        ' (FinalProgressChange), this event sets Handled; from any other state except Handled it
        ' sets DocumentComplete and waits for the last ProgressChange. Example: Idle, then
        ' BeforeNavigate2 gives DetectedOtherEvent, this event gives DocumentComplete, and a
        ' ProgressChange of 0 of 0 on a complete, idle browser gives Handled.
        If Not Me.mvenmLocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.Handled Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceDivider("+--")

                End If

            End If

            If Me.mvenmLocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.FinalProgressChange Then
                ' In cases of multiple navigates in a single Browser target, the incoming "Document 
                ' Complete" event from the second and Nth navigates can complete without a associated
                ' firing of ProgressChanged events.
                ' In these cases we need to DELAY the starting of the TestCaseScriptThread until after
                ' at least one combination of Progress Changed -> Document Complete has occurred

                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Detected DocumentComplete AFTER LAST ProgressChange Event -> mvenmLocalBrowserStatus = " & Me.mvenmLocalBrowserStatus.ToString & " -> Change To -> Handled", 1)

                    End If

                End If

                Me.mvenmLocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.Handled

            Else
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mvenmLocalBrowserStatus = " & Me.mvenmLocalBrowserStatus.ToString & " -> Change To -> DocumentComplete", 1)

                    End If

                End If

                Me.mvenmLocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.DocumentComplete

            End If

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceDivider("+--")

                End If

            End If

        End If

        ' Only a new main document, or a frame reloaded outside a top load, sets Ready. A frame
        ' that completes while the top document is still loading leaves the status as it was,
        ' normally Loading from BeforeNavigate2.
        If blnNewMainHTMLDocToTrack Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceDivider("*", 0)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Update Browser Status > mobjSession.Run.BrowserStatus = genmBrowserStatus_Ready")
                    mobjDiagnostics.AddTraceDivider("*", 0)

                End If

            End If

            ' RunSettings is used without a Nothing check; if it is not set, the error handler
            ' skips the assignment and the status stays unchanged.
            Me.mobjRunSettings.BrowserStatus = genmBrowserStatus.Ready

        End If

        If mobjDiagnostics Is Nothing Then
            Exit Sub

        Else
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, "Cookie(" & CStr(Me.mintCookie) & ") -> ThreadID(" & intWebBrowserEventThreadID & ")", , genmTraceLineColor.BLACK)

            End If

            Exit Sub

        End If

ErrorHandler:
        Dim erroffset As Integer = Err.Number
        Dim errmsg As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), erroffset, errmsg)

            End If

        End If

        Resume Next

    End Sub

    ''' <summary>
    ''' For a supported browser type, sets mblnDownloadBegin and moves Idle to DetectedOtherEvent;
    ''' no document or run status changes.
    ''' </summary>
    Private Sub HandleDownloadBegin(ByVal intWebBrowserEventThreadID As Integer)

        ' Show this message when this event fires
        On Error GoTo ErrorHandler

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, "Cookie(" & CStr(Me.mintCookie) & ") -> Thread = " & System.Threading.Thread.CurrentThread.GetApartmentState.ToString, , genmTraceLineColor.BLACK)

            End If

        End If

        If Me.mvenmBrowserType = GalvoTra.genmBrowserType.OTHER_SHDOCVW_CONTROL Or _
            Me.mvenmBrowserType = GalvoTra.genmBrowserType.UNDEFINED Then
            ' Inside the ELSE part of this test is where all the web browser event handling
            ' code appears in this sub.

            ' SKIP all processing for -> genmBrowserType.OTHER_SHDOCVW_CONTROL
            ' because it is a FREE FORMAT HTML PAGE with no defined DOM Tree

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, "Cookie(" & CStr(Me.mintCookie) & ") -> Unsupported BrowserType(" & Me.mvenmBrowserType.ToString & ") -> Abort", , genmTraceLineColor.BLACK)

                End If

            End If

        Else
            Me.mblnDownloadBegin = True

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    With mobjDiagnostics
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This CBrowser -> BrowserType(" & Me.mvenmBrowserType.ToString & ")", 1)

                        If IsNumeric(Me.mstrKey) Then
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This CBrowser -> Key(" & Hex(CInt(Me.mstrKey)) & ") -> Cookie(" & CStr(Me.mintCookie) & ") -> IEServer(" & Hex(Me.mhwndIEServer.ToInt32) & ") -> IEFrameTab(" & Hex(Me.mhwndIEFrameTab.ToInt32) & ") -> MainIEFrame(" & Hex(Me.mhwndMainIEFrame.ToInt32) & ") -> TopParentWindow(" & Hex(Me.mhwndTopParentWindow.ToInt32) & ")", 1)
                        Else
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This CBrowser -> Key(" & Me.mstrKey & ") -> Cookie(" & CStr(Me.mintCookie) & ") -> IEServer(" & Hex(Me.mhwndIEServer.ToInt32) & ") -> IEFrameTab(" & Hex(Me.mhwndIEFrameTab.ToInt32) & ") -> MainIEFrame(" & Hex(Me.mhwndMainIEFrame.ToInt32) & ") -> TopParentWindow(" & Hex(Me.mhwndTopParentWindow.ToInt32) & ")", 1)
                        End If

                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjWebBrowser.ReadyState = " & Me.GetReadyStateString(Me.mobjWebBrowser.ReadyState), 1)
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjWebBrowser.Busy = " & CStr(Me.mobjWebBrowser.Busy), 1)

                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "EVENT Triggered -> Set Flag -> mblnDownloadBegin = True")

                    End With

                End If

            End If

            ' The same Idle to DetectedOtherEvent step as the other handlers; any other status is
            ' left as it is.
            If Not Me.mvenmLocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.Handled Then
                If Me.mvenmLocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.Idle Then
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("+--")
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mvenmLocalBrowserStatus = " & Me.mvenmLocalBrowserStatus.ToString & " -> Change To -> DetectedOtherEvent", 1)

                        End If

                    End If

                    Me.mvenmLocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.DetectedOtherEvent

                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("+--")

                        End If

                    End If

                End If

            End If

        End If

        On Error Resume Next

        If mobjDiagnostics Is Nothing Then
            Exit Sub

        Else
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, "Cookie(" & CStr(Me.mintCookie) & ")", , genmTraceLineColor.BLACK)

            End If

            Exit Sub

        End If

ErrorHandler:
        Dim erroffset As Integer = Err.Number
        Dim errmsg As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), erroffset, errmsg)

            End If

        End If

        Resume Next

    End Sub

    ''' <summary>
    ''' Mirror of HandleDownloadBegin: clears mblnDownloadBegin and moves Idle to
    ''' DetectedOtherEvent, and changes nothing else.
    ''' </summary>
    Private Sub HandleDownloadComplete(ByVal intWebBrowserEventThreadID As Integer)

        ' Show this message when this event fires
        On Error GoTo ErrorHandler

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, "Cookie(" & CStr(Me.mintCookie) & ") -> Thread = " & System.Threading.Thread.CurrentThread.GetApartmentState.ToString, , genmTraceLineColor.BLACK)

            End If

        End If

        If Me.mvenmBrowserType = GalvoTra.genmBrowserType.OTHER_SHDOCVW_CONTROL Or _
            Me.mvenmBrowserType = GalvoTra.genmBrowserType.UNDEFINED Then
            ' Inside the ELSE part of this test is where all the web browser event handling
            ' code appears in this sub.

            ' SKIP all processing for -> genmBrowserType.OTHER_SHDOCVW_CONTROL
            ' because it is a FREE FORMAT HTML PAGE with no defined DOM Tree

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, "Cookie(" & CStr(Me.mintCookie) & ") -> Unsupported BrowserType(" & Me.mvenmBrowserType.ToString & ") -> Abort", , genmTraceLineColor.BLACK)

                End If

            End If

        Else
            ' Cleared before any trace line reads the browser, so the flag changes even if tracing
            ' fails.
            Me.mblnDownloadBegin = False

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    With mobjDiagnostics
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This CBrowser -> BrowserType(" & Me.mvenmBrowserType.ToString & ")", 1)

                        If IsNumeric(Me.mstrKey) Then
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This CBrowser -> Key(" & Hex(CInt(Me.mstrKey)) & ") -> Cookie(" & CStr(Me.mintCookie) & ") -> IEServer(" & Hex(Me.mhwndIEServer.ToInt32) & ") -> IEFrameTab(" & Hex(Me.mhwndIEFrameTab.ToInt32) & ") -> MainIEFrame(" & Hex(Me.mhwndMainIEFrame.ToInt32) & ") -> TopParentWindow(" & Hex(Me.mhwndTopParentWindow.ToInt32) & ")", 1)
                        Else
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This CBrowser -> Key(" & Me.mstrKey & ") -> Cookie(" & CStr(Me.mintCookie) & ") -> IEServer(" & Hex(Me.mhwndIEServer.ToInt32) & ") -> IEFrameTab(" & Hex(Me.mhwndIEFrameTab.ToInt32) & ") -> MainIEFrame(" & Hex(Me.mhwndMainIEFrame.ToInt32) & ") -> TopParentWindow(" & Hex(Me.mhwndTopParentWindow.ToInt32) & ")", 1)
                        End If

                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjWebBrowser.ReadyState = " & Me.GetReadyStateString(Me.mobjWebBrowser.ReadyState), 1)
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjWebBrowser.Busy = " & CStr(Me.mobjWebBrowser.Busy), 1)
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjWebBrowser.LocationName = '" & Me.mobjWebBrowser.LocationName & "'", 1)
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjWebBrowser.LocationURL = '" & Me.mobjWebBrowser.LocationURL & "'", 1)

                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "EVENT Triggered > Clear Flag -> mblnDownloadBegin = False")

                    End With

                End If

            End If

            If Not Me.mvenmLocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.Handled Then
                If Me.mvenmLocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.Idle Then
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("+--")
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mvenmLocalBrowserStatus = " & Me.mvenmLocalBrowserStatus.ToString & " -> Change To -> DetectedOtherEvent", 1)

                        End If

                    End If

                    Me.mvenmLocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.DetectedOtherEvent

                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("+--")

                        End If

                    End If

                End If

            End If

        End If

        On Error Resume Next

        If mobjDiagnostics Is Nothing Then
            Exit Sub

        Else
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, "Cookie(" & CStr(Me.mintCookie) & ")", , genmTraceLineColor.BLACK)

            End If

            Exit Sub

        End If

ErrorHandler:
        Dim erroffset As Integer = Err.Number
        Dim errmsg As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), erroffset, errmsg)

            End If

        End If

        Resume Next

    End Sub

    ''' <summary>
    ''' For a supported type, moves Idle to DetectedOtherEvent, then sets RunSettings.BrowserStatus
    ''' to Loading. Cancel is left as received, so this handler never stops a download.
    ''' </summary>
    Private Sub HandleFileDownload(ByVal ActiveDocument As Boolean, ByRef Cancel As Boolean, ByVal intWebBrowserEventThreadID As Integer)

        ' Show this message when this event fires
        On Error GoTo ErrorHandler

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, "Cookie(" & CStr(Me.mintCookie) & ") -> Thread = " & System.Threading.Thread.CurrentThread.GetApartmentState.ToString, , genmTraceLineColor.BLACK)

            End If

        End If

        If Me.mvenmBrowserType = GalvoTra.genmBrowserType.OTHER_SHDOCVW_CONTROL Or _
            Me.mvenmBrowserType = GalvoTra.genmBrowserType.UNDEFINED Then
            ' Inside the ELSE part of this test is where all the web browser event handling
            ' code appears in this sub.

            ' SKIP all processing for -> genmBrowserType.OTHER_SHDOCVW_CONTROL
            ' because it is a FREE FORMAT HTML PAGE with no defined DOM Tree

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, "Cookie(" & CStr(Me.mintCookie) & ") -> Unsupported BrowserType(" & Me.mvenmBrowserType.ToString & ") -> Abort", , genmTraceLineColor.BLACK)

                End If

            End If

        Else
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    With mobjDiagnostics
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This CBrowser -> BrowserType(" & Me.mvenmBrowserType.ToString & ")", 1)

                        If IsNumeric(Me.mstrKey) Then
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This CBrowser -> Key(" & Hex(CInt(Me.mstrKey)) & ") -> Cookie(" & CStr(Me.mintCookie) & ") -> IEServer(" & Hex(Me.mhwndIEServer.ToInt32) & ") -> IEFrameTab(" & Hex(Me.mhwndIEFrameTab.ToInt32) & ") -> MainIEFrame(" & Hex(Me.mhwndMainIEFrame.ToInt32) & ") -> TopParentWindow(" & Hex(Me.mhwndTopParentWindow.ToInt32) & ")", 1)
                        Else
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This CBrowser -> Key(" & Me.mstrKey & ") -> Cookie(" & CStr(Me.mintCookie) & ") -> IEServer(" & Hex(Me.mhwndIEServer.ToInt32) & ") -> IEFrameTab(" & Hex(Me.mhwndIEFrameTab.ToInt32) & ") -> MainIEFrame(" & Hex(Me.mhwndMainIEFrame.ToInt32) & ") -> TopParentWindow(" & Hex(Me.mhwndTopParentWindow.ToInt32) & ")", 1)
                        End If

                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjWebBrowser.ReadyState = " & Me.GetReadyStateString(Me.mobjWebBrowser.ReadyState), 1)
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjWebBrowser.Busy = " & CStr(Me.mobjWebBrowser.Busy), 1)
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "ActiveDocument = " & CStr(ActiveDocument), 1)

                    End With

                End If

            End If

            If Not Me.mvenmLocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.Handled Then
                If Me.mvenmLocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.Idle Then
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("+--")
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mvenmLocalBrowserStatus = " & Me.mvenmLocalBrowserStatus.ToString & " -> Change To -> DetectedOtherEvent", 1)

                        End If

                    End If

                    Me.mvenmLocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.DetectedOtherEvent

                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("+--")

                        End If

                    End If

                End If

            End If

            ' Set after the status step; the trace line below reads the value back from
            ' RunSettings rather than printing a constant.
            Me.mobjRunSettings.BrowserStatus = genmBrowserStatus.Loading

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    With mobjDiagnostics
                        .AddTraceDivider("*")
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Update Browser Status -> mobjRunSettings.BrowserStatus = " & Me.mobjRunSettings.BrowserStatus.ToString, 1)
                        .AddTraceDivider("*")

                    End With

                End If

            End If

        End If

        On Error Resume Next

        If mobjDiagnostics Is Nothing Then
            Exit Sub

        Else
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, "Cookie(" & CStr(Me.mintCookie) & ")", , genmTraceLineColor.BLACK)

            End If

            Exit Sub

        End If

ErrorHandler:
        Dim erroffset As Integer = Err.Number
        Dim errmsg As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), erroffset, errmsg)

            End If

        End If

        Resume Next

    End Sub

    ''' <summary>
    ''' Only moves Idle to DetectedOtherEvent and traces the incoming browser; no document, flag or
    ''' run status is changed here, as documents are recorded in DocumentComplete.
    ''' </summary>
    Private Sub HandleNavigateComplete2(ByVal pDisp As Object, ByRef URL As Object, ByVal intWebBrowserEventThreadID As Integer)

        ' Variables:

        Dim objWebBrowser As SHDocVw.WebBrowser
        Dim strWebBrowserType As String

        objWebBrowser = Nothing
        strWebBrowserType = String.Empty

        ' Show this message when this event fires
        On Error GoTo ErrorHandler

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, "Cookie(" & CStr(Me.mintCookie) & ") -> Thread = " & System.Threading.Thread.CurrentThread.GetApartmentState.ToString, , genmTraceLineColor.BLACK)

            End If

        End If

        If Me.mvenmBrowserType = GalvoTra.genmBrowserType.OTHER_SHDOCVW_CONTROL Or _
            Me.mvenmBrowserType = GalvoTra.genmBrowserType.UNDEFINED Then
            ' Inside the ELSE part of this test is where all the web browser event handling
            ' code appears in this sub.

            ' SKIP all processing for -> genmBrowserType.OTHER_SHDOCVW_CONTROL
            ' because it is a FREE FORMAT HTML PAGE with no defined DOM Tree

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, "Cookie(" & CStr(Me.mintCookie) & ") -> Unsupported BrowserType(" & Me.mvenmBrowserType.ToString & ") -> Abort", , genmTraceLineColor.BLACK)

                End If

            End If

        Else
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    With mobjDiagnostics
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This CBrowser -> BrowserType(" & Me.mvenmBrowserType.ToString & ")", 1)

                        If IsNumeric(Me.mstrKey) Then
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This CBrowser -> Key(" & Hex(CInt(Me.mstrKey)) & ") -> Cookie(" & CStr(Me.mintCookie) & ") -> IEServer(" & Hex(Me.mhwndIEServer.ToInt32) & ") -> IEFrameTab(" & Hex(Me.mhwndIEFrameTab.ToInt32) & ") -> MainIEFrame(" & Hex(Me.mhwndMainIEFrame.ToInt32) & ") -> TopParentWindow(" & Hex(Me.mhwndTopParentWindow.ToInt32) & ")", 1)
                        Else
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This CBrowser -> Key(" & Me.mstrKey & ") -> Cookie(" & CStr(Me.mintCookie) & ") -> IEServer(" & Hex(Me.mhwndIEServer.ToInt32) & ") -> IEFrameTab(" & Hex(Me.mhwndIEFrameTab.ToInt32) & ") -> MainIEFrame(" & Hex(Me.mhwndMainIEFrame.ToInt32) & ") -> TopParentWindow(" & Hex(Me.mhwndTopParentWindow.ToInt32) & ")", 1)
                        End If

                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Incoming -> TargetURL = " & CStr(URL), 1)
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjWebBrowser.LocationName = '" & Me.mobjWebBrowser.LocationName & "'", 1)
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjWebBrowser.LocationURL = '" & Me.mobjWebBrowser.LocationURL & "'", 1)

                    End With

                End If

            End If

            If Not Me.mvenmLocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.Handled Then
                If Me.mvenmLocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.Idle Then
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("+--")
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mvenmLocalBrowserStatus = " & Me.mvenmLocalBrowserStatus.ToString & " -> Change To -> DetectedOtherEvent", 1)

                        End If

                    End If

                    Me.mvenmLocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.DetectedOtherEvent

                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("+--")

                        End If

                    End If

                End If

            End If

            ' Reference the object variable of the common Dispinterface object -> DWebBrowserEvents2, so
            ' we can access the Web Browser Window object ShDocVw methods and properties for when the 
            ' NavigateComplete2 event fires

            objWebBrowser = CType(pDisp, SHDocVw.WebBrowser)

            ' The cast is used only in these trace lines; a non-Nothing pDisp that fails the cast
            ' is skipped by the error handler.
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    With mobjDiagnostics
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjWebBrowser.ReadyState = " & Me.GetReadyStateString(Me.mobjWebBrowser.ReadyState), 1)
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjWebBrowser.Busy = " & CStr(Me.mobjWebBrowser.Busy), 1)

                        If Not objWebBrowser Is Nothing Then
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIncomingWebBrowser.ReadyState = " & Me.GetReadyStateString(objWebBrowser.ReadyState), 1)
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIncomingWebBrowser.Busy = " & CStr(objWebBrowser.Busy), 1)

                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIncomingWebBrowser.LocationName = '" & objWebBrowser.LocationName & "'", 2)
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIncomingWebBrowser.LocationURL = '" & objWebBrowser.LocationURL & "'", 2)

                            If Not objWebBrowser.Document Is Nothing Then
                                strWebBrowserType = TypeName(objWebBrowser.Document)
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "TypeName(objIncomingWebBrowser.Document) = '" & strWebBrowserType & "'", 1)
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIncomingWebBrowser.Document.URL = '" & CType(objWebBrowser.Document, mshtml.HTMLDocument).url & "'", 2)
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIncomingWebBrowser.Document.nameProp = '" & CType(objWebBrowser.Document, mshtml.HTMLDocument).nameProp & "'", 2)
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIncomingWebBrowser.Document.Frames.Name = '" & mobjTargetBrowserHelper.GetFrameName(CType(objWebBrowser.Document, mshtml.HTMLDocument)) & "'", 2)
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIncomingWebBrowser.Document.domain = '" & CType(objWebBrowser.Document, mshtml.HTMLDocument).domain & "'", 2)

                            Else
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIncomingWebBrowser.Document Is Nothing")

                            End If

                        Else
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIncomingWebBrowser Is Nothing")

                        End If

                    End With

                End If

            End If

        End If

        On Error Resume Next

        objWebBrowser = Nothing

        If mobjDiagnostics Is Nothing Then
            Exit Sub

        Else
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, "Cookie(" & CStr(Me.mintCookie) & ")", , genmTraceLineColor.BLACK)

            End If

            Exit Sub

        End If

ErrorHandler:
        Dim erroffset As Integer = Err.Number
        Dim errmsg As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), erroffset, errmsg)

            End If

        End If

        Resume Next

    End Sub ' HandleNavigateComplete2

    ''' <summary>
    ''' Only traces the new window and moves Idle to DetectedOtherEvent. ppDisp and Cancel are left
    ''' as received, and no CBrowser is created for the new window here.
    ''' </summary>
    Private Sub HandleNewWindow2(ByRef ppDisp As Object, ByRef Cancel As Boolean, intWebBrowserEventThreadID As Integer)

        ' Variables:

        Dim objWebBrowser As SHDocVw.WebBrowser
        Dim objInternetExplorer As SHDocVw.InternetExplorer
        Dim strWebBrowserType As String

        objWebBrowser = Nothing
        objInternetExplorer = Nothing
        strWebBrowserType = String.Empty

        ' Show this message when this event fires
        On Error GoTo ErrorHandler

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, "Cookie(" & CStr(Me.mintCookie) & ") -> Thread = " & System.Threading.Thread.CurrentThread.GetApartmentState.ToString, , genmTraceLineColor.BLACK)

            End If

        End If

        If Me.mvenmBrowserType = GalvoTra.genmBrowserType.OTHER_SHDOCVW_CONTROL Or _
            Me.mvenmBrowserType = GalvoTra.genmBrowserType.UNDEFINED Then
            ' Inside the ELSE part of this test is where all the web browser event handling
            ' code appears in this sub.

            ' SKIP all processing for -> genmBrowserType.OTHER_SHDOCVW_CONTROL
            ' because it is a FREE FORMAT HTML PAGE with no defined DOM Tree

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, "Cookie(" & CStr(Me.mintCookie) & ") -> Unsupported BrowserType(" & Me.mvenmBrowserType.ToString & ") -> Abort", , genmTraceLineColor.BLACK)

                End If

            End If

        Else
            If Not Me.mvenmLocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.Handled Then
                If Me.mvenmLocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.Idle Then
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("+--")
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mvenmLocalBrowserStatus = " & Me.mvenmLocalBrowserStatus.ToString & " -> Change To -> DetectedOtherEvent", 1)

                        End If

                    End If

                    Me.mvenmLocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.DetectedOtherEvent

                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("+--")

                        End If

                    End If

                End If

            End If

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    With mobjDiagnostics
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This CBrowser -> BrowserType(" & Me.mvenmBrowserType.ToString & ")", 1)

                        If IsNumeric(Me.mstrKey) Then
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This CBrowser -> Key(" & Hex(CInt(Me.mstrKey)) & ") -> Cookie(" & CStr(Me.mintCookie) & ") -> IEServer(" & Hex(Me.mhwndIEServer.ToInt32) & ") -> IEFrameTab(" & Hex(Me.mhwndIEFrameTab.ToInt32) & ") -> MainIEFrame(" & Hex(Me.mhwndMainIEFrame.ToInt32) & ") -> TopParentWindow(" & Hex(Me.mhwndTopParentWindow.ToInt32) & ")", 1)
                        Else
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This CBrowser -> Key(" & Me.mstrKey & ") -> Cookie(" & CStr(Me.mintCookie) & ") -> IEServer(" & Hex(Me.mhwndIEServer.ToInt32) & ") -> IEFrameTab(" & Hex(Me.mhwndIEFrameTab.ToInt32) & ") -> MainIEFrame(" & Hex(Me.mhwndMainIEFrame.ToInt32) & ") -> TopParentWindow(" & Hex(Me.mhwndTopParentWindow.ToInt32) & ")", 1)
                        End If

                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjWebBrowser.ReadyState = " & Me.GetReadyStateString(Me.mobjWebBrowser.ReadyState), 1)
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjWebBrowser.Busy = " & CStr(Me.mobjWebBrowser.Busy), 1)

                        ' The casts run only inside the trace block, so with tracing off ppDisp is
                        ' never read.
                        objWebBrowser = CType(ppDisp, SHDocVw.WebBrowser)

                        If Not objWebBrowser Is Nothing Then
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "ppDisp succesfully casted to -> SHDocVw.WebBrowser", 1)
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIncomingWebBrowser.ReadyState = " & Me.GetReadyStateString(objWebBrowser.ReadyState), 1)
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIncomingWebBrowser.Busy = " & CStr(objWebBrowser.Busy), 1)

                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIncomingWebBrowser.LocationName = '" & objWebBrowser.LocationName & "'", 2)
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIncomingWebBrowser.LocationURL = '" & objWebBrowser.LocationURL & "'", 2)

                            If Not objWebBrowser.Document Is Nothing Then
                                strWebBrowserType = TypeName(objWebBrowser.Document)
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "TypeName(objIncomingWebBrowser.Document) = '" & strWebBrowserType & "'", 1)
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIncomingWebBrowser.Document.URL = '" & CType(objWebBrowser.Document, mshtml.HTMLDocument).url & "'", 2)
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIncomingWebBrowser.Document.nameProp = '" & CType(objWebBrowser.Document, mshtml.HTMLDocument).nameProp & "'", 2)
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIncomingWebBrowser.Document.Frames.Name = '" & mobjTargetBrowserHelper.GetFrameName(CType(objWebBrowser.Document, mshtml.HTMLDocument)) & "'", 2)
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIncomingWebBrowser.Document.domain = '" & CType(objWebBrowser.Document, mshtml.HTMLDocument).domain & "'", 2)

                            Else
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIncomingWebBrowser.Document Is Nothing", 1)

                            End If

                        Else
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Failed to cast ppDisp to SHDocVw.WebBrowser -> Try casting ppDisp to SHDocVw.InternetExplorer", 1)

                            objInternetExplorer = CType(ppDisp, SHDocVw.InternetExplorer)

                            If Not objInternetExplorer Is Nothing Then
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "ppDisp succesfully casted to -> SHDocVw.InternetExplorer", 1)
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIE.ReadyState = " & Me.GetReadyStateString(objInternetExplorer.ReadyState), 1)
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIE.Busy = " & CStr(objInternetExplorer.Busy), 1)

                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIE.LocationName = '" & objInternetExplorer.LocationName & "'", 2)
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIE.LocationURL = '" & objInternetExplorer.LocationURL & "'", 2)

                                If Not objInternetExplorer.Document Is Nothing Then
                                    strWebBrowserType = TypeName(objInternetExplorer.Document)
                                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "TypeName(objIE.Document) = '" & strWebBrowserType & "'", 1)
                                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIE.Document.URL = '" & CType(objInternetExplorer.Document, mshtml.HTMLDocument).url & "'", 2)
                                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIE.Document.nameProp = '" & CType(objInternetExplorer.Document, mshtml.HTMLDocument).nameProp & "'", 2)
                                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIE.Document.Frames.Name = '" & mobjTargetBrowserHelper.GetFrameName(CType(objInternetExplorer.Document, mshtml.HTMLDocument)) & "'", 2)
                                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIE.Document.domain = '" & CType(objInternetExplorer.Document, mshtml.HTMLDocument).domain & "'", 2)

                                Else
                                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objIE.Document Is Nothing", 1)

                                End If

                            Else
                                .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Failed to cast ppDisp to SHDocVw.InternetExplorer", 1)

                            End If

                        End If

                    End With

                End If

            End If

        End If

        On Error Resume Next

        objWebBrowser = Nothing
        objInternetExplorer = Nothing

        If mobjDiagnostics Is Nothing Then
            Exit Sub

        Else
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, "Cookie(" & CStr(Me.mintCookie) & ")", , genmTraceLineColor.BLACK)

            End If

            Exit Sub

        End If

ErrorHandler:
        Dim erroffset As Integer = Err.Number
        Dim errmsg As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), erroffset, errmsg)

            End If

        End If

        Resume Next

    End Sub

    ''' <summary>
    ''' Detects the last progress event of a load: ReadyState complete, Busy False, and Progress and
    ''' ProgressMax both 0. That final event turns DocumentComplete into Handled and any other
    ''' status into FinalProgressChange. Any other progress event only moves Idle to
    ''' DetectedOtherEvent.
    ''' </summary>
    Private Sub HandleProgressChange(ByVal Progress As Integer, ByVal ProgressMax As Integer, intWebBrowserEventThreadID As Integer)

        On Error GoTo ErrorHandler

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, "Cookie(" & CStr(Me.mintCookie) & ") -> Thread = " & System.Threading.Thread.CurrentThread.GetApartmentState.ToString, , genmTraceLineColor.BLACK)

            End If

        End If

        If Me.mvenmBrowserType = GalvoTra.genmBrowserType.OTHER_SHDOCVW_CONTROL Or _
            Me.mvenmBrowserType = GalvoTra.genmBrowserType.UNDEFINED Then
            ' Inside the ELSE part of this test is where all the web browser event handling
            ' code appears in this sub.

            ' SKIP all processing for -> genmBrowserType.OTHER_SHDOCVW_CONTROL
            ' because it is a FREE FORMAT HTML PAGE with no defined DOM Tree

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, "Cookie(" & CStr(Me.mintCookie) & ") -> Unsupported BrowserType(" & Me.mvenmBrowserType.ToString & ") -> Abort", , genmTraceLineColor.BLACK)

                End If

            End If

        Else
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    With mobjDiagnostics
                        If IsNumeric(Me.mstrKey) Then
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This CBrowser -> Key(" & Hex(CInt(Me.mstrKey)) & ") -> Cookie(" & CStr(Me.mintCookie) & ") -> IEServer(" & Hex(Me.mhwndIEServer.ToInt32) & ") -> IEFrameTab(" & Hex(Me.mhwndIEFrameTab.ToInt32) & ") -> MainIEFrame(" & Hex(Me.mhwndMainIEFrame.ToInt32) & ") -> TopParentWindow(" & Hex(Me.mhwndTopParentWindow.ToInt32) & ")", 1)
                        Else
                            .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This CBrowser -> Key(" & Me.mstrKey & ") -> Cookie(" & CStr(Me.mintCookie) & ") -> IEServer(" & Hex(Me.mhwndIEServer.ToInt32) & ") -> IEFrameTab(" & Hex(Me.mhwndIEFrameTab.ToInt32) & ") -> MainIEFrame(" & Hex(Me.mhwndMainIEFrame.ToInt32) & ") -> TopParentWindow(" & Hex(Me.mhwndTopParentWindow.ToInt32) & ")", 1)
                        End If

                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjWebBrowser.ReadyState = " & Me.GetReadyStateString(Me.mobjWebBrowser.ReadyState), 1)
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjWebBrowser.Busy = " & CStr(Me.mobjWebBrowser.Busy), 1)

                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "intProgress = " & CStr(Progress), 1)
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "intProgressMax = " & CStr(ProgressMax), 1)

                    End With

                End If

            End If

            If Not Me.mvenmLocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.Handled Then
                ' Example: a ProgressChange of (0, 0) while mobjWebBrowser is READYSTATE_COMPLETE
                ' and not Busy counts as final; (1000, 10000), or a busy browser, does not.
                ' AndAlso skips the Busy read when the state is not complete.
                If Me.mobjWebBrowser.ReadyState = SHDocVw.tagREADYSTATE.READYSTATE_COMPLETE AndAlso _
                    Me.mobjWebBrowser.Busy = False AndAlso Progress = 0 And ProgressMax = 0 Then
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("+--")

                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Detected LAST ProgressChange Event", 1)

                        End If

                    End If

                    ' DocumentComplete already arrived for this load, so this final progress event
                    ' completes the pair.
                    If Me.mvenmLocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.DocumentComplete Then
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mvenmLocalBrowserStatus = " & Me.mvenmLocalBrowserStatus.ToString & " -> Change To -> Handled", 1)

                            End If

                        End If

                        Me.mvenmLocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.Handled

                    Else
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mvenmLocalBrowserStatus = " & Me.mvenmLocalBrowserStatus.ToString & " -> Change To -> FinalProgressChange", 1)

                            End If

                        End If

                        ' The final progress event came first; HandleDocumentComplete will find
                        ' FinalProgressChange and set Handled.
                        Me.mvenmLocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.FinalProgressChange

                    End If

                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceDivider("+--")

                        End If

                    End If

                Else
                    ' A non-final event can only move Idle, so progress during a load cannot undo
                    ' DocumentComplete or FinalProgressChange.
                    If Me.mvenmLocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.Idle Then
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceDivider("+--")
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mvenmLocalBrowserStatus = " & Me.mvenmLocalBrowserStatus.ToString & " -> Change To -> DetectedOtherEvent", 1)

                            End If

                        End If

                        Me.mvenmLocalBrowserStatus = GalvoTra.genmLocalBrowserStatus.DetectedOtherEvent

                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceDivider("+--")

                            End If

                        End If

                    End If

                End If

            End If

        End If

        On Error Resume Next

        If mobjDiagnostics Is Nothing Then
            Exit Sub

        Else
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, "Cookie(" & CStr(Me.mintCookie) & ")", , genmTraceLineColor.BLACK)

            End If

            Exit Sub

        End If

ErrorHandler:
        Dim erroffset As Integer = Err.Number
        Dim errmsg As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), erroffset, errmsg)

            End If

        End If

        Resume Next

    End Sub

    ''' <summary>
    ''' Unsubscribes the eight handlers that InitializeWebBrowserEventHandlers subscribes.
    ''' </summary>
    Private Sub RemoveWebBrowserEventHandlers()
        ' RemoveHandler for a delegate that is not subscribed has no effect, so this can run
        ' before the first InitializeWebBrowserEventHandlers call; Dispose relies on it to drop
        ' this object's delegates from the handler object.
        RemoveHandler mobjWebBrowserEventHandler.BeforeNavigate2, AddressOf HandleBeforeNavigate2
        RemoveHandler mobjWebBrowserEventHandler.DocumentComplete, AddressOf HandleDocumentComplete
        RemoveHandler mobjWebBrowserEventHandler.DownloadBegin, AddressOf HandleDownloadBegin
        RemoveHandler mobjWebBrowserEventHandler.DownloadComplete, AddressOf HandleDownloadComplete
        RemoveHandler mobjWebBrowserEventHandler.FileDownload, AddressOf HandleFileDownload
        RemoveHandler mobjWebBrowserEventHandler.NavigateComplete2, AddressOf HandleNavigateComplete2
        RemoveHandler mobjWebBrowserEventHandler.NewWindow2, AddressOf HandleNewWindow2
        RemoveHandler mobjWebBrowserEventHandler.ProgressChange, AddressOf HandleProgressChange
    End Sub

    ''' <summary>
    ''' Subscribes the eight handlers, then registers each event type with
    ''' mobjWebBrowserEventHandler. The set must match RemoveWebBrowserEventHandlers, which Dispose
    ''' also calls. It runs again on every non-Nothing WebBrowser assignment.
    ''' </summary>
    Public Sub InitializeWebBrowserEventHandlers()

        On Error GoTo ErrorHandler

        ' Removing first means that after any number of calls, each handler is subscribed once.
        Call RemoveWebBrowserEventHandlers()

        AddHandler mobjWebBrowserEventHandler.BeforeNavigate2, AddressOf HandleBeforeNavigate2
        AddHandler mobjWebBrowserEventHandler.DocumentComplete, AddressOf HandleDocumentComplete
        AddHandler mobjWebBrowserEventHandler.DownloadBegin, AddressOf HandleDownloadBegin
        AddHandler mobjWebBrowserEventHandler.DownloadComplete, AddressOf HandleDownloadComplete
        AddHandler mobjWebBrowserEventHandler.FileDownload, AddressOf HandleFileDownload
        AddHandler mobjWebBrowserEventHandler.NavigateComplete2, AddressOf HandleNavigateComplete2
        AddHandler mobjWebBrowserEventHandler.NewWindow2, AddressOf HandleNewWindow2
        AddHandler mobjWebBrowserEventHandler.ProgressChange, AddressOf HandleProgressChange

        ' The AddHandler lines only connect .NET delegates; these calls register each of the same
        ' eight event types with the handler object itself, in a different order from the list
        ' above.
        mobjWebBrowserEventHandler.AddEventHandler(genmWebBrowserEventType.BeforeNavigate2)
        mobjWebBrowserEventHandler.AddEventHandler(genmWebBrowserEventType.NewWindow2)
        mobjWebBrowserEventHandler.AddEventHandler(genmWebBrowserEventType.DocumentComplete)
        mobjWebBrowserEventHandler.AddEventHandler(genmWebBrowserEventType.NavigateComplete2)
        mobjWebBrowserEventHandler.AddEventHandler(genmWebBrowserEventType.ProgressChange)
        mobjWebBrowserEventHandler.AddEventHandler(genmWebBrowserEventType.DownloadBegin)
        mobjWebBrowserEventHandler.AddEventHandler(genmWebBrowserEventType.DownloadComplete)
        mobjWebBrowserEventHandler.AddEventHandler(genmWebBrowserEventType.FileDownload)

        On Error Resume Next

        Return

ErrorHandler:
        Dim erroffset As Integer = Err.Number
        Dim errmsg As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), erroffset, errmsg)

            End If

        End If

        Resume Next

    End Sub

#Region "Custom Events"


    ''' <summary>
    ''' Signature of FTError; it matches the collection's FTError, so the relay passes the four
    ''' values unchanged.
    ''' </summary>
    Public Delegate Sub FTErrorEventHandler(ByVal strMsg As String, _
                                            ByVal strMsgTitle As String, _
                                            ByVal intErrNum As Integer, _
                                            ByVal intFlags As Integer)

    ''' <summary>
    ''' Handles works because mobjHTMLDocs is declared WithEvents; the subscription follows the
    ''' field, so once Dispose sets it to Nothing no more errors are relayed.
    ''' </summary>
    Private Sub mobjHTMLDocs_FTError(ByVal strMsg As String, _
                                     ByVal strMsgTitle As String, _
                                     ByVal intErrNum As Integer, _
                                     ByVal intFlags As Integer) Handles mobjHTMLDocs.FTError

        ' We need to simply relay the event to the higher level (FTControls.dll)

        On Error GoTo ErrorHandler

        RaiseEvent FTError(strMsg, strMsgTitle, intErrNum, intFlags)

        On Error Resume Next

        Return

ErrorHandler:
        Dim erroffset As Integer = Err.Number
        Dim errmsg As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), erroffset, errmsg)

            End If

        End If

        Resume Next

    End Sub

    Public Delegate Sub RefindHwndIEServerHandler(ByVal hwndFrameTab As System.IntPtr)

    ''' <summary>
    ''' Relays the frame tab handle unchanged. HwndIEServer is not updated here; that is left to
    ''' whoever handles RefindHwndIEServer.
    ''' </summary>
    Private Sub mobjHTMLDocs_RefindHwndIEServer(ByVal hwndFrameTab As System.IntPtr) Handles mobjHTMLDocs.RefindHwndIEServer

        ' 1.  Signal to upper level code (FTControls.dll) to handle the task of finding and
        '     updating the new hwndIEServer handle on the CHTMLBrowser object that reads
        '     "FTBrowser.CBrowser" object (mclsFTBrowser).
        '
        '     Since a new "hwndIEServer" is being created from the child frame tab that has
        '     been cloned from the previously handled window hwndIEFrameTab:
        '
        '         CBrowser -> hwndIEFrameTab --> "New" child frame tab located
        '
        '         CBrowser -> hwndIEServer --> New child frame tab's CBrowser -> hwndIEServer window handle

        On Error GoTo ErrorHandler

        '2.  Next, in the current thread, signal to upper level code that the
        '    "mobjJetScript.Hwnd_IEServer" variable (local var to CJetScript object) is no longer 
        '    a valid handle and needs to be updated by the higher level code.

        RaiseEvent RefindHwndIEServer(hwndFrameTab)

        On Error Resume Next

        Return

ErrorHandler:
        Dim erroffset As Integer = Err.Number
        Dim errmsg As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), erroffset, errmsg)

            End If

        End If

        Resume Next

    End Sub

#End Region

End Class
