' CAction holds the recorded description of one script action: its kind, the target window's
' caption, class and root window, the HTML element and document attributes used for browser
' targets, table and parentage details, and version numbers kept in an extended property bag. Most
' setters follow one rule: act only when the new value differs, store it, mark the shared dirty
' tracker if one is attached, then raise ItemChanged. Blocked, LineNum, GUID, ParentageDepth,
' ParentLineNum and ParentTables store values without marking dirty or raising the event. The
' ModifiedVersion properties let the caller choose whether a write counts as a change. The
' Diagnostics and Dirty setters pass their object on to helper objects, so those helpers must be
' assigned first.
Option Strict Off
Option Explicit On

Imports MiraRex.modAPIWinAPI
Imports GalvoTra
Imports FTWin32
Imports FTWin32.modAPI_Windows

<ComClass()>
Partial Public Class CAction

    ''' <summary>
    ''' Property bag for values that have no field of their own, such as ACTION_MODIFIED_VER,
    ''' ACTION_MODIFIED_VER_MINOR, ACTION_MODIFIED_VER_REV and BROWSER_TARGET_TYPE. The Dirty setter
    ''' gives it the same tracker as this action, so its dirty-aware writes mark the same flag.
    ''' </summary>
    Private mobjExtendedProperties As JalriRel.CProperties
    ''' <summary>
    ''' May be Nothing, so every setter tests it before setting Dirty. While it is Nothing, changes
    ''' still raise ItemChanged but nothing records them as unsaved.
    ''' </summary>
    Private mobjDirty As JalriRel.CDirty
    ''' <summary>
    ''' May be Nothing. The MainAction error handler checks both the object and IsTraceOn before it
    ''' writes a trace entry.
    ''' </summary>
    Private mobjDiagnostics As EvlaRo.CDiag

    ''' <summary>
    ''' Within this class it is referenced only by the Diagnostics setter, which passes the
    ''' diagnostics object on to it.
    ''' </summary>
    Private mobjFTWin32 As FTWin32.CWin32Helper
    ''' <summary>
    ''' Child actions of a sequence. MainAction picks one of them by a fixed position that depends
    ''' on the sequence type.
    ''' </summary>
    Private mobjSequenceActions As CActions
    Private mobjParentTables As CAction_BrowserTables

    'Action properties
    Private mstrGUID As String
    ''' <summary>
    ''' The real kind of the action. It can become genmActionSequence, while
    ''' mvenmActionTypeToDisplay keeps the last kind that was not a sequence.
    ''' </summary>
    Private mvenmActionType As genmAction
    Private mblnAppIntelligence As Boolean
    Private mvenmSequenceType As genmSequenceType
    ''' <summary>
    ''' Updated by ActionType only for values other than a sequence. A sequence therefore keeps
    ''' showing the kind it had before it became a sequence, unless ActionTypeToDisplay is set
    ''' directly.
    ''' </summary>
    Private mvenmActionTypeToDisplay As GalvoTra.genmAction
    Private mblnBreakpoint As Boolean
    Private mblnDisabled As Boolean
    Private mblnLocked As Boolean
    Private mblnSelected As Boolean

    'Target Properties
    Private mstrCaption As String
    Private mintCaptionCheckLength As Integer
    Private mintCaptionCheckMode As Integer
    Private mstrClassID As String
    Private mstrClassName As String
    Private mblnModal As Boolean
    Private msngMouseX As Single
    Private msngMouseY As Single
    Private mstrNotes As String
    Private mstrRootCaption As String
    Private mstrRootClassID As String
    Private mstrRootClassName As String
    Private mstrRootOwnerCaption As String
    Private mstrRootOwnerClassID As String
    Private mstrRootOwnerClassName As String
    Private mrectPosition As RECT
    Private mvenmTargetTechnology As genmTechnology

    Private mintVersion As Integer
    Private mintVersionMinor As Integer
    Private mintVersionRevision As Integer
    ''' <summary>
    ''' Runtime-only flag. Its setter skips both the dirty tracker and ItemChanged, so blocking an
    ''' action never marks the script as modified.
    ''' </summary>
    Private mblnBlocked As Boolean

    Private mudtColor As genmActionColors
    Private mvenmErrorHandlingType As genmActionErrorHandlingOptions

    Private mintActionID As Integer
    Private mintTaskId As Integer
    Private mintLineNum As Integer
    Private mintParentLineNum As Integer
    Private mintRootHwnd As Integer
    Private mintRootOwnerHwnd As Integer
    Private mblnTargetIsTitleBar As Boolean

    Private mstrElemName As String
    Private mstrElemTagName As String
    Private mstrElemType As String
    Private mstrElemValue As String
    Private mstrElemID As String
    Private mstrElemHref As String
    Private mstrElemAlt As String
    Private mstrElemSrc As String
    Private mstrElemClassName As String
    Private mstrHTMLDocDomain As String
    Private mstrHTMLDocFrameName As String
    Private mstrHTMLDocNameProp As String
    Private mstrHTMLDocUrl As String
    Private mstrElemInnerText As String
    Private mintElemSrcIndex As Integer
    Private mintElemOffsetLeft As Integer
    Private mintElemOffsetTop As Integer
    Private mintElemOffsetWidth As Integer
    Private mintElemOffsetHeight As Integer
    Private mintElemClientLeft As Integer
    Private mintElemClientTop As Integer
    Private mintElemClientWidth As Integer
    Private mintElemClientHeight As Integer
    Private mstrElemOptionValue As String

    Private mintTableCellRowPos As Integer
    Private mblnTableCellColPos As Integer
    Private mblnTreatAsTable As Boolean
    Private menmTreatAsTableMode As genmTreatAsTableMode

    'For menu parentage
    Private mintMenuParentageDepth As Integer
    ''' <summary>
    ''' Menu parentage arrays, paired with mintMenuParentageDepth. This class only exposes the depth
    ''' through MenuParentageDepth.
    ''' </summary>
    Private maryParentMenuCaption() As String
    Private maryParentMenuMatchPosition() As Integer

    ''' <summary>
    ''' Number of used entries in the parallel parentage arrays below. ParentBottom reads and writes
    ''' those entries only for indexes 1 through this depth, so index 0 is never used by it.
    ''' </summary>
    Private mintParentageDepth As Integer
    Private maryParentCaption() As String
    Private maryParentClassID() As String
    Private maryParentClassName() As String
    ''' <summary>
    ''' One rectangle per parent level, in the same index order as the caption, class and handle
    ''' arrays above.
    ''' </summary>
    Private maryParentPosRect() As RECT
    Private maryParentHwnd() As Integer


    ''' <summary>
    ''' Raised only after a stored value actually changes. Where the dirty flag is also set, it is
    ''' set first, so handlers already see the action as dirty.
    ''' </summary>
    Public Event ItemChanged As ItemChangedEventHandler

#Region "Properties"

    ''' <summary>
    ''' Typical setter: assigning the current value does nothing. A new value sets Dirty when a
    ''' tracker is attached and then raises ItemChanged.
    ''' </summary>
    Public Property ActionID As Integer
        Get
            ActionID = mintActionID
        End Get
        Set(ByVal Value As Integer)
            If Value <> mintActionID Then
                mintActionID = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property ActionType As genmAction
        Get
            ActionType = mvenmActionType
        End Get
        Set(ByVal Value As genmAction)
            If Value <> mvenmActionType Then

                ' Store the new kind first, then decide whether the display kind follows. For
                ' example, a change to genmActionSequence leaves the display kind as it was, while
                ' a change to any other kind copies that kind into it.
                mvenmActionType = Value
                If mvenmActionType <> genmAction.genmActionSequence Then
                    mvenmActionTypeToDisplay = Value
                End If
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Enum ToString returns the member name, for example "genmActionSequence", not its numeric
    ''' value.
    ''' </summary>
    Public ReadOnly Property ActionTypeAsString() As String
        Get
            Return mvenmActionType.ToString()
        End Get
    End Property

    Public Property ActionTypeToDisplay As genmAction
        Get
            ActionTypeToDisplay = mvenmActionTypeToDisplay
        End Get
        Set(ByVal Value As genmAction)
            If Value <> mvenmActionTypeToDisplay Then
                mvenmActionTypeToDisplay = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property ApplicationIntelligence() As Boolean
        Get
            ApplicationIntelligence = mblnAppIntelligence
        End Get
        Set(ByVal Value As Boolean)
            If Value <> mblnAppIntelligence Then
                mblnAppIntelligence = Value
                ' Single-line form of the same dirty check used by the other setters.
                If mobjDirty IsNot Nothing Then mobjDirty.Dirty = True
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property Blocked() As Boolean
        Get
            Blocked = mblnBlocked
        End Get
        Set(ByVal Value As Boolean)
            ' The comparison only prevents a redundant assignment. No dirty mark or event follows
            ' either way.
            If Value <> mblnBlocked Then
                mblnBlocked = Value
                ' leave blocked changes out of the dirty
                ' logic and item change logic
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the child action that does the real work of a sequence. A desktop sequence returns
    ''' child 2, and DOS and Pocket PC sequences return child 3. Any other action, or any other
    ''' sequence type, returns Me.
    ''' </summary>
    Public ReadOnly Property MainAction() As CAction
        Get
            ' Any failure, such as mobjSequenceActions being Nothing or a missing child index,
            ' jumps to the handler below instead of reaching the caller.
            On Error GoTo ERROR_HANDLER
            ' Set the default result first, so the property still returns Me when a lookup below
            ' fails or no branch matches.
            MainAction = Me

            If mvenmActionType = genmAction.genmActionSequence Then
                If mvenmSequenceType = genmSequenceType.genmSeqDesktop Then
                    MainAction = mobjSequenceActions.Action(2)
                ElseIf mvenmSequenceType = genmSequenceType.genmSeqDOS Then
                    MainAction = mobjSequenceActions.Action(3)
                ElseIf mvenmSequenceType = genmSequenceType.genmSeqPocketPC Then
                    MainAction = mobjSequenceActions.Action(3)
                End If
            End If
            ' Turns off the handler before leaving, so the normal path never falls into the error
            ' block.
            On Error Resume Next
            Exit Property

' Logs the error when tracing is on, then Resume Next continues after the failed statement. The
' failed assignment never happened, so the property returns Me.
ERROR_HANDLER:

            Dim lngErrNum As Integer
            Dim strErrDesc As String

            lngErrNum = Err.Number
            strErrDesc = Err.Description

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc)
                End If
            End If

            Resume Next

        End Get
    End Property

    Public Property Breakpoint() As Boolean
        Get
            Breakpoint = mblnBreakpoint
        End Get
        Set(ByVal Value As Boolean)
            If Value <> mblnBreakpoint Then
                mblnBreakpoint = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public ReadOnly Property BrowserTargetType() As GalvoTra.genmBrowserTarget
        Get
            ' A missing key gives genmBrowserTargetNone. A stored value is converted to the enum
            ' implicitly, which Option Strict Off allows.
            If mobjExtendedProperties.PropertyExists("BROWSER_TARGET_TYPE") Then
                BrowserTargetType = mobjExtendedProperties.Value("BROWSER_TARGET_TYPE")
            Else
                BrowserTargetType = GalvoTra.genmBrowserTarget.genmBrowserTargetNone
            End If
        End Get
    End Property

    Public Property Caption() As String
        Get
            Caption = mstrCaption
        End Get
        Set(ByVal Value As String)
            Dim strCaption As String

            strCaption = Value

            ' The value is cut to 255 characters before the comparison. For example, a
            ' 300-character value stores its first 255 characters (Mid is 1-based). Assigning the
            ' same 300 characters again then matches the stored text and changes nothing. Len
            ' returns 0 for Nothing, so Nothing is not truncated.
            If Len(strCaption) > 255 Then
                strCaption = Mid(strCaption, 1, 255)
            End If

            ' Compares the truncated text, not the raw Value. Only a change in the first 255
            ' characters counts.
            If strCaption <> mstrCaption Then
                mstrCaption = strCaption
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property CaptionCheckLen() As Integer
        Get
            CaptionCheckLen = mintCaptionCheckLength
        End Get
        Set(ByVal Value As Integer)
            If Value <> mintCaptionCheckLength Then
                mintCaptionCheckLength = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property CaptionCheckMode As Integer
        Get
            CaptionCheckMode = mintCaptionCheckMode
        End Get
        Set(ByVal Value As Integer)
            If Value <> mintCaptionCheckMode Then
                mintCaptionCheckMode = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property ClassId() As String
        Get
            ClassId = mstrClassID
        End Get
        Set(ByVal Value As String)
            If Value <> mstrClassID Then
                mstrClassID = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property


    Public Property ClassName() As String
        Get
            ClassName = mstrClassName
        End Get
        Set(ByVal Value As String)
            If Value <> mstrClassName Then
                mstrClassName = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property Color() As genmActionColors
        Get
            Color = mudtColor
        End Get
        Set(ByVal Value As genmActionColors)
            If Value <> mudtColor Then
                mudtColor = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property Disabled() As Boolean
        Get
            Disabled = mblnDisabled
        End Get
        Set(ByVal Value As Boolean)
            If Value <> mblnDisabled Then
                mblnDisabled = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Diagnostics setter: the value is copied into mobjFTWin32, mobjSequenceActions and
    ''' mobjParentTables without null checks. All three must be assigned before this is set, or a
    ''' NullReferenceException follows.
    ''' </summary>
    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(ByVal value As EvlaRo.CDiag)
            mobjDiagnostics = value
            ' Passes the same diagnostics object to each helper, so they all trace through one
            ' object.
            mobjFTWin32.Diagnostics = value
            mobjSequenceActions.Diagnostics = value
            mobjParentTables.Diagnostics = value
        End Set
    End Property

    ''' <summary>
    ''' Dirty setter: the tracker is shared with the extended property bag. mobjExtendedProperties
    ''' must already exist, because it is used without a null check.
    ''' </summary>
    Public Property Dirty() As JalriRel.CDirty
        Get
            Dirty = mobjDirty
        End Get
        Set(ByVal value As JalriRel.CDirty)
            mobjDirty = value
            mobjExtendedProperties.Dirty = value
        End Set
    End Property

    Public Property ElemAlt() As String
        Get
            ElemAlt = mstrElemAlt
        End Get
        Set(ByVal Value As String)
            If Value <> mstrElemAlt Then
                mstrElemAlt = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property ElemClassName() As String
        Get
            ElemClassName = mstrElemClassName
        End Get
        Set(ByVal Value As String)
            If Value <> mstrElemClassName Then
                mstrElemClassName = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property ElemClientHeight() As Integer
        Get
            ElemClientHeight = mintElemClientHeight
        End Get
        Set(ByVal Value As Integer)
            If Value <> mintElemClientHeight Then
                mintElemClientHeight = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property ElemClientLeft() As Integer
        Get
            ElemClientLeft = mintElemClientLeft
        End Get
        Set(ByVal Value As Integer)
            If Value <> mintElemClientLeft Then
                mintElemClientLeft = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property ElemClientTop() As Integer
        Get
            ElemClientTop = mintElemClientTop
        End Get
        Set(ByVal Value As Integer)
            If Value <> mintElemClientTop Then
                mintElemClientTop = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property ElemClientWidth() As Integer
        Get
            ElemClientWidth = mintElemClientWidth
        End Get
        Set(ByVal Value As Integer)
            If Value <> mintElemClientWidth Then
                mintElemClientWidth = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property ElemHref() As String
        Get
            ElemHref = mstrElemHref
        End Get
        Set(ByVal Value As String)
            If Value <> mstrElemHref Then
                mstrElemHref = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property ElemID() As String
        Get
            ElemID = mstrElemID
        End Get
        Set(ByVal Value As String)
            If Value <> mstrElemID Then
                mstrElemID = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property ElemInnerText() As String
        Get
            ElemInnerText = mstrElemInnerText
        End Get
        Set(ByVal Value As String)
            If Value <> mstrElemInnerText Then
                mstrElemInnerText = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property ElemName() As String
        Get
            ElemName = mstrElemName
        End Get
        Set(ByVal Value As String)
            If Value <> mstrElemName Then
                mstrElemName = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property ElemOffsetHeight() As Integer
        Get
            ElemOffsetHeight = mintElemOffsetHeight
        End Get
        Set(ByVal Value As Integer)
            If Value <> mintElemOffsetHeight Then
                mintElemOffsetHeight = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property ElemOffsetLeft() As Integer
        Get
            ElemOffsetLeft = mintElemOffsetLeft
        End Get
        Set(ByVal Value As Integer)
            If Value <> mintElemOffsetLeft Then
                mintElemOffsetLeft = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property ElemOffsetTop() As Integer
        Get
            ElemOffsetTop = mintElemOffsetTop
        End Get
        Set(ByVal Value As Integer)
            If Value <> mintElemOffsetTop Then
                mintElemOffsetTop = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property ElemOffsetWidth() As Integer
        Get
            ElemOffsetWidth = mintElemOffsetWidth
        End Get
        Set(ByVal Value As Integer)
            If Value <> mintElemOffsetWidth Then
                mintElemOffsetWidth = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property ElemOptionValue() As String
        Get
            ElemOptionValue = mstrElemOptionValue
        End Get
        Set(ByVal Value As String)
            If Value <> mstrElemOptionValue Then
                mstrElemOptionValue = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property ElemSrc() As String
        Get
            ElemSrc = mstrElemSrc
        End Get
        Set(ByVal Value As String)
            If Value <> mstrElemSrc Then
                mstrElemSrc = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property ElemSrcIndex() As Integer
        Get
            ElemSrcIndex = mintElemSrcIndex
        End Get
        Set(ByVal Value As Integer)
            If Value <> mintElemSrcIndex Then
                mintElemSrcIndex = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property ElemTagName() As String
        Get
            ElemTagName = mstrElemTagName
        End Get
        Set(ByVal Value As String)
            If Value <> mstrElemTagName Then
                mstrElemTagName = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property ElemType() As String
        Get
            ElemType = mstrElemType
        End Get
        Set(ByVal Value As String)
            If Value <> mstrElemType Then
                mstrElemType = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property ElemValue() As String
        Get
            ElemValue = mstrElemValue
        End Get
        Set(ByVal Value As String)
            If Value <> mstrElemValue Then
                mstrElemValue = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property ErrorHandlingType As genmActionErrorHandlingOptions
        Get
            ErrorHandlingType = mvenmErrorHandlingType
        End Get
        Set(ByVal Value As genmActionErrorHandlingOptions)
            If Value <> mvenmErrorHandlingType Then
                mvenmErrorHandlingType = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorHandlingTypeAsString() As String
        Get
            Return mvenmErrorHandlingType.ToString()
        End Get
    End Property

    Public ReadOnly Property ExtProp() As JalriRel.CProperties
        Get
            ExtProp = mobjExtendedProperties
        End Get
    End Property

    Public Property GUID() As String
        Get
            GUID = mstrGUID
        End Get
        Set(ByVal Value As String)
            ' Assigned without a comparison, dirty mark or event, so changing the identifier never
            ' counts as an edit.
            mstrGUID = Value
        End Set
    End Property

    Public Property HTMLDocDomain() As String
        Get
            HTMLDocDomain = mstrHTMLDocDomain
        End Get
        Set(ByVal Value As String)
            If Value <> mstrHTMLDocDomain Then
                mstrHTMLDocDomain = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property HTMLDocFrameName() As String
        Get
            HTMLDocFrameName = mstrHTMLDocFrameName
        End Get
        Set(ByVal Value As String)
            If Value <> mstrHTMLDocFrameName Then
                mstrHTMLDocFrameName = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property HTMLDocNameProp() As String
        Get
            HTMLDocNameProp = mstrHTMLDocNameProp
        End Get
        Set(ByVal Value As String)
            If Value <> mstrHTMLDocNameProp Then
                mstrHTMLDocNameProp = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property HTMLDocURL() As String
        Get
            HTMLDocURL = mstrHTMLDocUrl
        End Get
        Set(ByVal Value As String)
            If Value <> mstrHTMLDocUrl Then
                mstrHTMLDocUrl = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property LineNum() As Integer
        Get
            LineNum = mintLineNum
        End Get
        Set(ByVal Value As Integer)
            ' The comparison only guards the assignment. Line numbers are left out of the dirty
            ' and event logic, so renumbering after an insert or delete does not mark the script
            ' modified.
            If Value <> mintLineNum Then
                ' disabled this check to avoid synchronization problems when inserting and deleting actions
                mintLineNum = Value
            End If
        End Set
    End Property

    Public Property Locked() As Boolean
        Get
            Locked = mblnLocked
        End Get
        Set(ByVal Value As Boolean)
            If Value <> mblnLocked Then
                mblnLocked = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read-only here. Nothing in this class changes the menu depth.
    ''' </summary>
    Public ReadOnly Property MenuParentageDepth() As Integer
        Get
            MenuParentageDepth = mintMenuParentageDepth
        End Get
    End Property

    Public Property Modal() As Boolean
        Get
            Modal = mblnModal
        End Get
        Set(ByVal Value As Boolean)
            If Value <> mblnModal Then
                mblnModal = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The optional index parameter decides whether the write counts as a change. The default False
    ''' stores the value silently. Passing True, as in ModifiedVersion(True) = 5, asks the bag to
    ''' mark dirty and also raises ItemChanged.
    ''' </summary>
    Public Property ModifiedVersion(Optional ByVal blnSetDirtyFlag As Boolean = False) As Integer
        Get
            ' Reads straight from the bag. The value is converted to Integer implicitly under
            ' Option Strict Off.
            Return mobjExtendedProperties.Value("ACTION_MODIFIED_VER")
        End Get
        Set(ByVal Value As Integer)

            mobjExtendedProperties.SetValue("ACTION_MODIFIED_VER", Value, blnSetDirtyFlag)
            ' The event is raised even when the stored value was already equal, because no
            ' comparison is done here.
            If blnSetDirtyFlag = True Then RaiseEvent ItemChanged()
        End Set
    End Property

    ''' <summary>
    ''' Same rule as ModifiedVersion, stored under the minor-version key.
    ''' </summary>
    Public Property ModifiedVersionMinor(Optional ByVal blnSetDirtyFlag As Boolean = False) As Integer
        Get
            Return mobjExtendedProperties.Value("ACTION_MODIFIED_VER_MINOR")
        End Get
        Set(ByVal Value As Integer)

            mobjExtendedProperties.SetValue("ACTION_MODIFIED_VER_MINOR", Value, blnSetDirtyFlag)
            If blnSetDirtyFlag = True Then RaiseEvent ItemChanged()
        End Set
    End Property

    ''' <summary>
    ''' Same rule as ModifiedVersion, stored under the revision key.
    ''' </summary>
    Public Property ModifiedVersionRevision(Optional ByVal blnSetDirtyFlag As Boolean = False) As Integer
        Get
            Return mobjExtendedProperties.Value("ACTION_MODIFIED_VER_REV")
        End Get
        Set(ByVal Value As Integer)

            mobjExtendedProperties.SetValue("ACTION_MODIFIED_VER_REV", Value, blnSetDirtyFlag)
            If blnSetDirtyFlag = True Then RaiseEvent ItemChanged()
        End Set
    End Property

    Public Property MouseX() As Single
        Get
            MouseX = msngMouseX
        End Get
        Set(ByVal Value As Single)
            ' Single values are compared exactly, so any difference in the coordinate, however
            ' small, counts as a change.
            If Value <> msngMouseX Then
                msngMouseX = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property MouseY() As Single
        Get
            MouseY = msngMouseY
        End Get
        Set(ByVal Value As Single)
            If Value <> msngMouseY Then
                msngMouseY = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property
    Public Property Notes() As String
        Get
            Notes = mstrNotes
        End Get
        Set(ByVal Value As String)
            Dim strNotes As String

            strNotes = Value

            ' Same 255-character limit as Caption, applied before the comparison. Notes longer
            ' than the limit lose their tail without notice.
            If Len(strNotes) > 255 Then
                strNotes = Mid(strNotes, 1, 255)
            End If


            If strNotes <> mstrNotes Then
                mstrNotes = strNotes
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' ParentageDepth: stored without resizing the parentage arrays, marking dirty or raising
    ''' ItemChanged. ParentBottom reads elements up to this depth, so the arrays must already hold
    ''' that many entries.
    ''' </summary>
    Public Property ParentageDepth As Integer
        Get
            ParentageDepth = mintParentageDepth
        End Get
        Set(ByVal value As Integer)
            mintParentageDepth = value
        End Set
    End Property

    ''' <summary>
    ''' ParentBottom: the get returns the Integer default 0 for any index outside 1 through
    ''' ParentageDepth. For example, with depth 3, indexes 0 and 4 both return 0.
    ''' </summary>
    Public Property ParentBottom(ByVal intParentIndex As Integer) As Integer
        Get
            If intParentIndex > 0 And intParentIndex <= mintParentageDepth Then
                ParentBottom = maryParentPosRect(intParentIndex).Bottom
            End If

        End Get
        Set(ByVal Value As Integer)
            ' An index beyond the current depth first calls SetParentageArySize(intParentIndex).
            ' The write that follows depends on that call leaving room for the index. This path
            ' raises ItemChanged but does not set Dirty.
            If intParentIndex > mintParentageDepth Then
                SetParentageArySize(intParentIndex)
                maryParentPosRect(intParentIndex).Bottom = Value
                RaiseEvent ItemChanged()

            ElseIf intParentIndex > 0 And intParentIndex <= mintParentageDepth Then
                If maryParentPosRect(intParentIndex).Bottom <> Value Then
                    maryParentPosRect(intParentIndex).Bottom = Value
                    If mobjDirty IsNot Nothing Then
                        mobjDirty.Dirty = True
                    End If
                    RaiseEvent ItemChanged()
                End If
            End If
        End Set
    End Property

    Public Property ParentLineNum() As Integer
        Get
            ParentLineNum = mintParentLineNum
        End Get
        Set(ByVal value As Integer)
            ' Stored without dirty marking or an event, like LineNum.
            mintParentLineNum = value
        End Set
    End Property

    Public Property ParentTables() As CAction_BrowserTables
        Get
            ParentTables = mobjParentTables
        End Get
        Set(ByVal Value As CAction_BrowserTables)
            ' Replaces the helper object without passing it the current diagnostics. Only a later
            ' Diagnostics assignment reaches the new object.
            mobjParentTables = Value
        End Set
    End Property

    Public Property RootCaption() As String
        Get
            RootCaption = mstrRootCaption
        End Get
        Set(ByVal Value As String)
            ' Same compare, dirty and event rule as Caption, but without the 255-character limit.
            If Value <> mstrRootCaption Then
                mstrRootCaption = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property RootClassID() As String
        Get
            RootClassID = mstrRootClassID
        End Get
        Set(ByVal Value As String)
            If Value <> mstrRootClassID Then
                mstrRootClassID = Value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property


#End Region

End Class
