' Shared session state exposed to COM: the core object, the HTML element currently targeted and
' its screen rectangle, the operation mode, executable and license details, and flags for
' targeting and focus-event behaviour. The constructor sets defaults and asks CWin32Helper for the
' local IP address and the IE version. Most members are plain field-backed properties with no
' validation or change notification. Of the three events, OpModeChanged is raised only by
' SetOperationMode and never by the OpMode setter. The other two are raised only through the
' public RaiseEvent_ wrapper methods, so code outside the class can fire them for this object's
' listeners.
Option Strict On
Option Explicit On
Option Compare Binary

Imports mshtml
Imports GalvoTra
Imports FTWin32

<ComClass()> _
Public Class CSessionSettings

    Public Event OpModeChanged()
    ''' <summary>
    ''' Both parameters are ByRef, so a handler can replace the element or rectangle reference seen
    ''' by the code that called RaiseEvent_RecordBrowserClickAction.
    ''' </summary>
    Public Event RecordBrowserClickAction(ByRef objClickedElem As IHTMLElement, ByRef objClickedElemScreenRect As CRect)
    Public Event ClearCurrentTargetElem()

    ' ******************************************************
    ' Properties:

    Private mobjCore As CCore
    Public Property Core() As CCore
        Get
            Core = mobjCore
        End Get
        Set(value As CCore)
            mobjCore = value
        End Set
    End Property


    ''' <summary>
    ''' Only stored here; ClearCurrentTargetElem does not reset it, and the event is left for
    ''' listeners to act on.
    ''' </summary>
    Private mobjCurrentTargetElem As IHTMLElement
    Public Property CurrentTargetElem() As IHTMLElement
        Get
            CurrentTargetElem = mobjCurrentTargetElem
        End Get
        Set(value As IHTMLElement)
            mobjCurrentTargetElem = value
        End Set
    End Property


    Private mobjCurrentTargetElemRect As CRect
    Public Property CurrentTargetElemRect() As CRect
        Get
            CurrentTargetElemRect = mobjCurrentTargetElemRect
        End Get
        Set(value As CRect)
            mobjCurrentTargetElemRect = value
        End Set
    End Property


    Private mblnFoxtrotIsStarting As Boolean
    Public Property FoxtrotIsStarting() As Boolean
        Get
            FoxtrotIsStarting = mblnFoxtrotIsStarting
        End Get
        Set(value As Boolean)
            mblnFoxtrotIsStarting = value
        End Set
    End Property


    Private mvenmOpMode As genmOpMode
    ''' <summary>
    ''' Assigning through this setter changes the mode silently; use SetOperationMode when listeners
    ''' must hear of the change.
    ''' </summary>
    Public Property OpMode() As genmOpMode
        Get
            OpMode = mvenmOpMode
        End Get
        Set(value As genmOpMode)
            mvenmOpMode = value
        End Set
    End Property


    Private mblnDemoMode As Boolean
    Public Property DemoMode() As Boolean
        Get
            DemoMode = mblnDemoMode
        End Get
        Set(value As Boolean)
            mblnDemoMode = value
        End Set
    End Property


    Private mstrLocalIPAddress As String
    Public Property LocalIPAddress() As String
        Get
            LocalIPAddress = mstrLocalIPAddress
        End Get
        Set(value As String)
            mstrLocalIPAddress = value
        End Set
    End Property


    Private mstrLicensePath As String
    Public Property LicensePath() As String
        Get
            LicensePath = mstrLicensePath
        End Get
        Set(value As String)
            mstrLicensePath = value
        End Set
    End Property


    Private mhwndFTAppHandle As IntPtr
    Public Property FTAppHandle() As IntPtr
        Get
            FTAppHandle = mhwndFTAppHandle
        End Get
        Set(value As IntPtr)
            mhwndFTAppHandle = value
        End Set
    End Property


    Private mstrExePath As String
    Public Property ExePath() As String
        Get
            ExePath = mstrExePath
        End Get
        Set(value As String)
            mstrExePath = value
        End Set
    End Property


    Private mintExeVersionMajor As Integer
    Public Property ExeVersionMajor() As Integer
        Get
            ExeVersionMajor = mintExeVersionMajor
        End Get
        Set(value As Integer)
            mintExeVersionMajor = value
        End Set
    End Property


    Private mintExeVersionMinor As Integer
    Public Property ExeVersionMinor() As Integer
        Get
            ExeVersionMinor = mintExeVersionMinor
        End Get
        Set(value As Integer)
            mintExeVersionMinor = value
        End Set
    End Property


    Private mintExeVersionRevision As Integer
    Public Property ExeVersionRevision() As Integer
        Get
            ExeVersionRevision = mintExeVersionRevision
        End Get
        Set(value As Integer)
            mintExeVersionRevision = value
        End Set
    End Property


    Private mblnExeVersionPreRelease As Boolean
    Public Property ExeVersionPreRelease() As Boolean
        Get
            ExeVersionPreRelease = mblnExeVersionPreRelease
        End Get
        Set(value As Boolean)
            mblnExeVersionPreRelease = value
        End Set
    End Property


    Private mblnSilentMode As Boolean
    Public Property SilentMode() As Boolean
        Get
            SilentMode = mblnSilentMode
        End Get
        Set(value As Boolean)
            mblnSilentMode = value
        End Set
    End Property


    Private mstrProductKey As String
    Public Property ProductKey() As String
        Get
            ProductKey = mstrProductKey
        End Get
        Set(value As String)
            mstrProductKey = value
        End Set
    End Property


    Private mstrFoxtrotVersion As String
    Public Property FoxtrotVersion() As String
        Get
            FoxtrotVersion = mstrFoxtrotVersion
        End Get
        Set(value As String)
            mstrFoxtrotVersion = value
        End Set
    End Property


    Private mintSessionHistoryID As Integer
    Public Property SessionHistoryID() As Integer
        Get
            SessionHistoryID = mintSessionHistoryID
        End Get
        Set(value As Integer)
            mintSessionHistoryID = value
        End Set
    End Property


    Private mblnEditingMouseSequence As Boolean
    Public Property EditingMouseSequence() As Boolean
        Get
            EditingMouseSequence = mblnEditingMouseSequence
        End Get
        Set(value As Boolean)
            mblnEditingMouseSequence = value
        End Set
    End Property


    Private mstrAppExeName As String
    Public Property AppExeName() As String
        Get
            Return mstrAppExeName
        End Get
        Set(value As String)
            mstrAppExeName = value
        End Set
    End Property


    Private mblnUseFocusEventToGetIEHwnd As Boolean
    Public Property UseFocusEventToGetIEHwnd() As Boolean
        Get
            UseFocusEventToGetIEHwnd = mblnUseFocusEventToGetIEHwnd
        End Get
        Set(value As Boolean)
            mblnUseFocusEventToGetIEHwnd = value
        End Set
    End Property


    Private mhwndElementsIEWnd As IntPtr
    Public Property ElementsIEWndHandle() As IntPtr
        Get
            ElementsIEWndHandle = mhwndElementsIEWnd
        End Get
        Set(value As IntPtr)
            mhwndElementsIEWnd = value
        End Set
    End Property


    Private mblnUseFocusEventToGetElemScreenRect As Boolean
    Public Property UseFocusEventToGetElemScreenRect() As Boolean
        Get
            UseFocusEventToGetElemScreenRect = mblnUseFocusEventToGetElemScreenRect
        End Get
        Set(value As Boolean)
            mblnUseFocusEventToGetElemScreenRect = value
        End Set
    End Property


    ''' <summary>
    ''' Has no setter: the one CRect is created in the constructor, and callers change its contents
    ''' through the returned reference.
    ''' </summary>
    Private mobjElementsScreenRect As CRect
    Public ReadOnly Property ElementsScreenRect() As CRect
        Get
            ElementsScreenRect = mobjElementsScreenRect
        End Get
    End Property


    Private mblnUseFocusEventToGetBrowserType As Boolean
    Public Property UseFocusEventToGetBrowserType() As Boolean
        Get
            UseFocusEventToGetBrowserType = mblnUseFocusEventToGetBrowserType
        End Get
        Set(value As Boolean)
            mblnUseFocusEventToGetBrowserType = value
        End Set
    End Property


    Private mvenmElementsBrowserType As genmBrowserType
    Public Property ElementsBrowserType() As genmBrowserType
        Get
            ElementsBrowserType = mvenmElementsBrowserType
        End Get
        Set(value As genmBrowserType)
            mvenmElementsBrowserType = value
        End Set
    End Property


    ' If true, a target operation is being performed.
    Private mblnTargeting As Boolean
    Public Property Targeting() As Boolean
        Get
            Targeting = mblnTargeting
        End Get
        Set(value As Boolean)
            mblnTargeting = value
        End Set
    End Property

    Private mblnMouseSequenceTargeting As Boolean
    Public Property MouseSequenceTargeting() As Boolean
        Get
            MouseSequenceTargeting = mblnMouseSequenceTargeting
        End Get
        Set(value As Boolean)
            mblnMouseSequenceTargeting = value
        End Set
    End Property

    Private mblnFoundTargetElem As Boolean
    Public Property FoundTargetElem() As Boolean
        Get
            FoundTargetElem = mblnFoundTargetElem
        End Get
        Set(value As Boolean)
            mblnFoundTargetElem = value
        End Set
    End Property


    Private mblnWaitingForFirstLeftMouseUpWhileTargeting As Boolean
    Public Property WaitingForFirstLeftMouseUpWhileTargeting() As Boolean
        Get
            WaitingForFirstLeftMouseUpWhileTargeting = mblnWaitingForFirstLeftMouseUpWhileTargeting
        End Get
        Set(value As Boolean)
            mblnWaitingForFirstLeftMouseUpWhileTargeting = value
        End Set
    End Property


    Private mblnAlvitroBuild As Boolean
    Public Property AlvitroBuild() As Boolean
        Get
            AlvitroBuild = mblnAlvitroBuild
        End Get
        Set(value As Boolean)
            mblnAlvitroBuild = value
        End Set
    End Property


    Private mvenmDefaultHTMLDocumentClassType As genmHTMLDocumentClassType
    Public Property DefaultHTMLDocumentClassType() As genmHTMLDocumentClassType
        Get
            DefaultHTMLDocumentClassType = mvenmDefaultHTMLDocumentClassType
        End Get
        Set(value As genmHTMLDocumentClassType)
            mvenmDefaultHTMLDocumentClassType = value
        End Set
    End Property


    Private mintIEVersion As Integer
    Public Property IEVersion() As Integer
        Get
            IEVersion = mintIEVersion
        End Get
        Set(value As Integer)
            mintIEVersion = value
        End Set
    End Property

    ''' <summary>
    ''' If any call in the Try block throws, the assignments after it are skipped and the exception
    ''' is swallowed. For example, a failure in GetLocalIPAddress leaves IEVersion at 0 and
    ''' DefaultHTMLDocumentClassType at its zero value rather than ScriptTargeting.
    ''' </summary>
    Public Sub New()

        Dim objWin32Helper As CWin32Helper

        Try

            objWin32Helper = New CWin32Helper

            ' Created up front so CurrentTargetElemRect is not Nothing before any target is found.
            mobjCurrentTargetElemRect = New CRect
            mblnFoxtrotIsStarting = False
            ' Zero is the enum's default value; SetOperationMode compares against it, so the first
            ' call with any other mode raises OpModeChanged.
            mvenmOpMode = 0
            mblnEditingMouseSequence = False
            ' Resolved once at construction; later changes to the machine's address are not picked
            ' up unless LocalIPAddress is assigned.
            mstrLocalIPAddress = objWin32Helper.GetLocalIPAddress(genmIPAddressTypes.gintIPAddressType_Local)
            mintIEVersion = objWin32Helper.GetIEVersion()
            mblnUseFocusEventToGetElemScreenRect = False
            mobjElementsScreenRect = New CRect
            mblnUseFocusEventToGetIEHwnd = False
            mhwndElementsIEWnd = IntPtr.Zero
            mblnTargeting = False
            mblnMouseSequenceTargeting = False
            mblnFoundTargetElem = False
            mblnUseFocusEventToGetBrowserType = False
            mvenmElementsBrowserType = 0
            ' The only non-zero enum default; GetDefaultHTMLDocumentClassTypeAsString reports this
            ' member's name until the property is reassigned.
            mvenmDefaultHTMLDocumentClassType = genmHTMLDocumentClassType.gintHTMLDocumentClass_ScriptTargeting
            mblnWaitingForFirstLeftMouseUpWhileTargeting = False

        Catch ex As Exception

        Finally

            ' Runs on success and on failure, so the helper reference is always dropped when the
            ' constructor ends.
            objWin32Helper = Nothing

        End Try

    End Sub


    ''' <summary>
    ''' Enum.ToString returns the member name, such as "gintHTMLDocumentClass_ScriptTargeting" for
    ''' the default. A value that matches no member comes back as its number in text form.
    ''' </summary>
    Public Function GetDefaultHTMLDocumentClassTypeAsString() As String

        On Error GoTo ErrHandler

        GetDefaultHTMLDocumentClassTypeAsString = mvenmDefaultHTMLDocumentClassType.ToString()

NormalExit:

        ' Turning on Resume Next before the exit means nothing after this point can raise out of
        ' the function.
        On Error Resume Next
        Exit Function

ErrHandler:

        Dim lngErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description

        ' The error is recorded only in locals and then skipped. If the assignment failed, the
        ' function returns Nothing, because no result was set.
        Resume Next

    End Function


    Public Function GetHTMLDocumentClassTypeAsString(ByVal venmHTMLDocumentClassType As genmHTMLDocumentClassType) As String

        On Error GoTo ErrHandler

        ' Presetting the result means a failure in ToString returns an empty string instead of
        ' Nothing.
        GetHTMLDocumentClassTypeAsString = ""
        GetHTMLDocumentClassTypeAsString = venmHTMLDocumentClassType.ToString()

NormalExit:

        On Error Resume Next
        Exit Function

ErrHandler:

        Dim lngErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description

        Resume Next

    End Function


    ''' <summary>
    ''' Gives outside code a way to raise ClearCurrentTargetElem, since an event can only be raised
    ''' from inside its own class.
    ''' </summary>
    Public Sub RaiseEvent_ClearCurrentTargetElem()

        On Error GoTo ErrHandler

        RaiseEvent ClearCurrentTargetElem()

NormalExit:

        Exit Sub

ErrHandler:

        ' An exception thrown by a handler lands here, is captured in locals only and is then
        ' dropped. Handlers later in the invocation list are not called.
        Dim lngErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description

    End Sub


    ''' <summary>
    ''' The ByRef arguments are passed straight through, so any reference a handler assigns reaches
    ''' this method's caller.
    ''' </summary>
    Public Sub RaiseEvent_RecordBrowserClickAction(ByRef objClickedElem As IHTMLElement, ByRef objClickedElemScreenRect As CRect)

        On Error GoTo ErrHandler

        RaiseEvent RecordBrowserClickAction(objClickedElem, objClickedElemScreenRect)

NormalExit:

        Exit Sub

ErrHandler:

        Dim lngErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description

    End Sub


    Public Sub SetOperationMode(ByVal venmOpMode As genmOpMode, ByVal blnRaiseEvent As Boolean)

        On Error GoTo ErrHandler

        ' Setting the current mode again is a no-op: the field is untouched and no event fires,
        ' whatever blnRaiseEvent is.
        If venmOpMode <> mvenmOpMode Then

            mvenmOpMode = venmOpMode
            ' The field is updated before the event, so handlers reading OpMode see the new mode.
            ' Passing False changes the mode without notifying anyone.
            If blnRaiseEvent = True Then RaiseEvent OpModeChanged()

        End If

NormalExit:

        Exit Sub

ErrHandler:

        ' A failure in an OpModeChanged handler is swallowed here; the new mode stays stored,
        ' because the assignment ran first.
        Dim lngErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description

    End Sub


End Class
