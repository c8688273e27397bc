' Collects diagnostic trace lines in a CDiagTraceItems collection and, unless the trace is
' virtual, appends each line to a text log file as it arrives. StartTrace should run first: it
' resets counters, chooses virtual or file mode, writes the file header and banner, and switches
' tracing on. The enter, exit, error, divider and HLLAPI helpers all pass their text to
' AddTraceItem or AddTraceItem_Legacy, which do nothing while tracing is off. Those two split long
' text into 254-character pieces, store each piece, and write it to the file with indentation.
' WriteDiagnosticTrace later replays the whole collection to a chosen file with optional columns,
' and StopTrace switches tracing off and by default clears the collection. The element-trace
' methods store nothing themselves and only raise events for subscribers.
#Region "Imports Statements"
Option Explicit On

Imports System.ComponentModel
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.Cursor

Imports FTCollection
Imports GalvoTra

Imports mshtml
#End Region

''' <summary>
'''     Class Module: CDiag
''' </summary>
<ComClass()>
Public Class CDiag
   Implements IDisposable

#Region "Private Class Scoped Module Level Variables"
   ''' <summary>
   ''' The collection that holds every trace line. AddTraceItem writes to it, while
   ''' WriteDiagnosticTrace and Debug_DumpDiagnosticTrace read it back. Clear empties it and Dispose
   ''' disposes it. Both constructors create it, and it can be swapped through TraceItems.
   ''' </summary>
   Private mobjTraceItems As CDiagTraceItems = Nothing
#End Region

#Region "Internal Class Scoped Module Level Variables"
   Private mobjFSO As System.IO.FileStream
   Private mobjHelper As CHelper

   ''' <summary>
   ''' Master gate for tracing: while it is False, AddTraceItem and AddTraceItem_Legacy return
   ''' without storing or writing anything. StartTrace sets it True and StopTrace sets it False.
   ''' IsTraceOn can also change it directly, which skips the file header that StartTrace writes.
   ''' </summary>
   Private mblnTraceOn As Boolean = False
   Private mblnLogHookedMsgs As Boolean

   ''' <summary>
   ''' Target file for live logging. Both constructors set it from CHelper.GetLocalExePath.
   ''' StartTrace replaces it with the trimmed caller path, or with an empty string in virtual mode.
   ''' Lines are appended only when a file already exists at this path.
   ''' </summary>
   Private mstrLogPath As String
   ''' <summary>
   ''' Running count of stored trace pieces, raised by one for each 254-character piece added.
   ''' StartTrace resets it to zero unless told to keep it, and Copy carries it over from another
   ''' instance.
   ''' </summary>
   Private mintLineNumber As Int32

   ''' <summary>
   ''' When False, AddTraceDivider returns at once, so divider rows are left out of both the
   ''' collection and the file.
   ''' </summary>
   Private mblnLogTraceDividers As Boolean
   ''' <summary>
   ''' Suppresses the message box in which StartTrace names the log file; no other method here reads
   ''' it.
   ''' </summary>
   Private mblnSilentMode As Boolean
   Private mblnLogEmulatorDetection As Boolean

   ''' <summary>
   ''' No method in this class reads these on-click settings, nor the mouse, focus and target-trace
   ''' flags below. Those that have properties are exposed for other code. The constructors set all
   ''' three on-click return settings to Ignore.
   ''' </summary>
   Private mblnOverrideHTMLDocOnClickEvent As Boolean
   Private mblnProcessHTMLDocOnClickEvent As Boolean
   Private mvenmOnClick_FunctReturnValue As genmEventHandlerProperty
   Private mvenmOnClick_Event_CancelBubble As genmEventHandlerProperty
   Private mvenmOnClick_Event_returnValue As genmEventHandlerProperty

   Private mblnApplyBypassMouseOptions As Boolean
   Private mintMillisecondDelayBeforeMouseDown As Integer
   Private mintMillisecondDelayBeforeMouseUp As Integer
   Private mintMillisecondDelayBeforeClick As Integer

   Private mblnDisplayBypassMouseEventsInStatusBar As Boolean
   Private mblnUseCHTMLDocWithOnClick As Boolean

   Private mblnApplyDelayInsideMouseDown As Boolean
   Private mintMillisecondDelayInsideMouseDown As Integer
   Private mblnApplyDelayInsideMouseUp As Boolean
   Private mintMillisecondDelayInsideMouseUp As Integer


   Private mblnIncludeTargetSearchTrace As Boolean
   Private mblnIncludeDetailedTargetInfo As Boolean

   Private mblnFireOnMouseDownEvent As Boolean
   Private mblnFireOnMouseUpEvent As Boolean

   Private mblnIncludeSendDataKeyboardTrace As Boolean
   Private mblnIncludeWaitUntilBrowserIsReadyTrace As Boolean

   Private mblnUseCHTMLDocWithOnFocus As Boolean

   ' Is this a virtual log...or one being output to a file
   Private mblnVirtual As Boolean
   ''' <summary>
   ''' Stored flag that Copy transfers between instances; nothing else here reads it.
   ''' </summary>
   Private mblnFTDiagMode As Boolean

#End Region

#Region "Public Event Definitions / Declorations"
   ''' <summary>
   ''' This event is used when passing a diag trace error
   ''' to the HTMLDoc.Onclick diag capability.
   ''' </summary>
   Public Event AddHTMLElemTraceItem(
    ByVal objMethodBase As System.Reflection.MethodBase,
    ByVal strLeadDetail As String,
    ByVal objElem As IHTMLElement,
    ByVal intIndentLev As Int32,
    ByVal venmColor As genmTraceLineColor)
   ''' <summary>
   ''' Same notification as AddHTMLElemTraceItem, except that the caller is identified by module and
   ''' procedure name strings instead of a MethodBase. Only AddElemTraceItem_Legacy raises it.
   ''' </summary>
   Public Event AddHTMLElemTraceItem_Legacy(
    strModuleName As String,
    strProcedureName As String,
    strLeadDetail As String,
    objElem As IHTMLElement,
    intIndentLev As Int32,
    ByVal venmColor As genmTraceLineColor)

#End Region

   ''' <summary>
   ''' Set by the first Dispose call so that later calls skip the cleanup block.
   ''' </summary>
   Private mblnDisposedValue As Boolean

#Region "Public Class Scoped Properties"


   Public Property FireOnMouseDownEvent() As Boolean
      Get
         Return mblnFireOnMouseDownEvent
      End Get
      Set(ByVal Value As Boolean)
         mblnFireOnMouseDownEvent = Value
      End Set
   End Property
   Public Property FireOnMouseUpEvent() As Boolean
      Get
         Return mblnFireOnMouseUpEvent
      End Get
      Set(ByVal Value As Boolean)
         mblnFireOnMouseUpEvent = Value
      End Set
   End Property
   Public Property FTDiagMode() As Boolean
      Get
         Return mblnFTDiagMode
      End Get
      Set(ByVal Value As Boolean)
         mblnFTDiagMode = Value
      End Set
    End Property
   Public Property IncludeDetailedTargetInfo() As Boolean
      Get
         Return mblnIncludeDetailedTargetInfo
      End Get
      Set(ByVal Value As Boolean)
         mblnIncludeDetailedTargetInfo = Value
      End Set
   End Property
   Public Property IncludeSendDataKeyboardTrace() As Boolean
      Get
         Return mblnIncludeSendDataKeyboardTrace
      End Get
      Set(ByVal Value As Boolean)
         mblnIncludeSendDataKeyboardTrace = Value
      End Set
   End Property

   Public Property IncludeTargetSearchTrace() As Boolean
      Get
         Return mblnIncludeTargetSearchTrace
      End Get
      Set(ByVal Value As Boolean)
         mblnIncludeTargetSearchTrace = Value
      End Set
   End Property

   Public Property IncludeWaitUntilBrowserIsReadyTrace() As Boolean
      Get
         Return mblnIncludeWaitUntilBrowserIsReadyTrace
      End Get
      Set(ByVal Value As Boolean)
         mblnIncludeWaitUntilBrowserIsReadyTrace = Value
      End Set
   End Property


   ''' <summary>
   ''' Writing this turns tracing on or off without StartTrace's setup. In file mode no header is
   ''' written, and the log path stays whatever it was.
   ''' </summary>
   Public Property IsTraceOn() As Boolean
      Get
         Return mblnTraceOn
      End Get
      Set(ByVal Value As Boolean)
         mblnTraceOn = Value
      End Set
   End Property


   Public Property LineNumber() As Int32
      Get
         Return mintLineNumber
      End Get
      Set(ByVal Value As Int32)
         mintLineNumber = Value
      End Set
    End Property
   Public Property LogEmulatorDetection() As Boolean
      Get
         Return mblnLogEmulatorDetection
      End Get
      Set(ByVal Value As Boolean)
         mblnLogEmulatorDetection = Value
      End Set
   End Property
   Public Property LogHookedMsgs() As Boolean
      Get
         Return mblnLogHookedMsgs
      End Get
      Set(ByVal Value As Boolean)
         mblnLogHookedMsgs = Value
      End Set
   End Property
   ''' <summary>
   ''' Setting this does not create the file. AddTraceItem appends only to a path that already
   ''' exists, which StartTrace arranges.
   ''' </summary>
   Public Property LogPath() As String
      Get
         Return mstrLogPath
      End Get
      Set(ByVal Value As String)
         mstrLogPath = Value
      End Set
    End Property
   Public Property LogTraceDividers() As Boolean
      Get
         Return mblnLogTraceDividers
      End Get
      Set(ByVal Value As Boolean)
         mblnLogTraceDividers = Value
      End Set
   End Property
   Public Property OnClick_Event_CancelBubble() As genmEventHandlerProperty
      Get
         Return mvenmOnClick_Event_CancelBubble
      End Get
      Set(ByVal Value As genmEventHandlerProperty)
         mvenmOnClick_Event_CancelBubble = Value
      End Set
   End Property
   Public Property OnClick_Event_returnValue() As genmEventHandlerProperty
      Get
         Return mvenmOnClick_Event_returnValue
      End Get
      Set(ByVal Value As genmEventHandlerProperty)
         mvenmOnClick_Event_returnValue = Value
      End Set
   End Property
   Public Property OnClick_FunctReturnValue() As genmEventHandlerProperty
      Get
         Return mvenmOnClick_FunctReturnValue
      End Get
      Set(ByVal Value As genmEventHandlerProperty)
         mvenmOnClick_FunctReturnValue = Value
      End Set
   End Property
   Public Property OverrideHTMLDocOnClickEvent() As Boolean
      Get
         Return mblnOverrideHTMLDocOnClickEvent
      End Get
      Set(ByVal Value As Boolean)
         mblnOverrideHTMLDocOnClickEvent = Value
      End Set
   End Property
   Public Property ProcessHTMLDocOnClickEvent() As Boolean
      Get
         Return mblnProcessHTMLDocOnClickEvent
      End Get
      Set(ByVal Value As Boolean)
         mblnProcessHTMLDocOnClickEvent = Value
      End Set
    End Property

   Public Property SilentMode() As Boolean
      Get
         Return mblnSilentMode
      End Get
      Set(ByVal Value As Boolean)
         mblnSilentMode = Value
      End Set
   End Property


   ''' <summary>
   ''' Replacing the collection sends all later AddTraceItem calls to the new one. Dispose disposes
   ''' whichever collection is assigned at the time it runs.
   ''' </summary>
   Public Property TraceItems() As CDiagTraceItems
      Get
         Return mobjTraceItems
      End Get
      Set(ByVal Value As CDiagTraceItems)
         mobjTraceItems = Value
      End Set
   End Property

   Public Property UseCHTMLDocWithOnFocus() As Boolean
      Get
         Return mblnUseCHTMLDocWithOnFocus
      End Get
      Set(ByVal Value As Boolean)
         mblnUseCHTMLDocWithOnFocus = Value
      End Set
    End Property
   ''' <summary>
   ''' In virtual mode trace lines stay only in the collection, because AddTraceItem skips the file
   ''' append.
   ''' </summary>
   Public Property Virtual() As Boolean
      Get
         Return mblnVirtual
      End Get
      Set(ByVal Value As Boolean)
         mblnVirtual = Value
      End Set
   End Property
#End Region

#Region "Public Class Constructor"

   ''' <summary>
   ''' Builds the helper and an empty collection, then sets the defaults. Tracing is off, file mode
   ''' is on, dividers are on and the log-file dialog is shown. On-click handling is processed but
   ''' not overridden, and target-search and detailed target tracing are on. Mouse-down and mouse-up
   ''' events are fired. Any error is reported through PrintDebugMessage and the next assignment
   ''' still runs.
   ''' </summary>
   Public Sub New()
      On Error GoTo ErrorHandler
      mobjHelper = New CHelper
      mobjTraceItems = New CDiagTraceItems
      mstrLogPath = mobjHelper.GetLocalExePath
      mblnTraceOn = False
      mblnVirtual = False
      mblnFTDiagMode = False
      mblnLogTraceDividers = True
      mblnLogHookedMsgs = False
      mblnSilentMode = False
      mblnLogEmulatorDetection = False
      mblnOverrideHTMLDocOnClickEvent = False
      mblnProcessHTMLDocOnClickEvent = True

      mvenmOnClick_FunctReturnValue = genmEventHandlerProperty.genmEventHandlerProperty_enumIgnore
      mvenmOnClick_Event_CancelBubble = genmEventHandlerProperty.genmEventHandlerProperty_enumIgnore
      mvenmOnClick_Event_returnValue = genmEventHandlerProperty.genmEventHandlerProperty_enumIgnore

      mblnIncludeTargetSearchTrace = True
      mblnIncludeDetailedTargetInfo = True

      mblnFireOnMouseDownEvent = True
      mblnFireOnMouseUpEvent = True

      mblnIncludeSendDataKeyboardTrace = False
      mblnIncludeWaitUntilBrowserIsReadyTrace = False

      mblnUseCHTMLDocWithOnFocus = False

      Exit Sub

ErrorHandler:
      Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
      Resume Next
   End Sub


   ''' <summary>
   ''' Uses the same defaults as the parameterless constructor, except that tracing starts in the
   ''' given state. Without StartTrace, lines are appended only if a file already exists at the
   ''' helper's default path.
   ''' </summary>
   Public Sub New(ByVal blnTraceOn As Boolean)
      On Error GoTo ErrorHandler
      mobjHelper = New CHelper
      mobjTraceItems = New CDiagTraceItems
      mstrLogPath = mobjHelper.GetLocalExePath
      mblnTraceOn = blnTraceOn
      mblnVirtual = False
      mblnFTDiagMode = False
      mblnLogTraceDividers = True
      mblnLogHookedMsgs = False
      mblnSilentMode = False
      mblnLogEmulatorDetection = False
      mblnOverrideHTMLDocOnClickEvent = False
      mblnProcessHTMLDocOnClickEvent = True

      mvenmOnClick_FunctReturnValue = genmEventHandlerProperty.genmEventHandlerProperty_enumIgnore
      mvenmOnClick_Event_CancelBubble = genmEventHandlerProperty.genmEventHandlerProperty_enumIgnore
      mvenmOnClick_Event_returnValue = genmEventHandlerProperty.genmEventHandlerProperty_enumIgnore

      mblnIncludeTargetSearchTrace = True
      mblnIncludeDetailedTargetInfo = True

      mblnFireOnMouseDownEvent = True
      mblnFireOnMouseUpEvent = True

      mblnIncludeSendDataKeyboardTrace = False
      mblnIncludeWaitUntilBrowserIsReadyTrace = False

      mblnUseCHTMLDocWithOnFocus = False

      Exit Sub

ErrorHandler:
      Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
      Resume Next
   End Sub


#End Region

#Region "Public Class Destructor (+Dispose Internal/Overrides)"
  ''' <summary>
  ''' Disposes the trace collection and drops the helper, stream and path references, once only; the
  ''' disposed flag makes repeat calls do nothing. The blnDisposing argument is not consulted, so
  ''' the same cleanup runs whatever is passed. Errors are captured into locals and skipped, so
  ''' cleanup continues.
  ''' </summary>
  Protected Overridable Overloads Sub Dispose(ByVal blnDisposing As Boolean)
      On Error GoTo ErrorHandler

      If (Not (Me.mblnDisposedValue)) Then

         If (Not mobjTraceItems Is Nothing) Then
            mobjTraceItems.Dispose()
            mobjTraceItems = Nothing
         End If

         mobjHelper = Nothing
         mobjFSO = Nothing

         mstrLogPath = Nothing

      End If
      Me.mblnDisposedValue = True

      On Error Resume Next
      Exit Sub

ErrorHandler:
      Dim intErrNo As Int32 = Err.Number()
      Dim strErrDescription As String = Err.Description()
      Resume Next

   End Sub

    ''' <summary>
    ''' Public IDisposable entry point. Finalization is suppressed after cleanup, as in the standard
    ''' dispose pattern.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Stores nothing itself and only raises AddHTMLElemTraceItem, so the element detail is
    ''' recorded only if a subscriber handles the event. Errors raised by handlers are reported
    ''' through PrintDebugMessage and then skipped.
    ''' </summary>
    Public Sub AddElemTraceItem(
      ByVal objMethodBase As System.Reflection.MethodBase,
    ByVal strLeadDetail As String,
    ByVal objElem As mshtml.IHTMLElement,
       Optional ByVal intIndentLev As Int32 = 0,
       Optional ByVal venmColor As genmTraceLineColor = 0)
        On Error GoTo ErrorHandler

        RaiseEvent AddHTMLElemTraceItem(
            objMethodBase,
            strLeadDetail,
            objElem,
                intIndentLev,
                venmColor)

        Exit Sub

ErrorHandler:
        Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Legacy counterpart that raises AddHTMLElemTraceItem_Legacy, passing the caller names as
    ''' strings.
    ''' </summary>
    Public Sub AddElemTraceItem_Legacy(
      ByVal strModuleName As String,
      ByVal strProcedureName As String,
      ByVal strLeadDetail As String,
      ByVal objElem As mshtml.IHTMLElement,
      Optional ByVal intIndentLev As Int32 = 0,
      Optional ByVal venmColor As genmTraceLineColor = 0)

        On Error GoTo ErrorHandler

        RaiseEvent AddHTMLElemTraceItem_Legacy(
             strModuleName,
             strProcedureName,
             strLeadDetail,
             objElem,
            intIndentLev,
            venmColor)

        Exit Sub

ErrorHandler:
        Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Builds a separator row from strRepeatChar and logs it through AddTraceItem with splitting
    ''' on. Repeat text longer than intLength is cut to that length. Otherwise it is repeated until
    ''' the row reaches at least intLength, so a multi-character pattern can overshoot: "-=" with
    ''' length 5 gives "-=-=-=", which is six characters.
    ''' </summary>
    Public Sub AddTraceDivider(
                Optional ByVal strRepeatChar As String = "=",
                Optional ByVal intIndentLev As Int32 = 0,
                Optional ByVal intLength As Int32 = 100,
                Optional ByVal venmColor As genmTraceLineColor = 0,
                Optional ByVal intThreadID As Int32 = -1)

      Dim strDivider As String = String.Empty

      On Error GoTo ErrorHandler
      If (Not mblnLogTraceDividers) Then
         Exit Sub
      End If

      If (Len(strRepeatChar) > intLength) Then
         strDivider = Mid(strRepeatChar, 1, intLength)
      Else
         While ((strDivider.Length < intLength))
            strDivider &= strRepeatChar
         End While
      End If

      ' -> Build a divider trace-item by repeating the repeat-string until it fills the defined line length
      Call AddTraceItem(Nothing, strDivider, intIndentLev, Nothing, Nothing, venmColor, True, False, intThreadID)

      Exit Sub

ErrorHandler:
      Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
      Resume Next
   End Sub

   ''' <summary>
   ''' Logs the shared enter marker gstrENTER_TEXT for the given method. AddTraceItem adds the
   ''' thread prefix when a thread ID is given.
   ''' </summary>
   Public Sub AddTraceEnter(
              ByVal objMethodBase As System.Reflection.MethodBase,
                Optional ByVal intIndentLev As Int32 = 0,
                Optional ByVal venmColor As genmTraceLineColor = 0,
                Optional ByVal intThreadID As Int32 = -1)
      On Error GoTo ErrorHandler

      Call AddTraceItem(objMethodBase, gstrENTER_TEXT, intIndentLev, Nothing, Nothing, venmColor, True, False, intThreadID)

      Exit Sub

ErrorHandler:
      Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
      Resume Next
   End Sub

    ''' <summary>
    ''' An empty detail falls back to the plain enter overload. Otherwise the detail is wrapped
    ''' between gstrENTER_TEXT_BEG and gstrENTER_TEXT_END, so enter lines that carry details share a
    ''' common shape.
    ''' </summary>
    Public Sub AddTraceEnter(
              ByVal objMethodBase As System.Reflection.MethodBase,
            ByVal strInsertDetail As String,
            Optional ByVal intIndentLev As Int32 = 0,
            Optional ByVal venmColor As genmTraceLineColor = 0,
            Optional ByVal intThreadID As Int32 = -1)
        On Error GoTo ErrorHandler

        If (strInsertDetail = "") Then
            Call AddTraceEnter(objMethodBase, intIndentLev, venmColor, intThreadID)

        Else
            Call AddTraceItem(objMethodBase, gstrENTER_TEXT_BEG & strInsertDetail & gstrENTER_TEXT_END, intIndentLev, Nothing, Nothing, venmColor, True, False, intThreadID)

        End If

        Exit Sub

ErrorHandler:
        Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub


  ''' <summary>
  ''' Legacy enter marker: the caller is identified by module and procedure strings, there is no
  ''' thread ID, and splitting into 254-character pieces is on.
  ''' </summary>
  Public Sub AddTraceEnter_Legacy(
          ByVal strModuleName As String,
          ByVal strProcedureName As String,
          Optional ByVal intIndentLev As Int32 = 0,
          Optional ByVal venmColor As genmTraceLineColor = 0)

      On Error GoTo ErrorHandler

      Call AddTraceItem_Legacy(
      strModuleName,
      strProcedureName,
      gstrENTER_TEXT,
      intIndentLev,
      Nothing,
      venmColor,
     True)

      Exit Sub

ErrorHandler:
      Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
      Resume Next
   End Sub

    ''' <summary>
    ''' Formats the line as "ERROR &lt;number&gt;: &lt;description&gt;" and flags it as an error;
    ''' error 5 with "Invalid call" gives "ERROR 5: Invalid call". The default color here is 1, so
    ''' AddTraceItem switches the line to red only when a caller passes color 0 explicitly.
    ''' </summary>
    Public Sub AddTraceErr(
             ByVal objMethodBase As System.Reflection.MethodBase,
    ByVal intErrNo As Int32,
    ByVal strErrDescription As String,
    Optional ByVal intIndentLev As Int32 = 0,
    Optional ByVal venmColor As genmTraceLineColor = 1,
    Optional ByVal intThreadID As Int32 = -1)
        On Error GoTo ErrorHandler
        Dim strTraceIt As String = "ERROR " & intErrNo.ToString & ": " & strErrDescription

        Call AddTraceItem(objMethodBase, strTraceIt, intIndentLev, Nothing, True, venmColor, True, False, intThreadID)

        Exit Sub

ErrorHandler:
        Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Legacy error line with the same "ERROR n: text" format, passed on with the error flag set
    ''' and splitting on.
    ''' </summary>
    Public Sub AddTraceErr_Legacy(
          ByVal strModuleName As String,
          ByVal strProcedureName As String,
          ByVal intErrNo As Int32,
          ByVal strErrDescription As String,
          Optional ByVal intIndentLev As Int32 = 0,
          Optional ByVal venmColor As genmTraceLineColor = 1)
        On Error GoTo ErrorHandler
        Dim strTraceIt As String = "ERROR " & intErrNo.ToString & ": " & strErrDescription

        Call AddTraceItem_Legacy(
                 strModuleName,
                 strProcedureName,
                 strTraceIt,
                 intIndentLev,
                    True,
                    venmColor,
                    True)

        Exit Sub

ErrorHandler:
        Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Logs the shared exit marker gstrEXIT_TEXT through AddTraceItem, mirroring the plain
    ''' AddTraceEnter overload.
    ''' </summary>
    Public Sub AddTraceExit(
           ByVal objMethodBase As System.Reflection.MethodBase,
           Optional ByVal intIndentLev As Int32 = 0,
           Optional ByVal venmColor As genmTraceLineColor = 0,
           Optional ByVal intThreadID As Int32 = -1)
        On Error GoTo ErrorHandler
        Call AddTraceItem(objMethodBase, gstrEXIT_TEXT, intIndentLev, Nothing, Nothing, venmColor, True, False, intThreadID)

        Exit Sub

ErrorHandler:
        Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Uses the same empty-detail fallback as the enter overload, wrapping a non-empty detail in
    ''' gstrEXIT_TEXT_BEG and gstrEXIT_TEXT_END.
    ''' </summary>
    Public Sub AddTraceExit(
    ByVal objMethodBase As System.Reflection.MethodBase,
    ByVal strInsertDetail As String,
    Optional ByVal intIndentLev As Int32 = 0,
    Optional ByVal venmColor As genmTraceLineColor = 0,
    Optional ByVal intThreadID As Int32 = -1)
        On Error GoTo ErrorHandler

        If (strInsertDetail = "") Then
            Call AddTraceExit(objMethodBase, intIndentLev, venmColor, intThreadID)
        Else
            Call AddTraceItem(objMethodBase, gstrEXIT_TEXT_BEG & strInsertDetail & gstrEXIT_TEXT_END, intIndentLev, Nothing, Nothing, venmColor, True, False, intThreadID)

        End If

        Exit Sub

ErrorHandler:
        Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Legacy exit marker, routed through AddTraceItem_Legacy with splitting on.
    ''' </summary>
    Public Sub AddTraceExit_Legacy(
         ByVal strModuleName As String,
         ByVal strProcedureName As String,
          Optional ByVal intIndentLev As Int32 = 0,
         Optional ByVal venmColor As genmTraceLineColor = 0)
        On Error GoTo ErrorHandler
        Call AddTraceItem_Legacy(
     strModuleName,
     strProcedureName,
     gstrEXIT_TEXT,
     intIndentLev,
     Nothing,
     venmColor,
    True)

        Exit Sub

ErrorHandler:
        Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Records one HLLAPI call as one text line holding the function number, return code, data
    ''' length and data string. For example: "HLLAPI FUNCT 1 -&gt; Returned: '0' -&gt;
    ''' (shtDataLength=3)(strDataString='abc')". The data string is logged as given, long results
    ''' are split into 254-character pieces, and no thread prefix is added.
    ''' </summary>
    Public Sub AddHllapiItem(
          ByVal objMethodBase As System.Reflection.MethodBase,
    ByVal strHllapiFunctionNo As String,
    ByVal strDataString As String,
    ByVal shtDataLength As Short,
    ByVal shtReturnCode As Short,
          Optional ByVal intIndentLev As Int32 = 0,
          Optional ByVal venmColor As genmTraceLineColor = 0)
        On Error GoTo ErrorHandler
        Dim strTraceString As String = String.Empty

        strTraceString = "HLLAPI FUNCT " & strHllapiFunctionNo & " -> Returned: '" & shtReturnCode.ToString & _
        "' -> (shtDataLength=" & shtDataLength.ToString & ")(strDataString='" & strDataString & "')"

        Call AddTraceItem(objMethodBase, strTraceString, intIndentLev, Nothing, Nothing, venmColor, True)

        Exit Sub

ErrorHandler:
        Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Core writer used by most helpers. While tracing is on it can prefix the thread ID and
    ''' truncate the text, then splits it into pieces of at most 254 characters. Each piece is
    ''' stored in the collection and, in file mode, appended to the log straight away. Any exception
    ''' is swallowed, so the caller is not interrupted, and the remaining pieces of that call are
    ''' not written.
    ''' </summary>
    Public Sub AddTraceItem(
    ByVal objMethodBase As System.Reflection.MethodBase,
    ByVal strDetail As String,
     Optional ByVal intIndentLev As Int32 = 0,
     Optional ByVal hwndTargetWindow As Int32 = Nothing,
     Optional ByVal blnIsError As Boolean = Nothing,
     Optional ByVal venmColor As genmTraceLineColor = 0,
     Optional ByVal blnSplitInto254CharLines As Boolean = True,
     Optional ByVal blnLimitTo254Chars As Boolean = False,
     Optional ByVal intThreadID As Int32 = -1)

      Dim objTraceItem As CDiagTraceItem = Nothing
        Const intMaxLineChars As Integer = 254
        Dim strFullLine As String = String.Empty
        Dim strLine As String = String.Empty
        Dim intPadLen As Int32 = 0
        Dim intNumberOfLines As Int32 = 0
      Dim intRemainderCharCount As Integer = 0
        Dim strDetailRemainingChars As String = String.Empty
      Dim strDetailCurrentLine As String = String.Empty

      Try
         If (mblnTraceOn) Then
            ' An error line with the default color 0 is shown in red, while an explicit color is
            ' kept. A blnIsError of Nothing counts as False.
            If ((venmColor = 0) And (blnIsError)) Then
               venmColor = genmTraceLineColor.genmTraceLineColor_enumRed
            End If

             strDetailRemainingChars = strDetail
             ' The calling thread's ID (when the caller gives one) leads the line.
             If (intThreadID >= 0) Then strDetailRemainingChars = "[Thread " & intThreadID & "] " & strDetailRemainingChars
             ' Truncation keeps the first 254 characters and appends a 35-character marker. The
             ' stored text is then 289 characters long and, with splitting on, becomes two pieces
             ' of 254 and 35.
             If (blnLimitTo254Chars) Then
                 If (strDetailRemainingChars.Length > 254) Then
                   strDetailRemainingChars = Left(strDetailRemainingChars, 254)
                   strDetailRemainingChars = strDetailRemainingChars & "-> Log truncated to first 254 Chars"
                 End If
             End If

             ' The piece count is the length divided by 254, rounded up. 611 characters give
             ' DivRem 2 with remainder 103, so three pieces of 254, 254 and 103; exactly 508
             ' characters give two. An empty detail gives zero pieces, so nothing is stored and
             ' the counter does not move. With splitting off, the whole text is one piece.
             If (Not blnSplitInto254CharLines) Then
                 intNumberOfLines = 1
             Else
                 intNumberOfLines = Math.DivRem(strDetailRemainingChars.Length, intMaxLineChars, intRemainderCharCount)
                 If (intRemainderCharCount > 0) Then
                     intNumberOfLines += 1
                 End If
             End If

             For lngIdx As Integer = 1 To intNumberOfLines
                 If (Not blnSplitInto254CharLines) Then
                     strDetailCurrentLine = strDetailRemainingChars
                 Else
                     strDetailCurrentLine = Left(strDetailRemainingChars, intMaxLineChars)

                     ' Set the remainder-chars to start after the 254 chars just taken
                     strDetailRemainingChars = Mid(strDetailRemainingChars, intMaxLineChars + 1)
                 End If

                 ' -> Add the CDiagTraceItem object to the CDiagTraceItems Collection Object
                 Call mobjTraceItems.AddTraceItem(objMethodBase, strDetailCurrentLine, intIndentLev, blnIsError, venmColor)

                 ' Counts pieces, not calls, so one long detail advances the counter several
                 ' times.
                 mintLineNumber += 1

                 ' Writing to the file needs both file mode and an existing file. StartTrace
                 ' creates the file, so a path that does not exist yet is skipped without notice.
                 If (Not mblnVirtual) Then
                     If (System.IO.File.Exists(mstrLogPath)) Then

                         ' -> Capture form references to the collection of diagnostic traceitems into the array
                         objTraceItem = mobjTraceItems(mobjTraceItems.Count)

                         ' The written row takes its number, timestamp, module and procedure names
                         ' from the stored item at index Count, not from the arguments. Each
                         ' indent level adds two spaces inside the brackets, so level 3 gives six.
                         ' Each append starts with a line break so that it begins a new row.
                         If (Not objTraceItem Is Nothing) Then
                             intPadLen = 2 * objTraceItem.IndentLev

                             strLine = New String(" "c, intPadLen)

                             strFullLine = vbNewLine & objTraceItem.LineNumber _
                                 & ", " & objTraceItem.TimeStampString _
                                 & ", {" & objTraceItem.ModuleName _
                                 & "}, (" & objTraceItem.ProcedureName _
                                 & "), [" & strLine _
                                 & objTraceItem.Detail & "]"

                             ' Dump the data Honey!
                             System.IO.File.AppendAllText(mstrLogPath, strFullLine)

                         End If
                     End If
                 End If
             Next
         End If
      Catch ex As Exception
         ' Do Nothing
      Finally

         ' -> Set our non-maniac level local temp vars to "Nothin'"
         strFullLine = Nothing
         strLine = Nothing
         objTraceItem = Nothing

      End Try
   End Sub


   ''' <summary>
   ''' Legacy form of AddTraceItem that takes module and procedure names as strings. Here
   ''' blnLimitTo254Chars does not truncate. When True (the default) it splits the text into
   ''' 254-character pieces, as AddTraceItem's split flag does; when False the text is stored as one
   ''' piece. There is no thread prefix.
   ''' </summary>
   Public Sub AddTraceItem_Legacy(
        ByVal strModuleName As String,
        ByVal strProcedureName As String,
        ByVal strDetail As String,
        Optional ByVal intIndentLev As Int32 = 0,
        Optional ByVal blnIsError As Boolean = Nothing,
        Optional ByVal venmColor As genmTraceLineColor = 0,
        Optional ByVal blnLimitTo254Chars As Boolean = True _
        )

        Dim objTraceItem As CDiagTraceItem = Nothing
        Const intMaxLineChars As Integer = 254
        Dim strFullLine As String = String.Empty
        Dim strLine As String = String.Empty
        Dim intPadLen As Int32 = 0
        Dim intNumberOfLines As Int32 = 0
        Dim intRemainderCharCount As Integer = 0
        Dim strDetailRemainingChars As String = String.Empty
        Dim strDetailCurrentLine As String = String.Empty

        Try
            If (mblnTraceOn) Then
                If ((venmColor = 0) And (blnIsError)) Then
                    venmColor = genmTraceLineColor.genmTraceLineColor_enumRed
                End If
                If (Not blnLimitTo254Chars) Then
                    intNumberOfLines = 1
                Else
                    ' Same rounded-up division as in AddTraceItem: 300 characters give 1 with
                    ' remainder 46, so two pieces, and an empty detail gives none.
                    intNumberOfLines = Math.DivRem(strDetail.Length, intMaxLineChars, intRemainderCharCount)
                    If (intRemainderCharCount > 0) Then
                        intNumberOfLines += 1
                    End If
                End If

                strDetailRemainingChars = strDetail

                For lngIdx As Integer = 1 To intNumberOfLines
                    If (Not blnLimitTo254Chars) Then
                        strDetailCurrentLine = strDetailRemainingChars
                    Else
                        strDetailCurrentLine = Left(strDetailRemainingChars, intMaxLineChars)

                        ' Set the remainder-chars to start after the 254 chars just taken
                        strDetailRemainingChars = Mid(strDetailRemainingChars, intMaxLineChars + 1)
                    End If

                    ' -> Add the CDiagTraceItem object to the CDiagTraceItems Collection Object
                    Call mobjTraceItems.AddTraceItem_Legacy(strModuleName, strProcedureName, strDetailCurrentLine, intIndentLev, blnIsError, venmColor)

                    mintLineNumber += 1

                    If (Not mblnVirtual) Then
                        If (System.IO.File.Exists(mstrLogPath)) Then

                            ' -> Capture form references to the collection of diagnostic traceitems into the array
                            objTraceItem = mobjTraceItems(mobjTraceItems.Count)

                            ' Two spaces per indent level. Each appended row opens with a line
                            ' break, and its fields come from the last item stored in the
                            ' collection.
                            intPadLen = 2 * objTraceItem.IndentLev

                            strLine = New String(" "c, intPadLen)

                            strFullLine = vbNewLine & objTraceItem.LineNumber _
                                          & ", " & objTraceItem.TimeStampString _
                                          & ", {" & objTraceItem.ModuleName _
                                          & "}, (" & objTraceItem.ProcedureName _
                                          & "), [" & strLine _
                                          & objTraceItem.Detail & "]"

                            ' Dump the data Honey!
                            System.IO.File.AppendAllText(mstrLogPath, strFullLine)


                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ' Do Nothing
        Finally

            ' -> Set our non-maniac level local temp vars to "Nothin'"
            strFullLine = Nothing
            strLine = Nothing
            objTraceItem = Nothing

        End Try
    End Sub


   ''' <summary>
   ''' Empties the collection through ClearCollection(True), then forces a full garbage collection
   ''' and finalizer pass. The caller is blocked until pending finalizers finish. Line counter, path
   ''' and settings are left unchanged.
   ''' </summary>
   Public Sub Clear()
      On Error GoTo ErrorHandler
      mobjTraceItems.ClearCollection(True)

      GC.Collect()
      GC.WaitForPendingFinalizers()

      Exit Sub

ErrorHandler:
      Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
      Resume Next
   End Sub
    ''' <summary>
    ''' Copies five settings: FTDiagMode, tracing state, line counter, log path and virtual flag. It
    ''' then appends a fresh copy of each source trace item to this instance's collection, keeping
    ''' any items already here. Divider, silent, click and other flags are not copied. An error on
    ''' one item is reported and the loop continues.
    ''' </summary>
    Public Sub Copy(ByRef objSource As CDiag)
        On Error GoTo ErrorHandler
        Me.FTDiagMode = objSource.FTDiagMode
        Me.IsTraceOn = objSource.IsTraceOn
        Me.LineNumber = objSource.LineNumber
        Me.LogPath = objSource.LogPath
        Me.Virtual = objSource.Virtual

        Dim objTraceItemTarget As CDiagTraceItem
        For Each objTraceItemSource As CDiagTraceItem In objSource.TraceItems
            objTraceItemTarget = New CDiagTraceItem
            objTraceItemTarget.Copy(objTraceItemSource)
            Me.TraceItems.Add(objTraceItemTarget)
        Next

        Exit Sub

ErrorHandler:
        Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Builds each trace line in the column layout of WriteDiagnosticTrace, using only the
    ''' requested columns. Module and procedure names are not padded here, and any exception ends
    ''' the loop quietly.
    ''' </summary>
    Public Sub Debug_DumpDiagnosticTrace(
            blnIncludeLineNumber As Boolean,
            blnIncludeTimeStamp As Boolean,
            blnIncludeModuleName As Boolean,
            blnIncludeProcedureName As Boolean)

        Dim strTraceLine As String = String.Empty
        Dim strIndentPadding As String = String.Empty
        Dim lngBlanks As Integer
        Dim lngCount As Integer

        Try
            lngCount = Len(CStr(mobjTraceItems.Count))

            For Each objTraceItem As CDiagTraceItem In mobjTraceItems
                strTraceLine = ""

                If (blnIncludeLineNumber) Then
                    strTraceLine &= String.Format("{0," & lngCount & "}", objTraceItem.LineNumber) & ", "
                End If
                If (blnIncludeTimeStamp) Then
                    strTraceLine &= String.Format("{0,25}", objTraceItem.TimeStampString) & ", "
                End If
                If (blnIncludeModuleName) Then
                    strTraceLine &= "{" & objTraceItem.ModuleName & "}, "
                End If
                If (blnIncludeProcedureName) Then
                    strTraceLine &= "(" & objTraceItem.ProcedureName & "), "
                End If

                lngBlanks = (2 * objTraceItem.IndentLev)
                strIndentPadding = New String(" "c, lngBlanks)

                strTraceLine &= "[" & strIndentPadding & objTraceItem.Detail & "]"

            Next

        Catch ex As Exception
            ' Do Nothing
        Finally
            strTraceLine = Nothing
            strIndentPadding = Nothing
        End Try

    End Sub

   ''' <summary>
   ''' Forces a garbage collection and waits for pending finalizers, adding a trace line around each
   ''' step while tracing is on. After an error, the error is traced and execution resumes at the
   ''' next statement, so the function still reaches its True result.
   ''' </summary>
   Public Function Execute_CollectGarbage() As Boolean
      ' This method is used to test memory leaks.
      On Error GoTo ErrorHandler
      Execute_CollectGarbage = False

      If (Me.IsTraceOn) Then
         Call Me.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Call -> GC.Collect")
      End If

      GC.Collect()
      If (Me.IsTraceOn) Then
         Call Me.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Bef Call -> GC.WaitForPendingFinalizers")
      End If

      GC.WaitForPendingFinalizers()

      If (Me.IsTraceOn) Then
         Call Me.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Aft Call -> GC.WaitForPendingFinalizers")
      End If

      Execute_CollectGarbage = True
      On Error Resume Next

      Exit Function

ErrorHandler:
      Dim intErrNo As Int32 = Err.Number()
      Dim strErrDescription As String = Err.Description()

      If (Me.IsTraceOn) Then
         Call Me.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNo, strErrDescription)
      End If

      Resume Next
   End Function

   ''' <summary>
   ''' Writes one highlighted line. With tracing off it returns False and puts the reason in
   ''' strError. Otherwise it frames strItemToAdd with three rows of '*' above and three below, at
   ''' the given indent and color, adds a spacer row and returns True. With dividers disabled only
   ''' the line itself is logged.
   ''' </summary>
   Public Function Execute_DiagnosticLine(ByVal strItemToAdd As String, ByVal venmTraceLineColor As genmTraceLineColor, _
                                          ByVal intIndent As Integer, ByRef strError As String) As Boolean
      Dim lngCtr As Integer = 1

      On Error GoTo ErrorHandler
      Execute_DiagnosticLine = False
      If (Not Me.IsTraceOn) Then
         strError = "Diagnostic logging is not turned on."
      Else
         If (Not mblnLogTraceDividers) Then
            ' Do Nothing
         Else
            For lngCtr = 1 To 3
               Call Me.AddTraceDivider("*", intIndent, , venmTraceLineColor)
            Next
         End If
         Call Me.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, strItemToAdd, intIndent, Nothing, Nothing, venmTraceLineColor, True)
         If (Not mblnLogTraceDividers) Then
            ' Do Nothing
         Else
            For lngCtr = 1 To 3
               Call Me.AddTraceDivider("*", intIndent, , venmTraceLineColor)
            Next
            ' Nothing for indent and color becomes 0, so the spacer is an unindented row of 100
            ' spaces in the default color.
            Call Me.AddTraceDivider(" ", Nothing, , Nothing)
         End If
         Execute_DiagnosticLine = True
      End If
      On Error Resume Next

      Exit Function

ErrorHandler:
      Dim intErrNo As Int32 = Err.Number()
      Dim strErrDescription As String = Err.Description()

      If (Me.IsTraceOn) Then
         Call Me.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNo, strErrDescription)
      End If
      Resume Next
   End Function
   ''' <summary>
   ''' Caps a detail at intLineNumberLimit pieces of 254 characters, counting the trim note inside
   ''' the cap. For 600 characters with a limit of 2, the cap is 508 and the note is 39 characters.
   ''' The first 469 characters are kept, so the result is exactly 508 long. Text within the cap is
   ''' returned unchanged.
   ''' </summary>
   Public Function LimitTraceLength(ByVal strDetail As String, _
                                    ByVal intLineNumberLimit As Integer) As String
      Dim strTrimInfo As String

      On Error GoTo ErrorHandler
      LimitTraceLength = strDetail
      If (Len(strDetail) > (254 * intLineNumberLimit)) Then
         strTrimInfo = "] -> Trimmed due to Excess Length (" & Len(strDetail) & ")"
         strDetail = Left(strDetail, (254 * intLineNumberLimit) - Len(strTrimInfo))
         LimitTraceLength = strDetail & strTrimInfo
      End If
      On Error Resume Next

      Exit Function

ErrorHandler:
      Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
      Resume Next
   End Function

   ''' <summary>
   ''' Starts a trace session and comes before file logging. In virtual mode it clears the path so
   ''' nothing is written to disk. In file mode it trims the path and announces it unless silent. It
   ''' creates the file with a column header only if the file is absent, then appends a start
   ''' banner, so existing logs are added to rather than replaced. Any error resumes silently, so
   ''' tracing is switched on even if the file could not be written.
   ''' </summary>
   Public Sub StartTrace( _
      ByVal blnVirtual As Boolean, _
      Optional ByRef strFullFilePath As String = "", _
      Optional ByVal blnResetLineCount As Boolean = True)

      ' Beginning of a New Log File
      On Error GoTo ErrorHandler
      If (blnResetLineCount) Then
         mintLineNumber = 0
      End If
      ' Zeroed so that column widths reflect only items added from now on; WriteDiagnosticTrace
      ' uses these maxima as format widths.
      mobjTraceItems.MaxModuleNameLen = 0
      mobjTraceItems.MaxProcedureNameLen = 0

      mblnVirtual = blnVirtual
      If (blnVirtual) Then

         mstrLogPath = ""

      Else

         mstrLogPath = Trim(strFullFilePath)
         If (Not mblnSilentMode) Then
            MsgBox("The following log file will be generated:" & vbNewLine & Chr(34) & mstrLogPath & Chr(34), MsgBoxStyle.Information, "Diagnostics")

         End If

         If (Not mobjHelper.FileExists(mstrLogPath)) Then
            System.IO.File.AppendAllText(mstrLogPath, "[LineNumber],[Date],[ModuleName],[ProcedureName],[Description]")
         End If

         Dim strHeader As String
         ' The banner row is 102 '=' characters, slightly wider than the default 100-character
         ' divider.
         Dim strPadding As New String("="c, 102)
         strHeader = vbNewLine & vbNewLine & strPadding & vbNewLine & "  -->  START NEW LOG" & vbNewLine & strPadding & vbNewLine

         ' Dump the data Honey!
         System.IO.File.AppendAllText(mstrLogPath, strHeader)


      End If

      ' Tracing is switched on only after the file has been prepared, so the first trace line
      ' follows the banner.
      mblnTraceOn = True
      Call RaiseStartDiagnosticTrace()

      Exit Sub

ErrorHandler:
      Resume Next
   End Sub

   ''' <summary>
   ''' Tracing is switched off before the optional clear. Clearing, with its forced garbage
   ''' collection, is the default. Pass False to keep the items for a later WriteDiagnosticTrace.
   ''' </summary>
   Public Sub StopTrace(Optional ByVal blnClearTraceItems As Boolean = True)
      On Error GoTo ErrorHandler
      mblnTraceOn = False
      If (blnClearTraceItems) Then
         Me.Clear()
      End If
      Call RaiseStopDiagnosticTrace()

      Exit Sub

ErrorHandler:
      Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
      Resume Next
   End Sub
   ''' <summary>
   ''' Replays the whole collection to strFullPath, appending after a banner that states the item
   ''' count and a column header. The path is checked with CHelper.IsValidFullPath first, and an
   ''' invalid one is rejected with a message box. A path not ending in ".txt" in any case gets
   ''' ".txt" added, so "log.TXT" stays as it is and "log" becomes "log.txt". A wait cursor is shown
   ''' during the loop, and the previous cursor is restored at the end.
   ''' </summary>
   Public Sub WriteDiagnosticTrace( _
      ByVal strFullPath As String, _
      ByVal blnIncludeLineNumber As Boolean, _
      ByVal blnIncludeTimeStamp As Boolean, _
      ByVal blnIncludeModuleName As Boolean, _
      ByVal blnIncludeProcedureName As Boolean)

      Dim strTemp As String = String.Empty
      Dim strIndentPadding As String = String.Empty
      Dim lngBlanks As Integer
      Dim strPadding As String = String.Empty
      Dim strMaxModuleName As String = String.Empty
      Dim strMaxProcedureName As String = String.Empty
      Dim lngIdx As Integer = 0

    Dim curFormerCursor As System.Windows.Forms.Cursor = Nothing
    Dim objTraceItem As CDiagTraceItem = Nothing

      On Error GoTo ErrorHandler

      ' -> Prepare the Cursor icon
      curFormerCursor = System.Windows.Forms.Cursor.Current

      Dim lngCount As Integer
      Dim intErrNo As Int32
      Dim strErrDescription As String

      If (Not mobjHelper.IsValidFullPath(strFullPath)) Then
         MsgBox("Path is NOT valid -> [" & strFullPath & "]", MsgBoxStyle.OkOnly)
      Else
         If (UCase$(Right$(strFullPath, 4)) <> ".TXT") Then
            strFullPath = strFullPath & ".txt"
         End If
         System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

         strPadding = New String("="c, 102)
         strTemp = vbNewLine & vbNewLine _
                 & strPadding & vbNewLine _
                 & "  -->  START NEW LOG -> Total Diagnostic Lines: " & mobjTraceItems.Count & vbNewLine _
                 & strPadding & vbNewLine & vbNewLine _
                 & "[LineNumber],[Date],[ModuleName],[ProcedureName],[Description]" & vbNewLine

         ' Dump the data Honey!
         System.IO.File.AppendAllText(strFullPath, strTemp)

         ' Module and procedure columns are right-aligned to the maxima tracked by the collection.
         ' A maximum of 12 turns "CDiag" into seven spaces followed by "CDiag", and a maximum of 0
         ' leaves names unpadded. Here the procedure name is wrapped in braces, like the module
         ' name.
         strMaxModuleName = CStr(mobjTraceItems.MaxModuleNameLen)
         strMaxProcedureName = CStr(mobjTraceItems.MaxProcedureNameLen)

         lngIdx = 0

         lngCount = Len(CStr(mobjTraceItems.Count))

         ' Items are fetched by 1-based index through DiagTraceItem, and a missing item is
         ' skipped. Each row is appended on its own, starting with a line break.
         For lngIdx = 1 To mobjTraceItems.Count

            objTraceItem = mobjTraceItems.DiagTraceItem(lngIdx)
            If (Not objTraceItem Is Nothing) Then
               With objTraceItem
                  strTemp = vbNewLine
                  If (blnIncludeLineNumber) Then
                     strTemp &= String.Format("{0," & lngCount & "}", .LineNumber) & ", "
                  End If
                  If (blnIncludeTimeStamp) Then
                     strTemp &= String.Format("{0,25}", .TimeStampString) & ", "
                  End If
                  If (blnIncludeModuleName) Then
                     strTemp &= "{" & String.Format("{0," & strMaxModuleName & "}", .ModuleName) & "}, "
                  End If
                  If (blnIncludeProcedureName) Then
                     strTemp &= "{" & String.Format("{0," & strMaxProcedureName & "}", .ProcedureName) & "}, "
                  End If

                  lngBlanks = (2 * .IndentLev)
                  strIndentPadding = New String(" "c, lngBlanks)

                  strTemp &= "[" & strIndentPadding & .Detail & "]"
                  ' Dump the data Honey!
                  System.IO.File.AppendAllText(strFullPath, strTemp)

               End With
            End If


         Next
      End If

      On Error Resume Next
      strTemp = Nothing
      strIndentPadding = Nothing

      ' -> Reset the cursor icon
      System.Windows.Forms.Cursor.Current = curFormerCursor
      Exit Sub

' A failure is written into the output file itself, naming the item index reached and the error.
' Execution then resumes at the next statement, so one bad item does not stop the export.
ErrorHandler:
      intErrNo = Err.Number()
      strErrDescription = Err.Description()
      strTemp = vbNewLine & System.Reflection.MethodBase.GetCurrentMethod.ToString _
                      & " -> TraceItem " & lngIdx & " of " & mobjTraceItems.Count _
                      & " -> Error " & intErrNo _
                      & ": '" & strErrDescription & "'"

      ' Dump the data Honey!
      System.IO.File.AppendAllText(strFullPath, strTemp)
      Resume Next
    End Sub
#End Region


End Class
