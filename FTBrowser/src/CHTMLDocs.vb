' Keeps a keyed collection of CHTMLDoc wrappers for one browser, one wrapper per mshtml document:
' AddHTMLDoc adds a single document, and RefreshDocuments rebuilds the set from a top document
' and, recursively, its frame documents. Shared context is held in fields here and copied into
' each wrapper when it is created: diagnostics, settings, helpers, window handles, the parent
' browser key and per-event handling flags. Most property setters also push a new value to every
' wrapper already present. Wrappers get string keys "1", "2", ... from a counter that only grows.
' Removal through Remove, RemoveAt, RemoveByIndex, RemoveDocument or a disposing ClearCollection
' unregisters the wrapper's event thread, unhooks its RefindHwndIEServer event and disposes it;
' that event, raised by any wrapper, is re-raised by the collection.
Option Explicit On
Option Strict On

Imports FTCollection.CGeneric_Collection
Imports EvlaRo.CDiag
Imports GalvoTra
Imports GalvoTra.genmBrowserType
Imports GalvoTra.genmHTMLDocumentClassType
Imports GalvoTra.genmHTMLEventType
Imports FTWin32.CTarget_Helper

''' <summary>
''' ComClass exposes the public members to COM clients, while the inherited generic collection
''' provides key and position storage and lookup.
''' </summary>
<ComClass()>
Public Class CHTMLDocs
Inherits FTCollection.CGeneric_Collection
Implements IDisposable

#Region "Declarations"
	''' <summary>
	''' The top-level document as set by the caller through MainHTMLDoc; it is never pushed to
	''' wrappers and is read only by GetMainCHTMLDoc, which looks for the wrapper holding this same
	''' object.
	''' </summary>
	Private WithEvents mobjMainHTMLDoc As mshtml.HTMLDocument

	''' <summary>
	''' Shared run settings and helper objects; each new wrapper receives these references, and each
	''' property setter below replaces them on every existing wrapper too.
	''' </summary>
	Private mobjRunSettings As JalriRel.CRunSettings
	Private mobjTargetHelper As FTWin32.CTarget_Helper
	Private mobjFTSendInput As FTSendInput.CSendInput

	''' <summary>
	''' Key of the owning browser, copied into every wrapper so each knows its parent; the
	''' constructor sets it to an empty string.
	''' </summary>
	Private mstrParentBrowserKey As String
	''' <summary>
	''' Source of wrapper keys: starts at 1, is incremented after each add and is never reset, not
	''' even by ClearCollection, so keys are not reused; after adding three documents ("1" to "3")
	''' and clearing, the next document gets key "4".
	''' </summary>
	Private mintNextAvailableKey As Integer
    Private mvenmHTMLDocumentClassType As GalvoTra.genmHTMLDocumentClassType
    ''' <summary>
    ''' Copied into each new wrapper at creation; unlike most setters, BrowserType's setter does not
    ''' rewrite existing wrappers, so they keep the value they were created with.
    ''' </summary>
    Private mvenmBrowserType As GalvoTra.genmBrowserType

	''' <summary>
	''' Window handles shared by all documents of one browser; each wrapper receives these four at
	''' creation, and each handle setter also rewrites them on every existing wrapper.
	''' </summary>
	Private mhwndIEServer As IntPtr
	Private mhwndTopParentWindow As IntPtr
	Private mhwndMainIEFrame As IntPtr
    Private mhwndIEFrameTab As IntPtr
		
	''' <summary>
	''' Per-event switches, all False after construction, set through HandleHTMLDocEvent and copied
	''' into each new wrapper so every document handles the same set of events.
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
	''' Becomes True after the first Dispose, so later calls skip the cleanup block.
	''' </summary>
	Private mblnDisposedValue As Boolean
	
	''' <summary>
	''' Signature of the frame-tab handle event that wrappers raise and this collection re-raises
	''' unchanged.
	''' </summary>
	Public Delegate Sub RefindHwndIEServerHandler(ByVal hwndFrameTab As IntPtr)

	Public Event FTError(strMsg As String, strMsgTitle As String, intErrNum As Integer, intFlags As Integer)
	''' <summary>
	''' Raised only from RefindHwndIEServer_EventHandler, passing on the handle a wrapper reported.
	''' </summary>
	Public Event RefindHwndIEServer As RefindHwndIEServerHandler

#End Region

#Region "Argument Collection Properties"

	''' <summary>
	''' Stores the value only; existing wrappers keep their earlier browser type, and wrappers added
	''' afterwards get the new one.
	''' </summary>
	Property BrowserType() As GalvoTra.genmBrowserType
	Get
		BrowserType = mvenmBrowserType
	End Get
	Set(ByVal value As GalvoTra.genmBrowserType)
		mvenmBrowserType = value
	End Set
	End Property

	Public Overrides ReadOnly Property Count() As Integer
	Get
		Return MyBase.Count
	End Get
	End Property

	''' <summary>
	''' Setting also assigns the same object to every existing wrapper, so all trace output goes to
	''' one sink; assigning Nothing turns tracing off here and in the wrappers, since every trace
	''' call first checks Diagnostics IsNot Nothing.
	''' </summary>
	Property Diagnostics() As EvlaRo.CDiag
	Get
        Return mobjDiagnostics
	End Get
	Set(ByVal value As EvlaRo.CDiag)
		mobjDiagnostics = value

	Dim objDoc As CHTMLDoc

			For Each objDoc In Me
				objDoc.Diagnostics = value
			Next
	End Set
	End Property

	''' <summary>
	''' Stores the input sender and hands the same instance to every existing wrapper; new wrappers
	''' receive it when they are created.
	''' </summary>
	Property FTSendInput() As FTSendInput.CSendInput
	Get
		FTSendInput = mobjFTSendInput
	End Get
	Set(ByVal value As FTSendInput.CSendInput)
		mobjFTSendInput = value
	Dim objCHTMLDoc As CHTMLDoc

			For Each objCHTMLDoc In Me
				objCHTMLDoc.FTSendInput = value
			Next
	End Set
	End Property

	''' <summary>
	''' Setting stores the flag for a listed event type, then passes the same type and value to
	''' every existing wrapper. A type not listed in the Select changes no flag here but is still
	''' passed on to the wrappers. Reading returns the stored flag, or False for an unlisted type.
	''' </summary>
	Public Property HandleHTMLDocEvent(ByVal venmHTMLEventType As GalvoTra.genmHTMLEventType) As Boolean
	Set(ByVal value As Boolean)

		' Only these ten event types have a flag of their own; the getter below mirrors the same
		' list.
		Select Case venmHTMLEventType
        Case genmHTMLEventType.ONCLICK
            mblnHandleOnClick = value
        Case genmHTMLEventType.ONFOCUSIN
            mblnHandleOnFocusIn = value
        Case genmHTMLEventType.ONFOCUSOUT
            mblnHandleOnFocusOut = value
        Case genmHTMLEventType.ONKEYDOWN
            mblnHandleOnKeyDown = value
        Case genmHTMLEventType.ONKEYPRESS
            mblnHandleOnKeyPress = value
        Case genmHTMLEventType.ONKEYUP
            mblnHandleOnKeyUp = value
        Case genmHTMLEventType.ONMOUSEDOWN
            mblnHandleOnMouseDown = value
        Case genmHTMLEventType.ONMOUSEMOVE
            mblnHandleOnMouseMove = value
        Case genmHTMLEventType.ONMOUSEOVER
            mblnHandleOnMouseOver = value
        Case genmHTMLEventType.ONMOUSEUP
            mblnHandleOnMouseUp = value
		End Select

	Dim objCHTMLDoc As CHTMLDoc

        ' Propagation runs after the local flag is stored, so wrappers added later through
        ' AddHTMLDoc or AddHTMLDocs pick up the same value from the field.
        For Each objCHTMLDoc In Me
            objCHTMLDoc.HandleHTMLDocEvent(venmHTMLEventType) = value
        Next

	End Set
	Get
	Dim blnReturnValue As Boolean

        Select Case venmHTMLEventType
        Case genmHTMLEventType.ONCLICK
            blnReturnValue = mblnHandleOnClick
        Case genmHTMLEventType.ONFOCUSIN
            blnReturnValue = mblnHandleOnFocusIn
        Case genmHTMLEventType.ONFOCUSOUT
            blnReturnValue = mblnHandleOnFocusOut
        Case genmHTMLEventType.ONKEYDOWN
            blnReturnValue = mblnHandleOnKeyDown
        Case genmHTMLEventType.ONKEYPRESS
            blnReturnValue = mblnHandleOnKeyPress
        Case genmHTMLEventType.ONKEYUP
            blnReturnValue = mblnHandleOnKeyUp
        Case genmHTMLEventType.ONMOUSEDOWN
            blnReturnValue = mblnHandleOnMouseDown
        Case genmHTMLEventType.ONMOUSEMOVE
            blnReturnValue = mblnHandleOnMouseMove
        Case genmHTMLEventType.ONMOUSEOVER
            blnReturnValue = mblnHandleOnMouseOver
        Case genmHTMLEventType.ONMOUSEUP
            blnReturnValue = mblnHandleOnMouseUp
        Case Else
            blnReturnValue = False
        End Select

		HandleHTMLDocEvent = blnReturnValue
	End Get
 	End Property

	''' <summary>
	''' Returns Nothing instead of raising when no item exists at the position, so callers test the
	''' result for Nothing; RemoveDocument and RemoveByIndex depend on this.
	''' </summary>
	Public ReadOnly Property HTMLDoc(ByVal intPositionIndex As Integer) As CHTMLDoc
	Get
		If Me.ItemExists(intPositionIndex) Then
			HTMLDoc = CType(Me.ItemByIndex(intPositionIndex), CHTMLDoc)
		Else
			HTMLDoc = Nothing
		End If
	End Get
	End Property

	''' <summary>
	''' Key lookup with the same Nothing-on-missing rule; Remove uses it to treat an unknown key as
	''' nothing to remove.
	''' </summary>
	Public ReadOnly Property HTMLDoc(ByVal strKey As String) As CHTMLDoc
	Get
		If Me.ItemExists(strKey) Then
			HTMLDoc = CType(Me.ItemByKey(strKey), CHTMLDoc)
		Else 
			HTMLDoc = Nothing
		End If
	End Get
	End Property

	''' <summary>
	''' Each of the four handle setters stores the value and rewrites it on every existing wrapper,
	''' so all documents of a browser keep pointing at the same windows.
	''' </summary>
	Property HwndIEFrameTab() As IntPtr
	Get
		HwndIEFrameTab = mhwndIEFrameTab
	End Get
	Set(ByVal value As IntPtr)
		mhwndIEFrameTab = value
	Dim objCHTMLDoc As CHTMLDoc

			For Each objCHTMLDoc In Me
				objCHTMLDoc.HwndIEFrameTab = value
			Next
	End Set
	End Property

	Property HwndIEServer() As IntPtr
	Get
		HwndIEServer = mhwndIEServer
	End Get
	Set(ByVal value As IntPtr)
		mhwndIEServer = value
	Dim objCHTMLDoc As CHTMLDoc

			For Each objCHTMLDoc In Me
				objCHTMLDoc.HwndIEServer = value
			Next
	End Set
	End Property

	Property HwndMainIEFrame() As IntPtr
	Get
		HwndMainIEFrame = mhwndMainIEFrame
	End Get
	Set(ByVal value As IntPtr)
		mhwndMainIEFrame = value
	Dim objCHTMLDoc As CHTMLDoc

			For Each objCHTMLDoc In Me
				objCHTMLDoc.HwndMainIEFrame = value
			Next
	End Set
	End Property

	Property HwndTopParentWindow() As IntPtr
	Get
		HwndTopParentWindow = mhwndTopParentWindow
	End Get
	Set(ByVal value As IntPtr)
		mhwndTopParentWindow = value
	Dim objCHTMLDoc As CHTMLDoc

			For Each objCHTMLDoc In Me
				objCHTMLDoc.HwndTopParentWindow = value
			Next
	End Set
	End Property

	''' <summary>
	''' Default property, so docs(2) reads like HTMLDoc(2); it shadows the base Item to return a
	''' typed CHTMLDoc, or Nothing when the position is empty.
	''' </summary>
	Default Public Shadows ReadOnly Property Item(intPositionIndex As Integer) As CHTMLDoc
	Get
		If Me.ItemExists(intPositionIndex) Then
			Item = CType(Me.ItemByIndex(intPositionIndex), CHTMLDoc)
		Else
			Item = Nothing
		End If
	End Get
	End Property

	''' <summary>
	''' Gives the key form and the position form of the base ItemExists separate names.
	''' </summary>
	Public ReadOnly Property ItemExistsByKey(strKey As String) As Boolean
	Get
		ItemExistsByKey = Me.ItemExists(strKey)
	End Get
	End Property

	Public ReadOnly Property ItemExistsByPosIndex(intPositionIndex As Integer) As Boolean
	Get
		ItemExistsByPosIndex = Me.ItemExists(intPositionIndex)
	End Get
	End Property

	''' <summary>
	''' Stored only; wrappers are not touched, and GetMainCHTMLDoc compares by object identity
	''' against this value.
	''' </summary>
	Property MainHTMLDoc() As mshtml.HTMLDocument
	Get
		MainHTMLDoc = mobjMainHTMLDoc
	End Get
	Set(ByVal value As mshtml.HTMLDocument)
		mobjMainHTMLDoc = value
	End Set
	End Property

	''' <summary>
	''' The new key is pushed to every existing wrapper, so all wrappers keep agreeing with the
	''' collection about their parent browser.
	''' </summary>
	Property ParentBrowserKey() As String
	Get
		ParentBrowserKey = mstrParentBrowserKey
	End Get
	Set(ByVal value As String)
		mstrParentBrowserKey = value
	Dim objCHTMLDoc As CHTMLDoc

			For Each objCHTMLDoc In Me
				objCHTMLDoc.ParentBrowserKey = value
			Next
	End Set
	End Property

	''' <summary>
	''' RunSettings, SessionSettings and TargetHelper follow the same store-then-propagate pattern,
	''' so a replaced settings object reaches old and new wrappers alike.
	''' </summary>
	Property RunSettings() As JalriRel.CRunSettings
	Get
		RunSettings = mobjRunSettings
	End Get
	Set(ByVal value As JalriRel.CRunSettings)
		mobjRunSettings = value
	Dim objCHTMLDoc As CHTMLDoc

			For Each objCHTMLDoc In Me
				objCHTMLDoc.RunSettings = value
			Next
	End Set
	End Property

	Property SessionSettings() As JalriRel.CSessionSettings
	Get
		SessionSettings = mobjSessionSettings
	End Get
	Set(ByVal value As JalriRel.CSessionSettings)
		mobjSessionSettings = value
	Dim objCHTMLDoc As CHTMLDoc

			For Each objCHTMLDoc In Me
				objCHTMLDoc.SessionSettings = value
			Next
	End Set
	End Property

	''' <summary>
	''' Also used directly here: AddHTMLDoc and AddHTMLDocs call its GetFrameName to fill each new
	''' wrapper's HTMLDocFrameName, and AddHTMLDoc's traces call it too, so it needs to be set
	''' before documents are added.
	''' </summary>
	Property TargetBrowserHelper() As CyleNo.CTargetBrowserHelper
	Get
		TargetBrowserHelper = mobjTargetBrowserHelper
	End Get
	Set(ByVal value As CyleNo.CTargetBrowserHelper)
		mobjTargetBrowserHelper = value
	Dim objCHTMLDoc As CHTMLDoc

			For Each objCHTMLDoc In Me
				objCHTMLDoc.TargetBrowserHelper = value
			Next
	End Set
	End Property

	Property TargetHelper() As FTWin32.CTarget_Helper
	Get
		TargetHelper = mobjTargetHelper
	End Get
	Set(ByVal value As FTWin32.CTarget_Helper)
		mobjTargetHelper = value
	Dim objCHTMLDoc As CHTMLDoc

			For Each objCHTMLDoc In Me
				objCHTMLDoc.TargetHelper = value
			Next
	End Set
	End Property

	''' <summary>
	''' Not passed to wrappers. Remove and RemoveByIndex call its RemoveSTAThread with the wrapper's
	''' thread id, so it needs to be set before documents are removed; in RemoveByIndex a failing
	''' call ends the method with False and the wrapper stays in the collection.
	''' </summary>
	Property WebBrowserEventHandler() As QuataTia.CWebBrowserEventHandler
	Get
		WebBrowserEventHandler = mobjWebBrowserEventHandler
	End Get
	Set(ByVal value As QuataTia.CWebBrowserEventHandler)
		mobjWebBrowserEventHandler = value
	End Set
	End Property
	
#End Region

#Region " Initialize & Terminate "

	''' <summary>
	''' Puts the collection into its empty state: no parent key, first key "1", no document class or
	''' browser type, and every event flag off.
	''' </summary>
	Public Sub New()
	
		Try

			' These trace calls run only if Diagnostics already returns an object at this point;
			' otherwise construction proceeds silently.
			If Diagnostics IsNot Nothing Then
				If Diagnostics.IsTraceOn Then
					Diagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod)
				End If
			End If

			mstrParentBrowserKey = ""
			mintNextAvailableKey = 1
			mvenmHTMLDocumentClassType = genmHTMLDocumentClassType.NULL_TYPE
            mvenmBrowserType = genmBrowserType.NULL_TYPE
			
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
			
        Catch objE As System.Exception
            If Diagnostics IsNot Nothing Then
                If Diagnostics.IsTraceOn Then
                    Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = [" & objE.ToString & "]")
                End If
            End If
        Finally
            If Me.Diagnostics IsNot Nothing Then
                If Me.Diagnostics.IsTraceOn Then
                    Me.Diagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
                End If
            End If
        End Try
	
	End Sub

#End Region

#Region " IDisposable Support "

    ''' <summary>
    ''' Runs the cleanup once: it disposes every wrapper through ClearCollection(True), then drops
    ''' the shared references. The explicit path (blnDisposing True) and the finalizer path run the
    ''' same steps; the flag only changes the trace text. Errors are traced and execution resumes at
    ''' the next statement, so one failing step does not stop the rest of the cleanup.
    ''' </summary>
    Protected Overridable Shadows Sub Dispose(ByVal blnDisposing As Boolean)
		'**************************************************************************
		'* NOTE:	IF dispose is called by the Garbage Collector (blnDisposing = False)
		'*			we cannot rely upon any non-managed objects to still be alive.  If the class
		'*			contains references to any other managed classes, we should null the references
		'*			to those objects.  This allows those objects to be available for garbage collection
		'*			if there are no other references to those objects.
		'*
		'*			When the object is Disposing, we should let each of the managed objects
		'*			dispose thereself, then we null the reference to those classes to allow
		'*			the GC to collect the terminated objects.
		'*            INFO: https://docs.microsoft.com/en-us/dotnet/api/system.idisposable?redirectedfrom=MSDN&view=netframework-4.8
		'**************************************************************************
		
		On Error GoTo ErrHandler
		'If we have already Disposed of this object, quit
        If Not mblnDisposedValue Then
            If Diagnostics IsNot Nothing Then
                If Diagnostics.IsTraceOn Then
                    Diagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)

                    If blnDisposing Then
                        Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "blnDisposing = True -> Explicitly called programmatically")
                    Else
                        Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "blnDisposing = False -> Called by Garbage Collection via Finalize() method")
                    End If

                End If
            End If
			
            ' Wrappers are disposed while the shared objects are still set, because RemoveByIndex
            ' needs WebBrowserEventHandler to unregister each wrapper's thread and Diagnostics for
            ' tracing.
            ClearCollection(True)
			
            'Set variables with OBJECTS to NOTHING to remove the reference to the child object
            mobjMainHTMLDoc = Nothing
            ' Only the references are cleared; these shared objects are not disposed here, since
            ' wrappers and other owners may have held the same instances.
            mobjSessionSettings = Nothing
            mobjRunSettings = Nothing
            mobjTargetHelper = Nothing
            mobjFTSendInput = Nothing
            mobjTargetBrowserHelper = Nothing
            mobjWebBrowserEventHandler = Nothing
			
            ' Diagnostics is released only after this exit trace, so the trace can still be
            ' written.
            If Diagnostics IsNot Nothing Then
                If Diagnostics.IsTraceon = True Then
                    Diagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod())
                End If
            End If
			
            mobjDiagnostics = Nothing
        End If

		' Set even on a repeat call; the If above has already made that call skip all cleanup.
		mblnDisposedValue = True

ExitMethod:
		'Ignore any errors if being called from the garbage collector.
		On Error Resume Next
        Return

ErrHandler:
        If Diagnostics IsNot Nothing Then
            If Diagnostics.IsTraceon = True Then
                Diagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)

            End If
        End If
        ' Resume Next continues with the statement after the one that failed, so later references
        ' are still released.
        Resume Next

	End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Shadows Sub Dispose() Implements IDisposable.Dispose
		'Do NOT change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
		'Since we already disposed of ourselves, we DON'T want the GC called again on this object.
        System.GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region " Base Collection Functions - Add, Remove, Exists "

	''' <summary>
	''' Adds one document as a new wrapper, unless it is Nothing, has no body or is about:blank.
	''' First it removes at most one existing wrapper that holds the same document object, or whose
	''' document shares the same firstChild node, so a reloaded renderer replaces its old entry
	''' rather than sitting beside it. The new wrapper receives the next key, every shared setting,
	''' handle and event flag, and the event thread id used later to unregister it. Errors are
	''' traced and execution resumes at the next line.
	''' </summary>
	Public Overloads Sub AddHTMLDoc(ByRef objHTMLDoc As mshtml.HTMLDocument, Optional ByVal intWebBrowserEventThreadID As Integer = 0)

	Dim objNewDoc As CHTMLDoc
	Dim strOut As String
	Dim intCounter As Integer
	Dim intErrNum As Integer
	Dim strErrDesc As String

		'Add this HTMLDoc to the Collection
        On Error GoTo ErrHandler

		If Diagnostics IsNot Nothing Then
			If Diagnostics.IsTraceon = True Then
				Diagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, "ThreadID(" & CStr(intWebBrowserEventThreadID) & ")")
			End If
		End If
		
		' A Nothing document is ignored; only the enter and exit traces are written.
		If objHTMLDoc IsNot Nothing Then

			If Diagnostics IsNot Nothing Then
				If Diagnostics.IsTraceOn Then
					With Diagnostics
						.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "CANDIDATE CHTMLDoc object to add to collection:")
						.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objHTMLDoc.URL='" & objHTMLDoc.url & "'", 1)
						.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objHTMLDoc.nameProp = '" & objHTMLDoc.nameProp & "'", 1)
						.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objHTMLDoc.Frames.Name = '" & mobjTargetBrowserHelper.GetFrameName(objHTMLDoc) & "'", 1)
						.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objHTMLDoc.domain='" & objHTMLDoc.domain & "'", 1)
						strOut = "   (objHTMLDoc.Title=" & objHTMLDoc.title & ";"
						strOut = strOut & " objHTMLDoc.parentWindow.Name=" & objHTMLDoc.parentWindow.name & ";"
						strOut = strOut & " objHTMLDoc.body.tagName=" & objHTMLDoc.body.tagName & ";"
						strOut = strOut & " (objHTMLDoc.documentElement.offsetLeft, offsetTop, offsetHeight, offsetWidth) => (L=" & objHTMLDoc.documentElement.offsetLeft & ", T=" & objHTMLDoc.documentElement.offsetTop & ")(H=" & objHTMLDoc.documentElement.offsetHeight & ", W=" & objHTMLDoc.documentElement.offsetWidth & "))"
						.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, strOut, 2)
					End With
				End If
			End If
	
			' Documents without a body are not added; the same test is used below to skip bodyless
			' wrappers during the duplicate search.
			If objHTMLDoc.body Is Nothing Then
				'NO Body - skip this Document (do NOT add to the collection)
				If Diagnostics IsNot Nothing Then
					If Diagnostics.IsTraceOn Then
						Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objHTMLDoc.body Is Nothing -> Do NOT add the Document to the Collection!")
					End If
				End If
			ElseIf Replace(UCase(objHTMLDoc.url), " ", "") = "ABOUT:BLANK" Then
				If Diagnostics IsNot Nothing Then
					If Diagnostics.IsTraceOn Then
						Diagnostics.AddTraceDivider("*", 1)
						Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "This Document represents a TEMPORARY BLANK Document > Do NOT add it to the collection.", 1)
						Diagnostics.AddTraceDivider("*", 1)
					End If
				End If
			Else				

				'***********************************************************
				'* NOTE: To Remove ANY HTML Renderer (ActiveX) reference from the collection that
				'* represent a DUPLICATE Document, the NEW DUPLICATE Document (objHTMLDoc) MUST be the
				'* SAME Document object OR have the SAME objHTMLDoc.FirstChild
				'***********************************************************

				For Each objCHTMLDoc As CHTMLDoc in Me

					' First duplicate test, by object identity; the matching wrapper is removed
					' through RemoveDocument, which locates it by reference.
					If objCHTMLDoc.HTMLDoc Is objHTMLDoc Then

						If Diagnostics IsNot Nothing Then
							If Diagnostics.IsTraceon = True Then
								Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "(objDoc.HTMLDoc Is objHTMLDoc) -> DUPLICATE Document FOUND in the Collection -> REMOVE DUPLICATE Document from the collection!", 1)
								With Diagnostics
									.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "EXISTING, DUPLICATE Document to REMOVE (objDoc.HTMLDoc) -> Domain='" & objCHTMLDoc.HTMLDoc.domain & "'; NameProp='" & objCHTMLDoc.HTMLDoc.nameProp & "'; FrameName='" & mobjTargetBrowserHelper.GetFrameName(objCHTMLDoc.HTMLDoc) & "'", 2)
									.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Document being ADDED (objHTMLDoc) -> Domain='" & objHTMLDoc.domain & "'; NameProp='" & objHTMLDoc.nameProp & "'; FrameName='" & mobjTargetBrowserHelper.GetFrameName(objHTMLDoc) & "'", 2)
								End With
							End If
						End If

						If Me.RemoveDocument(objCHTMLDoc) Then

							If Diagnostics IsNot Nothing Then
								If Diagnostics.IsTraceon = True Then
									Diagnostics.AddTraceDivider("-")
									Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Found and removed Duplicate CHTMLDoc object from Collection -> Call -> GC.Collect")
									Diagnostics.AddTraceDivider("-")
								End If
							End If
							' After a removal found by identity, a full collection followed by
							' waiting for pending finalizers lets objects no longer referenced
							' after the removal be collected and finalized before the new wrapper
							' is created.
							System.GC.Collect()
							If Diagnostics IsNot Nothing Then
								If Diagnostics.IsTraceon = True Then
									Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Bef Call -> GC.WaitForPendingFinalizers")
								End If
							End If
							System.GC.WaitForPendingFinalizers()
							If Diagnostics IsNot Nothing Then
								If Diagnostics.IsTraceon = True Then
									Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Aft Call -> GC.WaitForPendingFinalizers")
								End If
							End If
						
						Else
							If Diagnostics IsNot Nothing Then
								If Diagnostics.IsTraceon = True Then
									Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Failed to remove Duplicate CHTMLDoc object from Collection")
								End If
							End If
						End If
						' Only the first match is removed, and leaving the loop at once also
						' avoids continuing to enumerate a collection that has just changed.
						Exit For
						
					ElseIf objCHTMLDoc.HTMLDoc.body Is Nothing Then
						'NO Body - skip this Document for the comparison
						If Diagnostics IsNot Nothing Then
							If Diagnostics.IsTraceOn Then
								Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Current objDoc being examined has objDoc.HTMLDoc.body = Nothing -> Skip this objDoc for comparison to the HTMLDocument being Added to the Collection", 1)
							End If
						End If
					Else
						' Second duplicate test: both documents share the same firstChild node
						' object. Reaching it requires the existing wrapper's document to have a
						' body; unlike the identity case, this removal is not followed by a forced
						' collection and its result is not checked.
						If objCHTMLDoc.HTMLDoc.firstChild Is objHTMLDoc.firstChild Then
							If Diagnostics IsNot Nothing Then
								If Diagnostics.IsTraceon = True Then
									Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "(objDoc.HTMLDoc.FirstChild Is objHTMLDoc.FirstChild) -> DUPLICATE Document FOUND in the Collection (SAME FIRST CHILD Detected) -> REMOVE DUPLICATE Document from the collection!", 1)
									With Diagnostics
										.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "EXISTING, DUPLICATE Document to REMOVE (objDoc.HTMLDoc) -> Domain='" & objCHTMLDoc.HTMLDoc.domain & "'; NameProp='" & objCHTMLDoc.HTMLDoc.nameProp & "'; FrameName='" & mobjTargetBrowserHelper.GetFrameName(objCHTMLDoc.HTMLDoc) & "'", 2)
										.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Document being ADDED (objHTMLDoc) -> Domain='" & objHTMLDoc.domain & "'; NameProp='" & objHTMLDoc.nameProp & "'; FrameName='" & mobjTargetBrowserHelper.GetFrameName(objHTMLDoc) & "'", 2)
									End With
								End If
							End If

							'Remove the DUPLICATE Document
							RemoveDocument(objCHTMLDoc)
							Exit For
						End If
					End If

				Next
				
				'***********************************
				'* ADD the CHTMLDoc Object to the Collection
				'***********************************
				If Diagnostics IsNot Nothing Then
					If Diagnostics.IsTraceon = True Then
						Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "ADD NEW CHTMLDoc object to collection.", 1)
					End If
				End If
				' The wrapper is fully configured before Me.Add, so it is complete when it first
				' appears in the collection.
				objNewDoc = New CHTMLDoc
				With objNewDoc
					.HTMLDoc = objHTMLDoc
					.Diagnostics = mobjDiagnostics
					.ParentBrowserKey = mstrParentBrowserKey
					' The same counter value becomes the wrapper's own Key and its collection key
					' in Me.Add below; with mintNextAvailableKey = 5 the wrapper is stored as "5"
					' and the counter becomes 6.
					.Key = CStr(mintNextAvailableKey)
					' Kept so removal can pass it, as a string, to
					' WebBrowserEventHandler.RemoveSTAThread; callers that omit the argument store
					' 0.
					.WebBrowserEventThreadID = intWebBrowserEventThreadID
					.FTSendInput = mobjFTSendInput
					.SessionSettings = mobjSessionSettings
					.RunSettings = mobjRunSettings
					.TargetBrowserHelper = mobjTargetBrowserHelper
					.TargetHelper = mobjTargetHelper
					' Hooked here and unhooked in Remove and RemoveByIndex, so this wrapper's
					' RefindHwndIEServer reaches the collection's handler and is re-raised.
					AddHandler .RefindHwndIEServer, AddressOf RefindHwndIEServer_EventHandler
				
					.BrowserType = mvenmBrowserType
					
					.BrowserType = mvenmBrowserType
					.HwndIEServer = mhwndIEServer
					.HwndTopParentWindow = mhwndTopParentWindow
					.HwndIEFrameTab = mhwndIEFrameTab
					.HwndMainIEFrame = mhwndMainIEFrame
					
					' Copies the collection's current flags, so a document added later handles the
					' same events as the ones already present.
					.HandleHTMLDocEvent(genmHTMLEventType.ONCLICK) = mblnHandleOnClick
					.HandleHTMLDocEvent(genmHTMLEventType.ONFOCUSIN) = mblnHandleOnFocusIn
					.HandleHTMLDocEvent(genmHTMLEventType.ONFOCUSOUT) = mblnHandleOnFocusOut
					.HandleHTMLDocEvent(genmHTMLEventType.ONKEYDOWN) = mblnHandleOnKeyDown
					.HandleHTMLDocEvent(genmHTMLEventType.ONKEYPRESS) = mblnHandleOnKeyPress
					.HandleHTMLDocEvent(genmHTMLEventType.ONKEYUP) = mblnHandleOnKeyUp
					.HandleHTMLDocEvent(genmHTMLEventType.ONMOUSEDOWN) = mblnHandleOnMouseDown
					.HandleHTMLDocEvent(genmHTMLEventType.ONMOUSEMOVE) = mblnHandleOnMouseMove
					.HandleHTMLDocEvent(genmHTMLEventType.ONMOUSEOVER) = mblnHandleOnMouseOver
					.HandleHTMLDocEvent(genmHTMLEventType.ONMOUSEUP) = mblnHandleOnMouseUp
				End With	
				With objNewDoc
					If Diagnostics IsNot Nothing Then
						If Diagnostics.IsTraceon = True Then
							Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE call to InitTables() to collect all Tables in the Document.")
						End If
					End If
					' Collects the document's tables into the wrapper before it is added, so
					' callers never see a wrapper whose Tables are not yet filled.
					.Tables.InitTables(objHTMLDoc)
					If Diagnostics IsNot Nothing Then
						If Diagnostics.IsTraceon = True Then
							Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER call to InitTables() to collect all Tables in the Document -> Found " & CStr(.Tables.Count) & " Tables.")
							Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE call to STORE the Document's FrameName -> objNewDoc.HTMLDocFrameName = objHTMLDoc.parentWindow.name")
						End If
					End If
					' The frame name comes from TargetBrowserHelper rather than being read from
					' the document here.
					.HTMLDocFrameName = mobjTargetBrowserHelper.GetFrameName(objHTMLDoc)
					If Diagnostics IsNot Nothing Then
						If Diagnostics.IsTraceon = True Then
							Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER call to STORE the Document's FrameName -> objNewDoc.HTMLDocFrameName='" & .HTMLDocFrameName & "'")
						End If
					End If
				End With	
				 
				If Diagnostics IsNot Nothing Then
					If Diagnostics.IsTraceon = True Then
						If Me.Count = 0 Then
							Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "NO Existing Documents BEFORE ADDING the NEW Document", 1)
						Else
							Diagnostics.AddTraceDivider("*", 1)
							Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Existing Documents BEFORE ADDING the NEW Document", 2)
							intCounter = 1
							For Each objCHTMLDoc As CHTMLDoc in Me
								objCHTMLDoc.AddHTMLDocTraceItem(System.Reflection.MethodBase.GetCurrentMethod, CStr(intCounter), 2)
								Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "-> HwndIEServer(" & Hex(objCHTMLDoc.HwndIEServer.ToInt32) & ") -> HwndIEFrameTab(" & Hex(objCHTMLDoc.HwndIEFrameTab.ToInt32) & ") -> HwndMainIEFrame(" & Hex(objCHTMLDoc.HwndMainIEFrame.ToInt32) & ") -> HwndTopParentWindow(" & Hex(objCHTMLDoc.HwndTopParentWindow.ToInt32) & ")", 3)
								intCounter = intCounter + 1
							Next
							Diagnostics.AddTraceDivider("*", 1)
						End If
					End If
				End If
		
				' Stored under the same key string the wrapper was given above; the counter then
				' advances so the next document gets a fresh key.
				Me.Add(objNewDoc, CStr(mintNextAvailableKey))
				mintNextAvailableKey = mintNextAvailableKey + 1
				
				If Diagnostics IsNot Nothing Then
					If Diagnostics.IsTraceon = True Then
						Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "NEW Document -> HwndIEServer(" & Hex(objNewDoc.HwndIEServer.ToInt32) & ") -> HwndIEFrameTab(" & Hex(objNewDoc.HwndIEFrameTab.ToInt32) & ") -> HwndMainIEFrame(" & Hex(objNewDoc.HwndMainIEFrame.ToInt32) & ") -> HwndTopParentWindow(" & Hex(objNewDoc.HwndTopParentWindow.ToInt32) & ")", 1)
						Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Successfully ADDED CHTMLDoc(Key='" & objNewDoc.Key & "') to Collection.", 1)
						Diagnostics.AddTraceDivider("*", 1)
						Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Existing Documents AFTER ADDING the NEW Document", 2)
						intCounter = 1
						For Each objCHTMLDoc As CHTMLDoc in Me
							objCHTMLDoc.AddHTMLDocTraceItem(System.Reflection.MethodBase.GetCurrentMethod, CStr(intCounter), 2)
							intCounter = intCounter + 1
						Next
						Diagnostics.AddTraceDivider("*", 1)
					End If
				End If
		
			End If
		End If
		
' Reached after a normal run and also when the document was skipped; only the local reference is
' dropped, and the collection keeps the wrapper it added.
ExitMethod:
		'Ignore any errors if being called from the garbage collector.
		On Error Resume Next
		'*******************
		'* Explicitly set refrence to the CHTMLDoc object with NOTHING to remove the object from memory
		'*******************
		objNewDoc = Nothing
		If Diagnostics IsNot Nothing Then
			If Diagnostics.IsTraceon = True Then
				Diagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, "ThreadID(" & CStr(intWebBrowserEventThreadID) & ")")
			End If
		End If
		Exit Sub

ErrHandler:
		intErrNum = Err.Number
		strErrDesc = Err.Description
		If Diagnostics IsNot Nothing Then
			If Diagnostics.IsTraceOn Then
				Diagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNum, strErrDesc)
			End If
		End If
		' Resume Next continues at the statement after the failing one, so a failure in one setup
		' step does not stop the wrapper from being added.
		Resume Next

	End Sub

	''' <summary>
	''' With blnDisposeChildObjects True, each wrapper goes through RemoveByIndex (thread
	''' unregistered, event unhooked, disposed); with False, the wrappers are dropped by
	''' MyBase.Clear without that cleanup. The key counter is not reset either way.
	''' </summary>
	Public Sub ClearCollection(ByVal blnDisposeChildObjects As Boolean)

        On Error GoTo ErrHandler
        If Me.Diagnostics IsNot Nothing Then
            If Me.Diagnostics.IsTraceOn Then
                Me.Diagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
            End If
        End If

        If blnDisposeChildObjects Then
			Dim intIndex As Integer
			' Walks positions from Count down to 1, so each removal leaves the positions still to
			' be visited unchanged; with 3 items it removes 3, then 2, then 1.
			For intIndex = Me.Count To 1 Step -1
				Call Me.RemoveByIndex(intIndex)
			Next
		End If
		
		' After the disposing loop this finds only documents whose removal failed. Otherwise it
		' matters only when blnDisposeChildObjects is False.
		MyBase.Clear()
		
ExitMethod:
		'Ignore any errors if being called from the garbage collector.
		On Error Resume Next
        If Me.Diagnostics IsNot Nothing Then
            If Me.Diagnostics.IsTraceOn Then
                Me.Diagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
            End If
        End If
		Exit Sub
		
		'***********************************************************************************************
ErrHandler:
		'***********************************************************************************************
        If Me.Diagnostics IsNot Nothing Then
            If Me.Diagnostics.IsTraceOn Then
                Me.Diagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
            End If
        End If
        Resume Next

	End Sub

	''' <summary>
	''' Returns the wrapper whose document is the same object as MainHTMLDoc, or Nothing when
	''' MainHTMLDoc is unset or no wrapper holds it; matching is by reference, not by URL or
	''' content.
	''' </summary>
	Public Function GetMainCHTMLDoc() As CHTMLDoc

        On Error GoTo ErrHandler

		GetMainCHTMLDoc = Nothing

		' Without a main document there is nothing to match, and the result stays Nothing.
		If mobjMainHTMLDoc Is Nothing Then GoTo ExitMethod
		
		For Each objCHTMLDoc As CHTMLDoc in Me
			If objCHTMLDoc.HTMLDoc Is mobjMainHTMLDoc Then
				GetMainCHTMLDoc = objCHTMLDoc
				Exit For
			End If
		Next
		
ExitMethod:
		'Ignore any errors if being called from the garbage collector.
		On Error Resume Next
		Exit Function
	
ErrHandler:
		If Diagnostics IsNot Nothing Then
			If Diagnostics.IsTraceOn Then
				Diagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
			End If
		End If
		Resume Next

	End Function

	''' <summary>
	''' Decides whether a wrapper's document can no longer be used. A Nothing wrapper, or one whose
	''' HTMLDoc is Nothing, is stale at once. Otherwise five reads (body.tagName, domain, nameProp,
	''' url and parentWindow.name) are each tried under On Error Resume Next, and the document
	''' counts as stale only when all five raise; if body.tagName fails but domain returns a value,
	''' the result is False. The wrapper itself is never changed or removed here.
	''' </summary>
	Public Function IsStaleDocument(ByRef objHTMLDoc As CHTMLDoc) As Boolean

	Dim intErrNum As Integer
	Dim strErrDesc As String
	
	Dim strTest As String
	Dim blnHTMLDocIsNothing As Boolean
	Dim blnBodyValid As Boolean
	Dim blnDomainValid As Boolean
	Dim blnNamePropValid As Boolean
	Dim blnURLValid As Boolean
	Dim blnFrameNameValid As Boolean

		On Error GoTo ErrHandler
		
		IsStaleDocument = False
		
		If Diagnostics IsNot Nothing Then
			If Diagnostics.IsTraceOn Then
				Diagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
			End If
		End If

		If objHTMLDoc Is Nothing Then
			IsStaleDocument = True
			If Diagnostics IsNot Nothing Then
				If Diagnostics.IsTraceOn Then
					Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objHTMLDoc Is Nothing")
				End If
			End If
		Else

			'**********************************************************************************************
			'> NOTE: UNABLE TO PREDICT WHICH ONE OF THESE TESTS WILL RETURN A NON-ZERO ERRNUM IF
			'>			   THE DOCUMENT HAS GONE STALE. THE ONLY THING THAT IS CONSISTENT IS THAT ***ALL***
			'>			   WILL RETURN A NON-ZERO ERRNUM IF THEY FIND THAT THE CHTMLDOC HAS GONE STALE.
			'>			   EACH TEST RUNS UNDER ON ERROR RESUME NEXT, AND THE DOCUMENT IS DECLARED
			'>			   ***STALE*** ONLY IF ALL OF THEM RETURN A NON-ZERO ERRNUM.
			'**********************************************************************************************
			'Note: accessing a stale document can fail with error 0x80004005 - E_FAIL = Unspecified error

			On Error Resume Next
			' An error while reading HTMLDoc itself is only traced; the five probes below still
			' run and decide the result on their own.
			blnHTMLDocIsNothing = (objHTMLDoc.HTMLDoc Is Nothing)
			If Err.Number <> 0 Then
				If Diagnostics IsNot Nothing Then
					If Diagnostics.IsTraceOn Then
						intErrNum = Err.Number
						strErrDesc = Err.Description
						Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objHTMLDoc.HTMLDoc -> ERROR " & CStr(intErrNum) & ":'" & strErrDesc & "'")
					End If
				End If
			ElseIf blnHTMLDocIsNothing Then
				IsStaleDocument = True
				If Diagnostics IsNot Nothing Then
					If Diagnostics.IsTraceOn Then
						Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objHTMLDoc.HTMLDoc Is Nothing")
					End If
				End If
				GoTo ExitMethod
			End If
			' Clearing Err after each probe means the next Err.Number test sees only the next
			' probe's error and not one left over from earlier.
			Err.Clear()

			On Error Resume Next
			strTest = objHTMLDoc.HTMLDoc.body.tagName
			If Err.Number <> 0 Then
				blnBodyValid = False
				If Diagnostics IsNot Nothing Then
					If Diagnostics.IsTraceOn Then
						intErrNum = Err.Number
						strErrDesc = Err.Description
						Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objHTMLDoc.HTMLDoc.body.tagName -> ERROR " & CStr(intErrNum) & ":'" & strErrDesc & "'")
					End If
				End If
			Else
				blnBodyValid = True
				If Diagnostics IsNot Nothing Then
					If Diagnostics.IsTraceOn Then
						Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objHTMLDoc.HTMLDoc.body.tagName = '" & objHTMLDoc.HTMLDoc.body.tagName & "'")
					End If
				End If
			End If
			Err.Clear()

			'Access membership in the domain, distinguishes from tagName, since only Document objects have a Domain
			On Error Resume Next
			strTest = objHTMLDoc.HTMLDoc.domain
			If Err.Number <> 0 Then
				blnDomainValid = False
				If Diagnostics IsNot Nothing Then
					If Diagnostics.IsTraceOn Then
						intErrNum = Err.Number
						strErrDesc = Err.Description
						Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objHTMLDoc.HTMLDoc.domain -> ERROR " & CStr(intErrNum) & ":'" & strErrDesc & "'")
					End If
				End If
			Else
				blnDomainValid = True
				If Diagnostics IsNot Nothing Then
					If Diagnostics.IsTraceOn Then
						Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objHTMLDoc.HTMLDoc.domain = '" & objHTMLDoc.HTMLDoc.domain & "'")
					End If
				End If
			End If
			Err.Clear()

			'Access membership in the Name property, once the IE Document has been invalidated, will throw an exception.
			On Error Resume Next
			strTest = objHTMLDoc.HTMLDoc.nameProp
			If Err.Number <> 0 Then
				blnNamePropValid = False
				If Diagnostics IsNot Nothing Then
					If Diagnostics.IsTraceOn Then
						intErrNum = Err.Number
						strErrDesc = Err.Description
						Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objHTMLDoc.HTMLDoc.nameProp -> ERROR " & CStr(intErrNum) & ":'" & strErrDesc & "'")
					End If
				End If
			Else
				blnNamePropValid = True
				If Diagnostics IsNot Nothing Then
					If Diagnostics.IsTraceOn Then
						Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objHTMLDoc.HTMLDoc.nameProp = '" & objHTMLDoc.HTMLDoc.nameProp & "'")
					End If
				End If
			End If
			Err.Clear()

			'Access the URL, once the IE Document has been invalidated, will throw an exception.
			On Error Resume Next
			strTest = objHTMLDoc.HTMLDoc.url
			If Err.Number <> 0 Then
				blnURLValid = False
				If Diagnostics IsNot Nothing Then
					If Diagnostics.IsTraceOn Then
						intErrNum = Err.Number
						strErrDesc = Err.Description
						Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objHTMLDoc.HTMLDoc.URL -> ERROR " & CStr(intErrNum) & ":'" & strErrDesc & "'")
					End If
				End If
			Else
				blnURLValid = True
				If Diagnostics IsNot Nothing Then
					If Diagnostics.IsTraceOn Then
						Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objHTMLDoc.HTMLDoc.URL = '" & objHTMLDoc.HTMLDoc.url & "'")
					End If
				End If
			End If
			Err.Clear()

			'Access the Parent Window's frame name, once the IE Document has been invalidated, will throw an exception.
			On Error Resume Next
			strTest = objHTMLDoc.HTMLDoc.parentWindow.name
			If Err.Number <> 0 Then
				blnFrameNameValid = False
				If Diagnostics IsNot Nothing Then
					If Diagnostics.IsTraceOn Then
						intErrNum = Err.Number
						strErrDesc = Err.Description
						Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objHTMLDoc.HTMLDoc.parentWindow.name -> ERROR " & CStr(intErrNum) & ":'" & strErrDesc & "'")
					End If
				End If
			Else
				blnFrameNameValid = True
				If Diagnostics IsNot Nothing Then
					If Diagnostics.IsTraceOn Then
						Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objHTMLDoc.HTMLDoc.parentWindow.name = '" & strTest & "'")
					End If
				End If
			End If
			Err.Clear()

			' Normal error handling is restored before the final combination, so an error after
			' this point goes to ErrHandler.
			On Error GoTo ErrHandler		
		
			If (Not blnBodyValid) And (Not blnDomainValid) And (Not blnNamePropValid) And (Not blnURLValid) And (Not blnFrameNameValid) Then
				'Every test threw an exception, so the document is stale.
				IsStaleDocument = True
			End If
			
		End If


ExitMethod:
		'Ignore any errors if being called from the garbage collector.
		On Error Resume Next
		Exit Function

ErrHandler:
		If Diagnostics IsNot Nothing Then
			If Diagnostics.IsTraceOn Then
				intErrNum = Err.Number
				strErrDesc = Err.Description
				Diagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNum, strErrDesc)
			End If
		End If
		Resume Next
		

	End Function

	''' <summary>
	''' Removes by key with the same cleanup as RemoveByIndex and returns MyBase.Remove's result, or
	''' False when no wrapper has the key. Its handler resumes at the next statement, so a failing
	''' cleanup step does not prevent the base removal, unlike RemoveByIndex.
	''' </summary>
	Public Overrides Function Remove(ByVal strKey As String) As Boolean

	Dim objDoc As CHTMLDoc = Nothing
	
        'Overloaded Remove Method that, given a string key, will remove that item from the collection & return True if
        'successful, False otherwise.
		On Error GoTo ErrHandler
		Remove = False
		
		objDoc = Me.HTMLDoc(strKey)
		' An unknown key is not an error: the method simply returns False.
		If objDoc Is Nothing Then GoTo ExitMethod

		' Uses the thread id stored by AddHTMLDoc, passed as a string.
		mobjWebBrowserEventHandler.RemoveSTAThread(CStr(objDoc.WebBrowserEventThreadID))
        
        'Release the event subscription to the child collection item object to create a Dangling reference for GC.Collect
        RemoveHandler objDoc.RefindHwndIEServer, AddressOf RefindHwndIEServer_EventHandler
        ' The handler is detached before Dispose, so the disposed wrapper no longer holds a
        ' delegate back to this collection and cannot raise into it.
        objDoc.Dispose()				'Free the object resources
        objDoc = Nothing			'Remove the reference
        
        ' The base removal comes last, after the wrapper has been cleaned up, and its result
        ' becomes this method's return value.
        Remove = MyBase.Remove(strKey)

ExitMethod:
		'Ignore any errors if being called from the garbage collector.
		On Error Resume Next
		objDoc = Nothing
		Exit Function

ErrHandler:
		If Diagnostics IsNot Nothing Then
			If Diagnostics.IsTraceOn Then
				Diagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
			End If
		End If
		Resume Next

	End Function

	''' <summary>
	''' Overrides the base RemoveAt so that position-based removal also cleans up the wrapper; the
	''' Boolean from RemoveByIndex is discarded.
	''' </summary>
	Public Overrides Sub RemoveAt(ByVal intPositionIndex As Integer)

        'Overloaded Remove Method that, given an Integer Position Index, will remove that item from the collection.
		On Error GoTo ErrHandler

		Call Me.RemoveByIndex(intPositionIndex)

ExitMethod:
		'Ignore any errors if being called from the garbage collector.
		On Error Resume Next
		Exit Sub

ErrHandler:
		If Diagnostics IsNot Nothing Then
			If Diagnostics.IsTraceOn Then
				Diagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
			End If
		End If
		Resume Next

	End Sub

	''' <summary>
	''' Main removal path, used by RemoveAt, RemoveDocument and ClearCollection: unregister the
	''' wrapper's event thread, detach its event, dispose it, then remove the slot from the base
	''' collection. Returns True only when all of these ran; an empty position returns False. On any
	''' error, Resume ExitMethod skips the remaining steps, so the result stays False and the item
	''' can remain in the collection.
	''' </summary>
	Public Function RemoveByIndex(ByVal intPositionIndex As Integer) As Boolean

	Dim objDoc As CHTMLDoc = Nothing
	
		'Overloaded Remove Method that, given an Integer Position Index, will remove that item from the collection & return True if
        'successful, False otherwise.

		On Error GoTo ErrHandler
		RemoveByIndex = False
		
		objDoc = Me.HTMLDoc(intPositionIndex)
		If objDoc Is Nothing Then GoTo ExitMethod

		mobjWebBrowserEventHandler.RemoveSTAThread(CStr(objDoc.WebBrowserEventThreadID))
        
        'Release the event subscription to the child collection item object to create a Dangling reference for GC.Collect
        RemoveHandler objDoc.RefindHwndIEServer, AddressOf RefindHwndIEServer_EventHandler
        objDoc.Dispose()				'Free the object resources
        objDoc = Nothing			'Remove the reference
        
        ' The slot is removed last, so the position stays valid for the lookup and cleanup above.
        MyBase.RemoveAt(intPositionIndex)
        RemoveByIndex = True

ExitMethod:
		'Ignore any errors if being called from the garbage collector.
		On Error Resume Next
		objDoc = Nothing
		Exit Function
		
ErrHandler:
		If Diagnostics IsNot Nothing Then
			If Diagnostics.IsTraceOn Then
				Diagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
			End If
		End If
		' Unlike the other handlers here, this jumps straight to ExitMethod, so no step after the
		' failure runs.
		Resume ExitMethod

	End Function

	''' <summary>
	''' Removes every wrapper that IsStaleDocument reports stale and returns True if at least one
	''' was removed. With stale wrappers at positions 1 and 3, the first pass removes position 1,
	''' the second pass removes the former position 3 (now 2), and a third pass finds none and
	''' leaves the loop.
	''' </summary>
	Public Function RemoveStaleDocuments() As Boolean

	Dim intErrNum As Integer
	Dim strErrDesc As String
	
		On Error GoTo ErrHandler
		
		RemoveStaleDocuments = False

		If Diagnostics IsNot Nothing Then
			If Diagnostics.IsTraceOn Then
				Diagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
				Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Clear out ALL STALE CHTMLDoc objects > There are " & CStr(Me.Count) & " Document Objects in the Collection.")
			End If
		End If

		Do
			' Each successful removal restarts this scan from the first wrapper through Continue
			' Do instead of enumerating a changed collection; a stale wrapper whose removal fails
			' is passed over, so a pass can still complete.
			For Each objCHTMLDoc As CHTMLDoc in Me
				If Me.IsStaleDocument(objCHTMLDoc) Then
					If Diagnostics IsNot Nothing Then
						If Diagnostics.IsTraceOn Then
							Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FOUND a STALE Document > BEFORE calling > RemoveDocument()")
						End If
					End If
					If Me.RemoveDocument(objCHTMLDoc) Then
						RemoveStaleDocuments = True
						If Diagnostics IsNot Nothing Then
							If Diagnostics.IsTraceOn Then
								Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER calling > RemoveDocument(). There are now " & CStr(Me.Count) & " Document Objects in the Collection.")
							End If
						End If
						'The collection changed - start the scan again
						Continue Do
					End If
				End If
			Next
			' Reached only after a full pass in which nothing was removed.
			Exit Do
		Loop

ExitMethod:
		'Ignore any errors if being called from the garbage collector.
		On Error Resume Next
		If Diagnostics IsNot Nothing Then
			If Diagnostics.IsTraceon = True Then
				Diagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
			End If
		End If

		Exit Function

ErrHandler:
		intErrNum = Err.Number
		strErrDesc = Err.Description
		If Diagnostics IsNot Nothing Then
			If Diagnostics.IsTraceOn Then
				Diagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNum, strErrDesc)
			End If
		End If
		Resume Next

	End Function

	''' <summary>
	''' Adds a document and then, recursively, the document of each of its frames, depth-first in
	''' frame order. A main document with two frames, the second holding one frame of its own, gets
	''' keys n, n+1, n+2 and n+3, with the nested frame last. Unlike AddHTMLDoc, it skips no
	''' bodyless, about:blank or duplicate documents and sets no event thread id.
	''' </summary>
	Private Sub AddHTMLDocs(ByRef objHTMLDoc As mshtml.HTMLDocument)

	Dim intCounter As Integer
	Dim objNewDoc As CHTMLDoc
	
		'Add this HTMLDoc to the Collection
        On Error GoTo ErrHandler
		If Diagnostics IsNot Nothing Then
			If Diagnostics.IsTraceon = True Then
				Diagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 4)
			End If
		End If
		' A Nothing document adds nothing, which also ends the recursion for a frame whose
		' document came back as Nothing.
		If objHTMLDoc IsNot Nothing Then
			'*********************************
			'* Add Current HTMLDoc to Collection
			'*********************************
	        objNewDoc = New CHTMLDoc
			With objNewDoc
				.Diagnostics = mobjDiagnostics
				.HTMLDoc = objHTMLDoc
				.Diagnostics = mobjDiagnostics
				.ParentBrowserKey = mstrParentBrowserKey
				.Key = CStr(mintNextAvailableKey)
				.FTSendInput = mobjFTSendInput
				.SessionSettings = mobjSessionSettings
				.RunSettings = mobjRunSettings
				.TargetBrowserHelper = mobjTargetBrowserHelper
				.TargetHelper = mobjTargetHelper
				AddHandler .RefindHwndIEServer, AddressOf RefindHwndIEServer_EventHandler
				.BrowserType = mvenmBrowserType
				.HwndIEServer = mhwndIEServer
				.HwndTopParentWindow = mhwndTopParentWindow
				.HwndIEFrameTab = mhwndIEFrameTab
				.HwndMainIEFrame = mhwndMainIEFrame
				
				.HandleHTMLDocEvent(genmHTMLEventType.ONCLICK) = mblnHandleOnClick
				.HandleHTMLDocEvent(genmHTMLEventType.ONFOCUSIN) = mblnHandleOnFocusIn
				.HandleHTMLDocEvent(genmHTMLEventType.ONFOCUSOUT) = mblnHandleOnFocusOut
				.HandleHTMLDocEvent(genmHTMLEventType.ONKEYDOWN) = mblnHandleOnKeyDown
				.HandleHTMLDocEvent(genmHTMLEventType.ONKEYPRESS) = mblnHandleOnKeyPress
				.HandleHTMLDocEvent(genmHTMLEventType.ONKEYUP) = mblnHandleOnKeyUp
				.HandleHTMLDocEvent(genmHTMLEventType.ONMOUSEDOWN) = mblnHandleOnMouseDown
				.HandleHTMLDocEvent(genmHTMLEventType.ONMOUSEMOVE) = mblnHandleOnMouseMove
				.HandleHTMLDocEvent(genmHTMLEventType.ONMOUSEOVER) = mblnHandleOnMouseOver
				.HandleHTMLDocEvent(genmHTMLEventType.ONMOUSEUP) = mblnHandleOnMouseUp
			End With
			With objNewDoc
				If Diagnostics IsNot Nothing Then
				If Diagnostics.IsTraceon = True Then
					With Diagnostics
						.AddTraceDivider("+", 4)
						.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "ADD NEW CHTMLDoc object to collection:", 4)
						objNewDoc.AddHTMLDocTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objNewDoc", 4)
						.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "-> HwndIEServer(" & Hex(objNewDoc.HwndIEServer.ToInt32) & ") -> HwndIEFrameTab(" & Hex(objNewDoc.HwndIEFrameTab.ToInt32) & ") -> HwndMainIEFrame(" & Hex(objNewDoc.HwndMainIEFrame.ToInt32) & ") -> HwndTopParentWindow(" & Hex(objNewDoc.HwndTopParentWindow.ToInt32) & ")", 5)
						.AddTraceDivider("+", 4)
						.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE call to InitTables() to collect all Tables in the Document.", 4)
					End With
				End If
				End If
				.Tables.InitTables(objHTMLDoc)
				If Diagnostics IsNot Nothing Then
				If Diagnostics.IsTraceon = True Then
					Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER call to InitTables() to collect all Tables in the Document -> Found " & CStr(.Tables.Count) & " Tables.", 4)
					Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE call to STORE the Document's FrameName > objNewDoc.HTMLDocFrameName = objHTMLDoc.frames.Name", 4)
				End If
				End If
				.HTMLDocFrameName = mobjTargetBrowserHelper.GetFrameName(objHTMLDoc)
				If Diagnostics IsNot Nothing Then
				If Diagnostics.IsTraceon = True Then
					Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER call to STORE the Document's FrameName > objNewDoc.HTMLDocFrameName='" & .HTMLDocFrameName & "'", 4)
				End If
				End If
			End With	
			 
			' The parent is stored before its frames are visited, so in key order a document
			' always comes before its own frames.
			MyBase.Add(objNewDoc, CStr(mintNextAvailableKey))
			mintNextAvailableKey = mintNextAvailableKey + 1
			If Diagnostics IsNot Nothing Then
			If Diagnostics.IsTraceOn Then
				With Diagnostics
					.AddTraceDivider("*", 4)
					.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "ADDED CHTMLDoc(Key='" & objNewDoc.Key & "') to Collection.", 4)
					.AddTraceDivider("*", 4)
				End With
			End If
			End If
				
			'* ADD all FRAMEs into the collection as IFrame elements
			For intCounter = 0 To objHTMLDoc.frames.length - 1
				If Diagnostics IsNot Nothing Then
					If Diagnostics.IsTraceon = True Then
						Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE RECURSIVE call to AddHTMLDocs() to add Frame Document > objHTMLDoc.frames.Item(" & CStr(intCounter) & ").Document.", 6)
					End If
				End If
				' Each frame is read as an IHTMLWindow2 whose document is cast to HTMLDocument and
				' added recursively; if that read or cast fails, the error is traced and Resume
				' Next moves on to the following frame.
				AddHTMLDocs(CType(CType(objHTMLDoc.frames.item(CObj(intCounter)), mshtml.IHTMLWindow2).document, mshtml.HTMLDocument))
				If Diagnostics IsNot Nothing Then
					If Diagnostics.IsTraceon = True Then
						Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "RETURNED from RECURSIVE call to AddHTMLDocs() to add Frame Document > objHTMLDoc.frames.Item(" & CStr(intCounter) & ").Document.", 6)
					End If
				End If
			Next

		End If
			
ExitMethod:
		If Diagnostics IsNot Nothing Then
			If Diagnostics.IsTraceOn Then
				Diagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 4)
			End If
		End If
		'Ignore any errors if being called from the garbage collector.
		On Error Resume Next
		Exit Sub

ErrHandler:
		If Diagnostics IsNot Nothing Then
			If Diagnostics.IsTraceOn Then
				Diagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
			End If
		End If
		Resume Next

	End Sub 'AddHTMLDocs

	''' <summary>
	''' Finds the wrapper by reference, scanning positions 1 to Count, and removes it through
	''' RemoveByIndex, returning that result; returns False when the wrapper is not in the
	''' collection. Only the first position holding the reference is removed.
	''' </summary>
	Private Function RemoveDocument(ByRef objDocToRemove As CHTMLDoc) As Boolean

	Dim intIterator As Integer
	Dim intCounter As Integer
	
	Dim intErrNum As Integer
	Dim strErrDesc As String
	
        'Remove the ENTIRE document object from the collection.
		On Error GoTo ErrHandler
		RemoveDocument = False

		If Diagnostics IsNot Nothing Then
			If Diagnostics.IsTraceon = True Then
				Diagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
			End If
		End If
		
		' Count is read once when the loop starts; the loop exits right after a removal, so the
		' shrinking collection is never indexed past its end.
		For intIterator = 1 To Me.Count
			If objDocToRemove Is Me.HTMLDoc(intIterator) Then
				If Diagnostics IsNot Nothing Then
				If Diagnostics.IsTraceon = True Then
					With Diagnostics
						.AddTraceDivider("*", 1)
						.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Found Document to REMOVE (Document #" & CStr(intIterator) & ") -> Existing Documents BEFORE Removing the Document", 2)
						intCounter = 1
						For Each objCHTMLDoc As CHTMLDoc in Me
							objCHTMLDoc.AddHTMLDocTraceItem(System.Reflection.MethodBase.GetCurrentMethod, CStr(intCounter), 2)
							intCounter = intCounter + 1
						Next
						.AddTraceDivider("*", 1)
					End With
				End If
				End If
				' The result reflects the full cleanup in RemoveByIndex, not just the match, so a
				' match whose cleanup fails still returns False.
				RemoveDocument = Me.RemoveByIndex(intIterator)
				If Diagnostics IsNot Nothing Then
					If Diagnostics.IsTraceon = True Then
						With Diagnostics
							.AddTraceDivider("*", 1)
							.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Found and REMOVED the Document from the Collection -> Existing Documents AFTER Removing the Document", 2)
							intCounter = 1
							For Each objCHTMLDoc As CHTMLDoc in Me
								objCHTMLDoc.AddHTMLDocTraceItem(System.Reflection.MethodBase.GetCurrentMethod, CStr(intCounter), 2)
								intCounter = intCounter + 1
							Next
							.AddTraceDivider("*", 1)
						End With
					End If
				End If

				Exit For
			End If
		Next

ExitMethod:
		'Ignore any errors if being called from the garbage collector.
		On Error Resume Next

		If Diagnostics IsNot Nothing Then
			If Diagnostics.IsTraceON Then
				If (Not RemoveDocument) Then
					Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The Document was NOT Found in the Collection .. NOTHING to REMOVE.")
				End If
				Diagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
			End If
		End If

		Exit Function

ErrHandler:
		intErrNum = Err.Number
		strErrDesc = Err.Description
		If Diagnostics IsNot Nothing Then
			If Diagnostics.IsTraceOn Then
				Diagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNum, strErrDesc)
			End If
		End If
		Resume Next

	End Function

	''' <summary>
	''' Rebuilds the collection from scratch: every wrapper is disposed and removed, then
	''' objParentDoc and all its frame documents are added through AddHTMLDocs. Passing Nothing
	''' leaves the collection empty. MainHTMLDoc is not changed here, and keys continue from the
	''' counter rather than restarting at 1.
	''' </summary>
	Friend Sub RefreshDocuments(ByRef objParentDoc As mshtml.HTMLDocument)

        On Error GoTo ErrHandler
        If Diagnostics IsNot Nothing Then
            If Diagnostics.IsTraceon = True Then
                Diagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 3)
                Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "CLEAR out current Collection of CHTMLDoc objects.", 3)
            End If
        End If
        ' Clearing first means wrappers for documents that vanished since the last refresh are
        ' disposed rather than kept alongside the new ones.
        ClearCollection(True)
        If objParentDoc Is Nothing Then
        Else
            If Diagnostics IsNot Nothing Then
                If Diagnostics.IsTraceon = True Then Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Call AddHTMLDocs to store Browser's 'Main HTML Doc' and ALL 'Child Frame Docs' into Collection of CHTMLDoc objects.", 3)
            End If
            AddHTMLDocs(objParentDoc)
        End If

ExitMethod:
		'Ignore any errors if being called from the garbage collector.
		On Error Resume Next
        If Diagnostics IsNot Nothing Then
            If Diagnostics.IsTraceon Then Diagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 3)
        End If
		Exit Sub
		
ErrHandler:
        If Diagnostics IsNot Nothing Then
            If Diagnostics.IsTraceOn = True Then
                Diagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
            End If
        End If
        Resume Next

    End Sub

	''' <summary>
	''' Subscribed to each wrapper's RefindHwndIEServer when the wrapper is added; it re-raises the
	''' same frame-tab handle as this collection's own event, so listeners subscribe once to the
	''' collection rather than to each wrapper.
	''' </summary>
	Public Sub RefindHwndIEServer_EventHandler(ByVal hwndFrameTab As IntPtr)

        'Handles the Parent Browser class's cascaded event - Bub's event up the object reference chain to the collection.

        On Error GoTo ErrHandler

		RaiseEvent RefindHwndIEServer(hwndFrameTab)

ExitMethod:
		On Error Resume Next
		Exit Sub

ErrHandler:
        If Diagnostics IsNot Nothing Then
            If Diagnostics.IsTraceOn Then
                Diagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
            End If
        End If
        Resume Next

	End Sub

#End Region

End Class
