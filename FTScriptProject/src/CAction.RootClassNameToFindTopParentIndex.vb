Option Strict Off
Option Explicit On

Imports GalvoTra
Imports FTWin32.modAPI_Windows
Imports FTEncryption.CEnDeString
Imports JalriRel.clsVariables
Imports JalriRel.CProperties

Partial Public Class CAction
    '***************************
    'A CDirty class allows the class to raise a dirty flag when any one of the class variables values change.

    'Action Identification variables. Stored

    'Action General Properties variables. Stored

    'Supplier Identification variables
    'Since the target of an action comes from the SAF of a single supplier
    'identifying which supplier the target is of can be relegated to the SAF object,
    '(which has a single supplier). Therefore the REMOVACTION action for example
    'doesn't need a suppplier identifier since the action is embedded within the SAF.
    'e.g. Delete-Target & Target-Ref

    'Action Version variables

    'Action Blocked variables


    'Action Color variables

    'Action Error Handling Option variable

    ' ----------------------------------------------------------------------------
    '   The following variables are not stored but are calculated at run time
    '   Their values are required when the class is used only when running
    '   the script or developing the script  but have no meaningful value when
    '   the object is used stand alone (like an INI file object would).
    '   Their values are calculated as needed and stored as temporary
    '   variables in this class.

    'Action Specific Self Identification variables

    'When object is LongTargetName type of version 9.0.1 and greater
    'the whole target name may be stored in parent actions.
    '------------------------------------------------------------------------


    'Action Window identification variables
    'Action level variables
    'Action Browser level variables

    'Action Grid Table level variables

    'Action Grid Table (e.g Spreadsheets, Grid) identification variables


    'Action Window Menu depth variables

    'Array containing the Menu Parents caption
    'Matching is: position 1 of array contains the Action's Menu Parent's caption,
    '             position 2 of array contains the Action's Menu Grand Parent's caption and so on

    'Note :  matching arrays:
    '        maryParentMenu*() should contain the same number of elements
    'Action Window hierarchy dependent variables

    'Array containing the Action's Parents level value - used when object is initialised
    'Note that the value of 1 is added to the parents depth required because the parent array contains values from 1 to the parent Depth whereas
    'the properties used to set the parent depth values use values from 0 to the parent Depth.

    'Array containing the Parents caption
    'Matching is: position 1 of array contains the Action's Parent's caption,
    '             position 2 of array contains the Action's Grand Parent's caption and so on

    'Array containing the Parents class ID

    'Array containing the Parents class name

    'Array containing the Parents position rectangle array

    'Note :  arrays maryParentCaptionFull & maryParentClassNameFull could be matched to the mary*Parent* arrays above directly
    '        i.e. the number of elements in the arrays maryParentCaptionFull & maryParentClassNameFull should be the same
    '        when working with Win 16/32 types OR with the HTML technology type, BUT could be different
    '        when working with mixed technology scripts e.g. Eclipse scripts with VisualAge base script AND the action being
    '        being called is a VisualAge action.

    'Array containing the Parents HWnd - not stored in compiled scripts

    Public Property RootClassName() As String
        Get
            Return mstrRootClassName
        End Get
        Set(ByVal value As String)
            ' Setters of stored values act only on a real change. They mark the action dirty when
            ' a CDirty object is attached, and they raise ItemChanged even when none is attached.
            If value <> mstrRootClassName Then
                mstrRootClassName = value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property RootHwnd() As Integer
        Get
            Return mintRootHwnd
        End Get
        Set(ByVal value As Integer)
            If value <> mintRootHwnd Then
                mintRootHwnd = value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property RootOwnerCaption() As String
        Get
            Return mstrRootOwnerCaption
        End Get
        Set(ByVal value As String)
            If value <> mstrRootOwnerCaption Then
                mstrRootOwnerCaption = value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property RootOwnerClassID() As String
        Get
            Return mstrRootOwnerClassID
        End Get
        Set(ByVal value As String)
            If value <> mstrRootOwnerClassID Then
                mstrRootOwnerClassID = value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property RootOwnerClassName() As String
        Get
            Return mstrRootOwnerClassName
        End Get
        Set(ByVal value As String)
            If value <> mstrRootOwnerClassName Then
                mstrRootOwnerClassName = value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property RootOwnerHwnd() As Integer
        Get
            Return mintRootOwnerHwnd
        End Get
        Set(ByVal value As Integer)
            If value <> mintRootOwnerHwnd Then
                mintRootOwnerHwnd = value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property Selected() As Boolean
        Get
            Return mblnSelected
        End Get
        Set(ByVal value As Boolean)
            ' Changing Selected never marks the action dirty or raises ItemChanged.
            If value <> mblnSelected Then
                mblnSelected = value
            End If
        End Set
    End Property

    Public ReadOnly Property SequenceActions() As CActions
        Get
            Return mobjSequenceActions
        End Get
    End Property

    Public Property SequenceType() As genmSequenceType
        Get
            Return mvenmSequenceType
        End Get
        Set(ByVal value As genmSequenceType)
            ' Unlike most setters, this one neither marks the action dirty nor raises ItemChanged,
            ' so changing SequenceType alone is not flagged as a change.
            If value <> mvenmSequenceType Then
                mvenmSequenceType = value
            End If
        End Set
    End Property

    Public ReadOnly Property SequenceTypeAsString() As String
        Get
            Return mvenmSequenceType.ToString
        End Get
    End Property

    Public Property TableCellColPos() As Integer
        Get
            ' The column position is held in the Integer field mblnTableCellColPos.
            Return mblnTableCellColPos
        End Get
        Set(ByVal value As Integer)
            If value <> mblnTableCellColPos Then
                mblnTableCellColPos = value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property TableCellRowPos() As Integer
        Get
            Return mintTableCellRowPos
        End Get
        Set(ByVal value As Integer)
            If value <> mintTableCellRowPos Then
                mintTableCellRowPos = value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property TargetIsTitleBar() As Boolean
        Get
            Return mblnTargetIsTitleBar
        End Get
        Set(ByVal value As Boolean)
            If value <> mblnTargetIsTitleBar Then
                mblnTargetIsTitleBar = value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property TargetTechnology() As genmTechnology
        Get
            Return mvenmTargetTechnology
        End Get
        Set(ByVal value As genmTechnology)
            If value <> mvenmTargetTechnology Then
                mvenmTargetTechnology = value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public ReadOnly Property TargetTechnologyAsString() As String
        Get
            Return mvenmTargetTechnology.ToString
        End Get
    End Property

    Public Property TaskId() As Integer
        Get
            Return mintTaskId
        End Get
        Set(ByVal value As Integer)
            ' The value is assigned without comparison and never marks the action dirty.
            mintTaskId = value
        End Set
    End Property

    Public Property TreatAsTable() As Boolean
        Get
            Return mblnTreatAsTable
        End Get
        Set(ByVal value As Boolean)
            If value <> mblnTreatAsTable Then
                mblnTreatAsTable = value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property TreatAsTableMode() As genmTreatAsTableMode
        Get
            Return menmTreatAsTableMode
        End Get
        Set(ByVal value As genmTreatAsTableMode)
            If value <> menmTreatAsTableMode Then
                menmTreatAsTableMode = value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property Version() As Integer
        Get
            Return mintVersion
        End Get
        Set(ByVal value As Integer)
            ' The version setters assign without comparing, never mark the action dirty and never
            ' raise ItemChanged. This lets Copy set the version without flagging a change.
            mintVersion = value
        End Set
    End Property

    Public Property VersionMinor() As Integer
        Get
            Return mintVersionMinor
        End Get
        Set(ByVal value As Integer)
            mintVersionMinor = value
        End Set
    End Property

    Public Property VersionRevision() As Integer
        Get
            Return mintVersionRevision
        End Get
        Set(ByVal value As Integer)
            mintVersionRevision = value
        End Set
    End Property

    ''' <summary>
    ''' The four WindowOffset properties read and write the sides of mrectPosition.
    ''' </summary>
    Public Property WindowOffsetBottom() As Integer
        Get
            Return mrectPosition.Bottom
        End Get
        Set(ByVal value As Integer)
            If value <> mrectPosition.Bottom Then
                mrectPosition.Bottom = value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property WindowOffsetLeft() As Integer
        Get
            Return mrectPosition.Left
        End Get
        Set(ByVal value As Integer)
            If value <> mrectPosition.Left Then
                mrectPosition.Left = value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property WindowOffsetRight() As Integer
        Get
            Return mrectPosition.Right
        End Get
        Set(ByVal value As Integer)
            If value <> mrectPosition.Right Then
                mrectPosition.Right = value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Property WindowOffsetTop() As Integer
        Get
            Return mrectPosition.Top
        End Get
        Set(ByVal value As Integer)
            If value <> mrectPosition.Top Then
                mrectPosition.Top = value
                If mobjDirty IsNot Nothing Then
                    mobjDirty.Dirty = True
                End If
                RaiseEvent ItemChanged()
            End If
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        Try

            'Create the class level Win32 object
            mobjFTWin32 = New FTWin32.CWin32Helper

            'Create the class level extended properties object
            mobjExtendedProperties = New JalriRel.CProperties

            'Create the objects only used when the action is a grid table action.
            mobjParentTables = New CAction_BrowserTables
            mobjSequenceActions = New CActions

            'Action Identification variables
            mstrGUID = System.Guid.NewGuid.ToString.ToUpper
            mvenmActionType = 0
            mblnAppIntelligence = False
            mvenmActionTypeToDisplay = 0
            mvenmSequenceType = 0

            'Action Version variables
            mintVersion = 11
            mintVersionMinor = 5
            mintVersionRevision = 2

            ' This must follow the creation of mobjExtendedProperties above.
            InitializeExtProperties()

            mblnBlocked = False
            mblnSelected = False

            'Note that the mintParentageDepth values start at 1
            'For backwards compatibility reasons
            mintParentageDepth = 0
            ' ReDim to 0 leaves a single element at index 0. Parent levels are read from index 1,
            ' so a new action has no parents.
            ReDim maryParentCaption(mintParentageDepth)
            ReDim maryParentClassID(mintParentageDepth)
            ReDim maryParentClassName(mintParentageDepth)
            ReDim maryParentPosRect(mintParentageDepth)
            ReDim maryParentHwnd(mintParentageDepth)

            'Note that the mintParentageDepth values start at zero
            mintMenuParentageDepth = 0
            ' The menu arrays get the same single unused index 0, so a new action has no menu
            ' parents.
            ReDim maryParentMenuCaption(mintMenuParentageDepth)
            ReDim maryParentMenuMatchPosition(mintMenuParentageDepth)

            mvenmTargetTechnology = genmTechnology.Windows
            mblnTargetIsTitleBar = False
            mblnTreatAsTable = False
            menmTreatAsTableMode = genmTreatAsTableMode.None

            With mrectPosition
                .Top = 0
                .Left = 0
                .Bottom = 0
                .Right = 0
            End With

            'Action General Properties variables
            mblnBreakpoint = False
            mblnDisabled = False
            mblnLocked = False
            mintCaptionCheckLength = 0
            mintCaptionCheckMode = 0
            mstrClassID = ""
            mstrClassName = ""
            mblnModal = False
            msngMouseX = 0
            msngMouseY = 0
            mstrNotes = ""
            mstrRootCaption = ""
            mstrRootClassID = ""
            mstrRootClassName = ""
            mstrRootOwnerCaption = ""
            mstrRootOwnerClassID = ""
            mstrRootOwnerClassName = ""
            mudtColor = 0
            mvenmErrorHandlingType = 0

            'Action Specific Self Identification variables
            mintActionID = 0
            mintTaskId = 0
            mintLineNum = 0
            mintParentLineNum = 0

            'Action Window identification variables
            mintRootHwnd = 0
            mintRootOwnerHwnd = 0

            'Action Browser level variables
            mstrElemName = ""
            mstrElemTagName = ""
            mstrElemType = ""
            mstrElemValue = ""
            mstrElemID = ""
            mstrElemHref = ""
            mstrElemAlt = ""
            mstrElemSrc = ""
            mstrElemClassName = ""
            mstrHTMLDocDomain = ""
            mstrHTMLDocFrameName = ""
            mstrHTMLDocNameProp = ""
            mstrHTMLDocUrl = ""
            mstrElemInnerText = ""
            mintElemSrcIndex = 0
            mintElemOffsetLeft = 0
            mintElemOffsetTop = 0
            mintElemOffsetWidth = 0
            mintElemOffsetHeight = 0
            mintElemClientLeft = 0
            mintElemClientTop = 0
            mintElemClientWidth = 0
            mintElemClientHeight = 0
            mstrElemOptionValue = ""

            'Action Grid Table level variables
            mintTableCellRowPos = 0
            mblnTableCellColPos = 0

        Catch excep As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Empties both menu parentage arrays through SetMenuParentageArySize(0). Errors are traced,
    ''' not raised.
    ''' </summary>
    Public Sub ClearMenuParentageArrays()
        On Error GoTo ErrLabel

        'Clear the menu parentage arrays
        'Note: calling this way wipes out ALL values in ALL arrays - its quick and easy to use
        Me.SetMenuParentageArySize(0)

        Exit Sub
ErrLabel:
        'Log the error and exit
        If (mobjDiagnostics IsNot Nothing) Then
            If (mobjDiagnostics.IsTraceOn = True) Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'")
            End If
        End If
        Resume Next


    End Sub

    Public Function CompareVersion(ByVal venmComparisonOperator As genmActionVersion, ByVal intMajorVersion As Integer, ByVal intMinorVersion As Integer, Optional ByVal intRevisionVersion As Integer = 0, _
                                    Optional ByVal blnCompareModifiedVersion As Boolean = False) As Boolean
        '--------------------------------------------------------------------------------------------------------------------------------

        'This function compares the stored version of the action with the supplied version and returns
        'True or False based on the comparison type.

        'This function is used to carry out version specific tasks these different versions may do in their
        'creation or execution. It can be used when processing a script but the same function cannot be used
        'in a class module.

        'Modifications may not change the version number  of the action although a collection of class property
        'that may have been modified through, say, user manipulation of a form will set the object's Dirty property to True.
        'In this case the code may need to recognise the dirty or modified flag to carry out tasks based on any changes a user
        'may have make. In this way the object gets 'regenerated' to the current version and the dirty flag may be reset.

        'The blncompareModiedVersion optional parameter provides for this usage to allow for the modification. It also provides for
        'a 3rd party to know immediately if the object's modified version is higher or lower than the released version and carry out
        'any required actions as appropriate.

        'This procedure needs to be incremented and the creation and execution code changed to support
        'different versions when the script engine changes.
        '--------------------------------------------------------------------------------------------------------------------------------
        On Error GoTo ErrLabel
        Dim blnReturnValue As Boolean = False    'Default return value

        Dim intThisMajorVersion As Integer
        Dim intThisMinorVersion As Integer
        Dim intThisRevisionVersion As Integer

        'Allow for the modified version of the Action object
        If blnCompareModifiedVersion = True Then
            ' With blnCompareModifiedVersion set, the modified version parts are compared instead
            ' of the stored ones.
            intThisMajorVersion = Me.ModifiedVersion(False)
            intThisMinorVersion = Me.ModifiedVersionMinor(False)
            intThisRevisionVersion = Me.ModifiedVersionRevision(False)
        Else
            intThisMajorVersion = mintVersion
            intThisMinorVersion = mintVersionMinor
            intThisRevisionVersion = mintVersionRevision
        End If

        ' Versions are compared part by part: major first, then minor, and revision only when the
        ' earlier parts are equal. Example: 11.5.2 against 11.6.0 is LessThan because 5 < 6,
        ' whatever the revisions.
        Select Case venmComparisonOperator
            Case genmActionVersion.LessThan
                If intThisMajorVersion < intMajorVersion Then
                    blnReturnValue = True
                ElseIf intThisMajorVersion = intMajorVersion Then
                    If intThisMinorVersion < intMinorVersion Then
                        blnReturnValue = True
                    ElseIf intThisMinorVersion = intMinorVersion Then
                        If intThisRevisionVersion < intRevisionVersion Then
                            blnReturnValue = True
                        End If
                    End If
                End If

            ' This is the same as LessThan except that an equal revision also counts, so 11.5.2 is
            ' LessThanOrEqualTo 11.5.2.
            Case genmActionVersion.LessThanOrEqualTo
                If intThisMajorVersion < intMajorVersion Then
                    blnReturnValue = True
                ElseIf intThisMajorVersion = intMajorVersion Then
                    If intThisMinorVersion < intMinorVersion Then
                        blnReturnValue = True
                    ElseIf intThisMinorVersion = intMinorVersion Then
                        If intThisRevisionVersion <= intRevisionVersion Then
                            blnReturnValue = True
                        End If
                    End If
                End If

            Case genmActionVersion.GreaterThan
                If intThisMajorVersion > intMajorVersion Then
                    blnReturnValue = True
                ElseIf intThisMajorVersion = intMajorVersion Then
                    If intThisMinorVersion > intMinorVersion Then
                        blnReturnValue = True
                    ElseIf intThisMinorVersion = intMinorVersion Then
                        If intThisRevisionVersion > intRevisionVersion Then
                            blnReturnValue = True
                        End If
                    End If
                End If

            ' This is the same as GreaterThan except that an equal revision also counts, so 11.5.2
            ' is GreaterThanOrEqualTo 11.5.2 but not GreaterThan it.
            Case genmActionVersion.GreaterThanOrEqualTo
                If intThisMajorVersion > intMajorVersion Then
                    blnReturnValue = True
                ElseIf intThisMajorVersion = intMajorVersion Then
                    If intThisMinorVersion > intMinorVersion Then
                        blnReturnValue = True
                    ElseIf intThisMinorVersion = intMinorVersion Then
                        If intThisRevisionVersion >= intRevisionVersion Then
                            blnReturnValue = True
                        End If
                    End If
                End If

            Case genmActionVersion.EqualTo
                If intThisMajorVersion = intMajorVersion And intThisMinorVersion = intMinorVersion And intThisRevisionVersion = intRevisionVersion Then
                    blnReturnValue = True
                End If

            Case genmActionVersion.NotEqualTo
                If intThisMajorVersion <> intMajorVersion Or intThisMinorVersion <> intMinorVersion Or intThisRevisionVersion <> intRevisionVersion Then
                    blnReturnValue = True
                End If

            ' Any other operator value returns False.
            Case Else
                'Do nothing
        End Select

        'Return the value
        CompareVersion = blnReturnValue

        Exit Function
ErrLabel:
        'Log the error and exit
        If (mobjDiagnostics IsNot Nothing) Then
            If (mobjDiagnostics.IsTraceOn = True) Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'")
            End If
        End If
        ' Resume Next continues after the failing line, so an error does not stop the comparison.
        ' The value returned is whatever blnReturnValue holds by then.
        Resume Next

    End Function


    '>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>
    'Note the following functions are used exclusively in the SAF versions prior to Version 10
    '<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<
    Public Function ContainsAfxClassName() As Boolean
        On Error GoTo ErrLabel
        Dim intLoop As Integer
        Dim blnReturnValue As Boolean = False

        ' Only Windows targets are checked. Any other technology returns False and traces nothing.
        If mvenmTargetTechnology <> GalvoTra.genmTechnology.Windows Then
            GoTo Skip
        End If

        ' The match is case-insensitive and only at the start of the name. So "afx:1234" matches,
        ' but "MyAfx:" does not.
        If InStr(1, Me.ClassName, "AFX:", CompareMethod.Text) = 1 Then
            'The Action target has the 'AFX:' class string
            blnReturnValue = True
        Else
            'Check whether any of the Action Parents has a 'AFX:' class string
            For intLoop = 1 To UBound(maryParentClassName)
                ' Parents are checked from index 1 upwards, index 0 is never read, and the first
                ' match ends the loop.
                If InStr(1, maryParentClassName(intLoop), "AFX:", CompareMethod.Text) = 1 Then
                    blnReturnValue = True
                    Exit For
                End If
            Next
        End If

Skip:       'No trace if not windows
        On Error Resume Next

        'Return value
        ContainsAfxClassName = blnReturnValue

        Exit Function
ErrLabel:

        Dim intErrNum As Integer
        Dim strErrDesc As String

        'Set Error handling
        intErrNum = Err.Number
        strErrDesc = Err.Description

        'Log the error
        If (mobjDiagnostics IsNot Nothing) Then
            If (mobjDiagnostics.IsTraceOn = True) Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & intErrNum & ": '" & strErrDesc)
            End If
        End If
        ' After an error, the value found so far is returned. With no match yet, that value is
        ' False.
        GoTo Skip

    End Function

    ''' <summary>
    ''' Copies the stored values from objSourceAction and returns True on success. Run-time values
    ''' such as the line numbers, task id, window handles and Selected are left unchanged.
    ''' </summary>
    Public Function Copy(ByRef objSourceAction As CAction, Optional ByVal blnCopyGUID As Boolean = False, _
                            Optional ByVal blnLockDirtyFlag As Boolean = True, Optional ByVal blnRaiseDirtyChangedEvent As Boolean = False) As Boolean

        '--------------------------------------------------------------------------------------------------------------
        'Purpose   : copies the values of the passed in source Action object to this Action
        '
        '   Note that temporary variables are not copied - only concerned with data storage variables here
        Dim objSourceBrowserTable As CAction_BrowserTable = Nothing
        Dim objDestBrowserTable As CAction_BrowserTable = Nothing
        Dim objAction As CAction = Nothing
        Dim blnReturnValue As Boolean = False
        Dim intLoop As Integer
        Dim blnSourceObjectCreated As Boolean = False
        Dim blnOrigDirtyState As Boolean
        Dim blnOrigLockDirtyState As Boolean
        Dim blnOrigDirtyChangedState As Boolean

        On Error GoTo ErrLabel

        ' With no source, a new default action is copied, which resets every stored value of this
        ' action to its default except the GUID.
        If objSourceAction Is Nothing Then
            'The source object is required - create it
            objSourceAction = New CAction
            objSourceAction.Diagnostics = Me.Diagnostics
            'Remember to destroy it to prevent memory leaks
            blnSourceObjectCreated = True
        End If

        If mobjDirty IsNot Nothing Then
            blnOrigDirtyState = mobjDirty.Dirty
            blnOrigLockDirtyState = mobjDirty.LockDirtyFlag
            blnOrigDirtyChangedState = mobjDirty.RaiseDirtyChangedEventOn

            ' Dirty tracking is changed for the length of the copy. The flag is locked as
            ' blnLockDirtyFlag asks (True by default) and DirtyChanged events are switched off
            ' while the many setters below run. Both settings are saved above and put back at
            ' Skip.
            mobjDirty.LockDirtyFlag = blnLockDirtyFlag
            mobjDirty.RaiseDirtyChangedEventOn = False
        End If

        'Copy the extended properties object
        'Make sure this is done (AKA Copied) before any attempt
        'to read from or assign a value to these properties
        'This has to be done first
        ExtProp.Copy(objSourceAction.ExtProp)

        'Used when copying actions to and from different SAFs.
        If blnCopyGUID = True Then
            ' Without blnCopyGUID this action keeps the GUID it got in New, so the copy stays a
            ' distinct action.
            Me.GUID = objSourceAction.GUID
        End If

        Me.ApplicationIntelligence = objSourceAction.ApplicationIntelligence

        Me.SequenceType = objSourceAction.SequenceType
        Me.ActionTypeToDisplay = objSourceAction.ActionTypeToDisplay
        ' The sequence is deep-copied only when the source is a SetSeqmSequenceProperty action.
        ' For other types, whatever mobjSequenceActions already holds is left as it is. Each child
        ' is copied with default options, so it keeps the new GUID it got in New.
        If objSourceAction.ActionType = GalvoTra.genmAction.SetSeqmSequenceProperty Then
            mobjSequenceActions.Clear()      '...flush any old sequence being set... 

            For Each objAction In objSourceAction.SequenceActions
                Dim objNewAction As New CAction
                objNewAction.Copy(objAction)
                mobjSequenceActions.Add(objNewAction)

            Next objAction

        End If


        Me.ActionType = objSourceAction.ActionType


        Me.Color = objSourceAction.Color
        Me.Breakpoint = objSourceAction.Breakpoint

        Me.Locked = objSourceAction.Locked
        Me.Blocked = objSourceAction.Blocked
        Me.Disabled = objSourceAction.Disabled
        Me.Modal = objSourceAction.Modal
        Me.TargetIsTitleBar = objSourceAction.TargetIsTitleBar

        Me.Caption = objSourceAction.Caption
        Me.CaptionCheckLen = objSourceAction.CaptionCheckLen
        Me.CaptionCheckMode = objSourceAction.CaptionCheckMode
        Me.ClassId = objSourceAction.ClassId
        Me.ClassName = objSourceAction.ClassName
        Me.MouseX = objSourceAction.MouseX
        Me.MouseY = objSourceAction.MouseY
        Me.TargetTechnology = objSourceAction.TargetTechnology

        Me.RootCaption = objSourceAction.RootCaption
        Me.RootOwnerCaption = objSourceAction.RootOwnerCaption


        ' Parent levels start at index 1, so index 0 is never copied.
        For intLoop = 1 To objSourceAction.ParentageDepth
            Me.SetParentCaption(intLoop, objSourceAction.GetParentCaption(intLoop))
            Me.SetParentClassID(intLoop, objSourceAction.GetParentClassID(intLoop))
            Me.SetParentClassName(intLoop, objSourceAction.GetParentClassName(intLoop))
            Me.SetParentLeft(intLoop, objSourceAction.GetParentLeft(intLoop))
            Me.SetParentTop(intLoop, objSourceAction.GetParentTop(intLoop))
            Me.SetParentRight(intLoop, objSourceAction.GetParentRight(intLoop))
            Me.SetParentBottom(intLoop, objSourceAction.GetParentBottom(intLoop))
        Next intLoop

        'Copy the menu parents
        For intLoop = 1 To objSourceAction.MenuParentageDepth
            Me.SetParentMenuCaption(intLoop, objSourceAction.GetParentMenuCaption(intLoop))
            Me.SetParentMenuMatchPosition(intLoop, objSourceAction.GetParentMenuMatchPosition(intLoop))
        Next intLoop
        Me.WindowOffsetLeft = objSourceAction.WindowOffsetLeft
        Me.WindowOffsetTop = objSourceAction.WindowOffsetTop
        Me.WindowOffsetRight = objSourceAction.WindowOffsetRight
        Me.WindowOffsetBottom = objSourceAction.WindowOffsetBottom
        Me.RootClassID = objSourceAction.RootClassID
        Me.RootClassName = objSourceAction.RootClassName
        Me.RootOwnerClassID = objSourceAction.RootOwnerClassID
        Me.RootOwnerClassName = objSourceAction.RootOwnerClassName

        Me.Notes = objSourceAction.Notes
        Me.Version = objSourceAction.Version
        Me.VersionMinor = objSourceAction.VersionMinor
        Me.VersionRevision = objSourceAction.VersionRevision

        Me.HTMLDocDomain = objSourceAction.HTMLDocDomain
        Me.HTMLDocFrameName = objSourceAction.HTMLDocFrameName
        Me.HTMLDocNameProp = objSourceAction.HTMLDocNameProp
        Me.HTMLDocURL = objSourceAction.HTMLDocURL
        Me.ElemName = objSourceAction.ElemName
        Me.ElemTagName = objSourceAction.ElemTagName
        Me.ElemType = objSourceAction.ElemType
        Me.ElemValue = objSourceAction.ElemValue
        Me.ElemOptionValue = objSourceAction.ElemOptionValue
        Me.ElemID = objSourceAction.ElemID
        Me.ElemInnerText = objSourceAction.ElemInnerText
        Me.ElemHref = objSourceAction.ElemHref
        Me.ElemAlt = objSourceAction.ElemAlt
        Me.ElemSrc = objSourceAction.ElemSrc
        Me.ElemClassName = objSourceAction.ElemClassName


        Me.ElemSrcIndex = objSourceAction.ElemSrcIndex

        Me.TableCellRowPos = objSourceAction.TableCellRowPos
        Me.TableCellColPos = objSourceAction.TableCellColPos

        Me.ElemClientLeft = objSourceAction.ElemClientLeft
        Me.ElemClientTop = objSourceAction.ElemClientTop
        Me.ElemClientWidth = objSourceAction.ElemClientWidth
        Me.ElemClientHeight = objSourceAction.ElemClientHeight

        Me.ElemOffsetLeft = objSourceAction.ElemOffsetLeft
        Me.ElemOffsetTop = objSourceAction.ElemOffsetTop
        Me.ElemOffsetWidth = objSourceAction.ElemOffsetWidth
        Me.ElemOffsetHeight = objSourceAction.ElemOffsetHeight

        Me.TreatAsTable = objSourceAction.TreatAsTable
        Me.TreatAsTableMode = objSourceAction.TreatAsTableMode

        'Check whether the values of the parent tables are different. If any part is different then
        'flag the object as being dirty.
        If Me.ParentTables.IsEqual(objSourceAction.ParentTables) = False Then
            If mobjDirty IsNot Nothing Then
                mobjDirty.Dirty = True
            End If
        End If
        'Copy the parent tables collection

        'First delete any statements in the destination collection
        Me.ParentTables.DeleteAllObjects()

        For Each objSourceBrowserTable In objSourceAction.ParentTables
            ' Each table is copied into a new object, so this action and the source never share
            ' table objects.
            objDestBrowserTable = New CAction_BrowserTable
            objDestBrowserTable.Copy(objSourceBrowserTable)
            mobjParentTables.AddTable(objDestBrowserTable)
        Next

        Me.ErrorHandlingType = objSourceAction.ErrorHandlingType
        ' ParentageDepth is taken from the source only after the loop above has written indices 1
        ' to that depth.
        Me.ParentageDepth = objSourceAction.ParentageDepth

        ' A source passed as Nothing is still copied as a fresh default action, but the result is
        ' False so the caller can tell that no real action was copied. The created object is
        ' released below, so the caller's variable is Nothing again afterwards.
        If blnSourceObjectCreated = True Then
            blnReturnValue = False
        Else
            blnReturnValue = True
        End If

Skip:
        On Error Resume Next

        'Reset the dirty states
        If mobjDirty IsNot Nothing Then

            ' Only the lock and event settings are restored. The Dirty value itself keeps whatever
            ' the copy left in it.
            mobjDirty.LockDirtyFlag = blnOrigLockDirtyState
            mobjDirty.RaiseDirtyChangedEventOn = blnOrigDirtyChangedState

            If blnRaiseDirtyChangedEvent = True Then
                ' At most one DirtyChanged event is raised, and only when the caller asked for it
                ' and the flag now differs from its value before the copy.
                If mobjDirty.Dirty <> blnOrigDirtyState Then
                    'The state of the dirty flag has been changed.
                    ' set a dirty changed event
                    mobjDirty.RaiseDirtyChangedEvent()
                End If
            End If
        End If

        If blnSourceObjectCreated = True Then
            objSourceAction = Nothing   'Destroy it to prevent memory leaks
        End If
        objSourceBrowserTable = Nothing
        objDestBrowserTable = Nothing

        'Return the value
        Copy = blnReturnValue

        Exit Function
ErrLabel:
        'Log the error and exit
        If (mobjDiagnostics IsNot Nothing) Then
            If (mobjDiagnostics.IsTraceOn = True) Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'")
            End If
        End If
        ' Any error makes Copy return False. Properties assigned before the error keep their new
        ' values, and the cleanup at Skip still runs.
        blnReturnValue = False

        GoTo Skip
    End Function

    ''' <summary>
    ''' Returns the index of the last parent before the first empty class name, counting from 1. It
    ''' returns 0 when there are no parents or the first class name is empty. Example: class names
    ''' "A", "B", "" at indices 1 to 3 give 2. With no empty entry, the upper bound of the array is
    ''' returned.
    ''' </summary>
    Public Function FindTopParentIndex() As Integer

        '---------------------------------------------------------------------------------------------------------------------------------------'
        On Error GoTo ErrLabel

        Dim intLoop As Integer

        ' Depth 0 is tested first because the arrays then hold only the unused index 0.
        If mintParentageDepth = 0 Then
            FindTopParentIndex = 0
            GoTo Skip
        ElseIf maryParentClassName(1) = "" Then
            FindTopParentIndex = 0
            GoTo Skip
        End If

        ' The loop starts at 2 because index 1 was already checked above.
        For intLoop = 2 To UBound(maryParentClassName)
            If maryParentClassName(intLoop) = "" Then
                FindTopParentIndex = intLoop - 1
                GoTo Skip
            End If
        Next intLoop

        FindTopParentIndex = UBound(maryParentClassName)

Skip:
        Exit Function

ErrLabel:

        'Log the error
        If (mobjDiagnostics IsNot Nothing) Then
            If (mobjDiagnostics.IsTraceOn = True) Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'")
            End If
        End If
        ' Execution resumes after logging, and the function returns 0 unless a later line assigns
        ' a value.
        Resume Next

    End Function

End Class
