' Builds and queries a list of control-key definitions, each holding a name, a description and a
' mnemonic string tagged with a key-type enum value, chosen according to an emulator type. Each of
' the two setup methods clears the list, records the requested type, and then runs one Select
' block per key. Every block whose case list contains the type calls a private add helper, which
' creates a definition, fills it and hands it to the inherited Add. The lookup functions walk the
' list in enumeration order and answer from the first entry whose main or Tandem key type matches,
' so the list must be built first, and the setup method used decides which family of lookups can
' find anything. The setup methods, helpers and Get/Is lookups trap errors with On Error handlers
' that resume at the next statement, so a failure shows up as a missing entry or as a Nothing,
' empty-string or False result rather than an exception.
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports GalvoTra
Imports FTCollection
Imports EvlaRo


''' <summary>
''' COM-visible collection of CHllapiCtrlKeyDef entries, filled for one emulator type by
''' SetupHllapiCtrlKeyDefs or SetUpTandemHllapiCtrlKeyDefs. Both setup methods start with Clear, so
''' the collection holds either the main set or the Tandem set, never both. The CtrlKeyType lookups
''' are meant for the main set and the TandemCtrlKeyType lookups for the Tandem set.
''' </summary>
<ComClass()> Public Class CHllapiCtrlKeyDefs
    Inherits CGeneric_Collection

    ''' <summary>
    ''' Holds the emulator type passed to the most recent setup call, which EmulatorType reports.
    ''' Both setup methods assign it right after Clear and before mapping Any to Unknown, so it
    ''' records what the caller asked for, not the case list actually used. Until a setup method
    ''' runs, it holds the enum's zero value. Nothing else in the class reads it, so no lookup
    ''' consults it.
    ''' </summary>
    Private mvenmEmulatorType As genmEmulatorType

    ' Add this method to CHllapiCtrlKeyDefs to override the Count method.
    Public Overrides ReadOnly Property Count() As Integer
        Get
            ' Forwards to the base count. After a setup call, this is the number of entries the
            ' add helpers managed to add, because a failed Add is skipped inside the helper rather
            ' than raised. The position-based type lookup reads positions 1 up to this value.
            Return MyBase.Count
        End Get
    End Property
    Public ReadOnly Property EmulatorType() As genmEmulatorType
        Get
            ' After SetupHllapiCtrlKeyDefs(gcintAnyEmulatorType), this returns
            ' gcintAnyEmulatorType even though the entries are the Unknown set. A caller comparing
            ' it with genmEmulatorTypeUnknown must allow for either value.
            EmulatorType = mvenmEmulatorType
        End Get
    End Property
    ''' <summary>
    ''' Returns Nothing, rather than throwing, for a position that ItemExists rejects.
    ''' </summary>
    Public Overloads ReadOnly Property HllapiCtrlKeyDef(ByVal intPositionIndex As Integer) As CHllapiCtrlKeyDef
        Get
            ' ItemExists alone decides which positions are valid. This property adds no bound of
            ' its own, so the valid range is whatever the base collection uses.
            If MyBase.ItemExists(intPositionIndex) Then
                ' The base item comes back as a CHllapiCtrlKeyDef, which is the class that both
                ' add helpers create and add.
                HllapiCtrlKeyDef = MyBase.ItemByIndex(intPositionIndex)
            Else
                HllapiCtrlKeyDef = Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns Nothing when no item exists for the key.
    ''' </summary>
    Public Overloads ReadOnly Property HllapiCtrlKeyDef(ByVal strKey As String) As CHllapiCtrlKeyDef
        Get
            ' Both add helpers call Add with only the object and no key argument. Whether any key
            ' string finds an entry therefore depends on how the base Add stores items, because
            ' nothing in this class supplies a key.
            If MyBase.ItemExists(strKey) Then
                HllapiCtrlKeyDef = MyBase.ItemByKey(strKey)
            Else
                HllapiCtrlKeyDef = Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' This scan walks by position with no error handler. An exception while reading an item
    ''' propagates to the caller, unlike GetCtrlKeyDefFromEnum, which logs and swallows it. The
    ''' first item whose CtrlKeyType matches is returned.
    ''' </summary>
    Public Overloads ReadOnly Property HllapiCtrlKeyDef(ByVal venmHllapiCtrlKeyType As genmCtrlKeyType) As CHllapiCtrlKeyDef
        Get
            ' Starts as Nothing. In an empty collection the loop from 1 to 0 runs no passes, so
            ' the result is Nothing.
            Dim objHllapiCtrlKeyDef As CHllapiCtrlKeyDef = Nothing
            Dim blnFound As Boolean = False

            ' Positions are read from 1 to Count, so this overload treats the collection as
            ' one-based.
            For intIndex As Integer = 1 To MyBase.Count()
                ' If ItemExists rejects a position, the local is not updated, and the comparison
                ' below tests the item read on the previous pass again.
                If MyBase.ItemExists(intIndex) Then objHllapiCtrlKeyDef = MyBase.ItemByIndex(intIndex)
                ' Only CtrlKeyType is compared. For example, after
                ' SetupHllapiCtrlKeyDefs(genmEmulatorTypeIBM3270), asking for
                ' genmHllapiCtrlKeyTypeCursorDown stops on the Cursor Down entry. After setup for
                ' BULL, no entry carries that type, the loop runs through Count, and the reset
                ' below turns the result into Nothing.
                If objHllapiCtrlKeyDef.CtrlKeyType = venmHllapiCtrlKeyType Then
                    blnFound = True
                    ' Stopping at the first match matters where two entries share a type. In the
                    ' Unknown set, both New Line and Num Lock carry genmHllapiCtrlKeyTypeNewLine,
                    ' and this loop stops on whichever the base yields first at the lower
                    ' position.
                    Exit For
                End If
            Next

            ' If no item matched, the local still points at the last item the loop examined. This
            ' reset makes a miss return Nothing rather than that unrelated item.
            If Not blnFound Then
                If Not objHllapiCtrlKeyDef Is Nothing Then objHllapiCtrlKeyDef = Nothing
            End If

            Return objHllapiCtrlKeyDef
        End Get
    End Property
    ''' <summary>
    ''' Same behaviour as HllapiCtrlKeyDef(Integer): Nothing for a position that ItemExists rejects.
    ''' </summary>
    Public Overloads ReadOnly Property Item(ByVal intPositionIndex As Integer) As CHllapiCtrlKeyDef
        Get
            ' Position validity again comes from ItemExists, so the same position gives the same
            ' result as HllapiCtrlKeyDef(Integer).
            If MyBase.ItemExists(intPositionIndex) Then
                Item = MyBase.ItemByIndex(intPositionIndex)
            Else
                Item = Nothing
            End If
        End Get
    End Property

    'sub to clear the collection 
    Public Overrides Sub Clear()
        ' Any exception from the base clear is discarded. Callers, including both setup methods,
        ' never see a failure from this call.
        Try
            ' Both setup methods call Clear while their own On Error handler is active. Because
            ' the exception is caught here, a failing base clear never reaches that handler and is
            ' not passed to PrintDebugMessage.
            MyBase.Clear()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Searches the current set for the first entry with the given CtrlKeyType, in enumeration
    ''' order. Returns Nothing if none matches. Only entries added by SetupHllapiCtrlKeyDefs have
    ''' CtrlKeyType assigned.
    ''' </summary>
    Public Function GetCtrlKeyDefFromEnum(ByVal venmHllapiCtrlKeyType As genmCtrlKeyType) As CHllapiCtrlKeyDef
        ' Also serves as the For Each control variable. Declaring it outside the loop keeps its
        ' value after Exit For, which is how the matched entry becomes the return value.
        Dim objHllapiCtrlKeyDef As CHllapiCtrlKeyDef = Nothing
        ' Set only on a match. The flag, not the object reference, decides whether the reference
        ' is kept or cleared.
        Dim blnFound As Boolean = False

        ' Errors while walking the collection are routed to the handler, which logs them and
        ' resumes.
        On Error GoTo vbErrorHandler

        ' The first entry the base enumerator yields with the requested type wins. Later entries
        ' with the same type are never reached.
        For Each objHllapiCtrlKeyDef In Me
            ' For example, after SetupHllapiCtrlKeyDefs(genmEmulatorTypeUNISYS),
            ' genmHllapiCtrlKeyTypeCommand matches the Command entry. After setup for IBM5250, no
            ' entry matches, because Command's case list holds only Unknown and the three UNISYS
            ' types.
            If objHllapiCtrlKeyDef.CtrlKeyType = venmHllapiCtrlKeyType Then
                blnFound = True
                Exit For
            End If
        Next

        ' From here on, errors are ignored without logging. The clean-up and the return assignment
        ' cannot re-enter the handler after it has already run.
        On Error Resume Next

vbErrorTrap:

        If Not blnFound Then
            ' When nothing matched, the For Each control variable still holds the last element it
            ' visited, because it is declared outside the loop. Clearing it here makes a miss
            ' return Nothing instead of the final entry in the collection.
            If Not objHllapiCtrlKeyDef Is Nothing Then objHllapiCtrlKeyDef = Nothing
        End If

        ' The result is either the matched entry or Nothing, so a caller must test for Nothing
        ' before reading CtrlKeyName or CtrlKeyMnemonic.
        GetCtrlKeyDefFromEnum = objHllapiCtrlKeyDef

        ' Keeps normal flow from running into the handler below. Its Resume Next is valid only
        ' while an error is being handled.
        Exit Function

    vbErrorHandler:

        ' Resume Next continues at the statement after the one that failed. The function therefore
        ' always reaches its return assignment, and callers get Nothing rather than an exception.
        Call PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        ' After an error inside the loop, execution carries on with the statement after the
        ' failing one, so the scan can continue over later entries. blnFound becomes True only if
        ' a later entry still matches.
        Resume Next
    End Function

    ''' <summary>
    ''' Returns the name of the first entry with the given CtrlKeyType, or String.Empty when none
    ''' matches. Every entry added in this class has a non-empty name, so an empty result means the
    ''' key is not in the current set.
    ''' </summary>
    Public Function GetCtrlKeyNameFromEnum(ByVal venmHllapiCtrlKeyType As genmCtrlKeyType) As String
        ' Used only as the For Each control variable. The name, not this reference, is returned.
        Dim objHllapiCtrlKeyDef As CHllapiCtrlKeyDef = Nothing
        ' String.Empty is the result for a miss, for an empty collection, and for a scan that
        ' fails before any match.
        Dim strCtrlKeyName As String = String.Empty

        On Error GoTo vbErrorHandler

        ' Walks the base enumeration, and the first entry whose CtrlKeyType matches supplies the
        ' name. For example, after setup for IBM3270, genmHllapiCtrlKeyTypePA4 returns "PA4".
        ' After setup for IBM5250, the same call returns String.Empty, because PA4 is added only
        ' for Unknown, IBM3270 and IBM3270PRG.
        For Each objHllapiCtrlKeyDef In Me
            If objHllapiCtrlKeyDef.CtrlKeyType = venmHllapiCtrlKeyType Then
                ' The name is captured as a String here, so the result does not depend on the
                ' object reference cleared below.
                strCtrlKeyName = objHllapiCtrlKeyDef.CtrlKeyName
                Exit For
            End If
        Next

        ' Errors after the loop are ignored, so the return assignment always runs.
        On Error Resume Next

        ' Clearing the local has no effect on the returned name.
        If Not objHllapiCtrlKeyDef Is Nothing Then objHllapiCtrlKeyDef = Nothing

        ' Unlike GetCtrlKeyDefFromEnum, there is no separate found flag here. Whether
        ' strCtrlKeyName still holds String.Empty tells a hit from a miss.
        GetCtrlKeyNameFromEnum = strCtrlKeyName

        ' Stops normal flow before the handler label.
        Exit Function

    vbErrorHandler:

        ' Passes the current method, error number and description to PrintDebugMessage. No error
        ' is raised to the caller.
        Call PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        ' Resuming after a failure inside the loop lets the scan go on, and strCtrlKeyName is
        ' still written only on a match.
        Resume Next
    End Function

    ''' <summary>
    ''' Searches by TandemCtrlKeyType, which is assigned only by AddTandemHllapiCtrlKeyDef. The
    ''' search is meaningful after SetUpTandemHllapiCtrlKeyDefs, and returns Nothing if nothing
    ''' matches.
    ''' </summary>
    Public Function GetTandemCtrlKeyDefFromEnum(ByVal venmTandemHllapiCtrlKeyType As genmTandemCtrlKeyType) As CHllapiCtrlKeyDef
        ' Doubles as the For Each control variable and keeps its value after Exit For, which makes
        ' it the return value on a hit.
        Dim objHllapiCtrlKeyDef As CHllapiCtrlKeyDef = Nothing
        ' True only after a matching entry is seen. It decides whether the reference is cleared
        ' before returning.
        Dim blnFound As Boolean = False

        On Error GoTo vbErrorHandler

        ' For example, after SetUpTandemHllapiCtrlKeyDefs(genmEmulatorTypeWANGPT),
        ' genmTandemHllapiCtrlKeyTypeAlt2 is found, but genmTandemHllapiCtrlKeyTypeAlt1 is not,
        ' because the Alt 1 block lists only Unknown.
        For Each objHllapiCtrlKeyDef In Me
            If objHllapiCtrlKeyDef.TandemCtrlKeyType = venmTandemHllapiCtrlKeyType Then
                blnFound = True
                Exit For
            End If
        Next

        On Error Resume Next

vbErrorTrap:

        ' When nothing matched, the For Each control variable still holds the last element it
        ' visited, because it is declared outside the loop. Without this reset, a miss would
        ' return the final entry instead of Nothing.
        If Not blnFound Then
            If Not objHllapiCtrlKeyDef Is Nothing Then objHllapiCtrlKeyDef = Nothing
        End If

        ' Either the matched Tandem entry or Nothing, so callers must test for Nothing before
        ' using it.
        GetTandemCtrlKeyDefFromEnum = objHllapiCtrlKeyDef

        ' Keeps normal flow out of the handler.
        Exit Function

    vbErrorHandler:

        Call PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        ' Resumes after the failing statement, so a failure in the scan still ends in the return
        ' assignment above.
        Resume Next
    End Function
    ''' <summary>
    ''' Returns CtrlKeyName, the same property the main set uses, for the first entry with the given
    ''' Tandem type, or String.Empty on a miss. Every Tandem entry added here has a non-empty name.
    ''' </summary>
    Public Function GetTandemCtrlKeyNameFromEnum(ByVal venmTandemHllapiCtrlKeyType As genmTandemCtrlKeyType) As String
        Dim objHllapiCtrlKeyDef As CHllapiCtrlKeyDef = Nothing
        ' String.Empty is the result for a miss, an empty list, or a scan that fails before a
        ' match.
        Dim strCtrlKeyName As String = String.Empty

        On Error GoTo vbErrorHandler

        For Each objHllapiCtrlKeyDef In Me
            ' The returned name is the one given when the entry was added, and it does not always
            ' follow the enum member name. For genmTandemHllapiCtrlKeyTypeRightArrow, the result
            ' is "Cursor Right", while the neighbouring left and up keys are named "Left Arrow"
            ' and "Up Arrow".
            If objHllapiCtrlKeyDef.TandemCtrlKeyType = venmTandemHllapiCtrlKeyType Then
                strCtrlKeyName = objHllapiCtrlKeyDef.CtrlKeyName
                Exit For
            End If
        Next

        On Error Resume Next

        ' Clearing the local has no effect on the returned name.
        If Not objHllapiCtrlKeyDef Is Nothing Then objHllapiCtrlKeyDef = Nothing

        ' Returns whatever name was captured in the loop. No separate flag is kept.
        GetTandemCtrlKeyNameFromEnum = strCtrlKeyName

        Exit Function

    vbErrorHandler:

        ' Logs through PrintDebugMessage with this method's identity and the error details.
        Call PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        ' Continues at the statement after the failure, so the function still returns a String.
        Resume Next
    End Function

    ''' <summary>
    ''' True only when the current set, as built by the last SetupHllapiCtrlKeyDefs call, contains
    ''' the key. The answer depends on the emulator type passed to that call. After
    ''' SetupHllapiCtrlKeyDefs(genmEmulatorTypeBULL), this returns False for Cursor Down, because
    ''' BULL is not in that key's case list.
    ''' </summary>
    Public Function IsCtrlKeyAllowed(ByVal venmCtrlKeyType As genmCtrlKeyType) As Boolean
        ' Runs the same scan as GetCtrlKeyDefFromEnum but returns only the found flag, so a caller
        ' gets a Boolean without a Nothing check.
        Dim objHllapiCtrlKeyDef As CHllapiCtrlKeyDef = Nothing
        Dim blnFound As Boolean = False

        On Error GoTo vbErrorHandler

        For Each objHllapiCtrlKeyDef In Me
            ' For example, after SetupHllapiCtrlKeyDefs(genmEmulatorTypeDECVT),
            ' genmHllapiCtrlKeyTypeFieldExit gives True. After setup for IBM3270 it gives False,
            ' because Field Exit's list is Unknown, the three UNISYS types and DECVT.
            If objHllapiCtrlKeyDef.CtrlKeyType = venmCtrlKeyType Then
                blnFound = True
                Exit For
            End If
        Next

        ' Errors after the loop are ignored, so the flag is always returned. An error during the
        ' scan is logged by the handler, not raised.
        On Error Resume Next

        ' The result is the flag, so clearing the local has no effect on it.
        If Not objHllapiCtrlKeyDef Is Nothing Then objHllapiCtrlKeyDef = Nothing

        ' If an error stops the scan before a match, the flag stays False, so a failed scan reads
        ' the same as "not allowed".
        IsCtrlKeyAllowed = blnFound

        Exit Function

    vbErrorHandler:

        Call PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        ' Resumes after the failing statement, so the function always reaches the return
        ' assignment.
        Resume Next
    End Function

    ''' <summary>
    ''' Same membership test against TandemCtrlKeyType. It is meaningful only after
    ''' SetUpTandemHllapiCtrlKeyDefs, and it is False for every key when that call was made with an
    ''' emulator type other than Unknown, Any, WANGPT or CONTRAVES.
    ''' </summary>
    Public Function IsTandemCtrlKeyAllowed(ByVal venmTandemCtrlKeyType As genmTandemCtrlKeyType) As Boolean
        Dim objHllapiCtrlKeyDef As CHllapiCtrlKeyDef = Nothing
        Dim blnFound As Boolean = False

        On Error GoTo vbErrorHandler

        For Each objHllapiCtrlKeyDef In Me
            ' For example, after Tandem setup for CONTRAVES, genmTandemHllapiCtrlKeyTypeCopy gives
            ' True, while genmTandemHllapiCtrlKeyTypeDelete gives False, because the Delete block
            ' lists only Unknown.
            If objHllapiCtrlKeyDef.TandemCtrlKeyType = venmTandemCtrlKeyType Then
                blnFound = True
                Exit For
            End If
        Next

        On Error Resume Next

        ' The result is the flag, so clearing the local has no effect on it.
        If Not objHllapiCtrlKeyDef Is Nothing Then objHllapiCtrlKeyDef = Nothing

        ' An error during the scan before a match leaves this False.
        IsTandemCtrlKeyAllowed = blnFound

        Exit Function

    vbErrorHandler:

        Call PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        ' Logs through PrintDebugMessage above and then continues, so no exception reaches the
        ' caller.
        Resume Next
    End Function

    'add hllapi ctrl keys 
    Public Sub SetupHllapiCtrlKeyDefs(ByVal venmEmulatorType As genmEmulatorType)
        ' Both add helpers trap their own errors, so a failing Add is handled inside the helper
        ' and does not reach this handler. This handler sees errors raised by the statements of
        ' this method itself.
        On Error GoTo vbErrorHandler

        ' Clearing first makes repeated calls replace the list instead of appending a second copy
        ' of every key. It also discards a Tandem set left by SetUpTandemHllapiCtrlKeyDefs.
        Clear()
        ' Stored before the Any-to-Unknown mapping below, so EmulatorType reports
        ' gcintAnyEmulatorType after an Any request, not Unknown.
        mvenmEmulatorType = venmEmulatorType

        ' Any-emulator requests are mapped to Unknown. Because Unknown is listed in every block
        ' below, asking for any type yields the full list rather than an empty one.
        If venmEmulatorType = genmEmulatorType.gcintAnyEmulatorType Then venmEmulatorType = genmEmulatorType.genmEmulatorTypeUnknown

        ' Each key gets its own Select block, so a key can be added or removed in one place.
        ' Adding an emulator type means adding it to every block whose key it should get.
        ' genmEmulatorTypeUnknown is in every case list, so Unknown gets the whole superset: 116
        ' Add calls. genmEmulatorTypeBULL appears in fewer lists and gets 40 Add calls, with no
        ' cursor arrow keys. WANGPT and CONTRAVES appear in no list here, so each gets only the
        ' three unconditional entries: Enter, Erase EOF and Space.
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Unknown-only entries are the ones whose case list names no real emulator type,
                ' so only the Unknown and Any requests include them.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeUnknown, "(Reserved)", String.Empty, "@X")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt is added for Unknown only. Its mnemonic "@A" is also the leading part of the
                ' two-part mnemonics, such as "@A@Q" for Attention, used by many entries below.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeAlt, "Alt", String.Empty, "@A")
        End Select
        Select Case venmEmulatorType
            ' Alt Cursor covers the first ten types of the long list only. DG, UNISYSA12F, DECVT,
            ' IBMVT and UNKNOWNA12F do not get it.
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF
                ' "@$" is used by this entry alone in the main set.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeAltCursor, "Alt Cursor", "Controls which type of cursor is displayed on the screen.", "@$")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' Attention is on the full fifteen-type list, so every type in the long list gets
                ' it, BULL included.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeAttention, "Attention", "Provides a means of getting the host application's attention.", "@A@Q")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' Backspace "@<" and Record Backspace "@A@<" differ only by the "@A" prefix. The
                ' same single/prefixed pairing appears in Cursor Down and Cursor Down Double, and
                ' in Delete and Delete Line.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeBackspace, "Backspace", "Move the cursor back one space.", "@<")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' Back Tab goes to every type in the long list. Tab does too, so every one of
                ' those types gets both field-tab directions.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeBackTab, "Back Tab", "Move the cursor to the first character position of the previous input field.", "@B")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Blue, Green, Pink, Red, Turquoise, White and Yellow are each added for Unknown
                ' only, so no named emulator type gets any colour key.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeBlue, "Blue", String.Empty, "@A@h")
        End Select
        Select Case venmEmulatorType
            ' Caps Lock goes only to Unknown, IBM5250, WANG7228 and UNISYSA26CF. The Cursor Left
            ' Double and Cursor Right Double blocks use the same four.
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF
                ' Caps Lock is "@Y", and Command below uses the prefixed "@A@Y". The two are
                ' distinct entries with distinct types.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeCapsLock, "Caps Lock", String.Empty, "@Y")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' Clear is on the full list. Test, added later for a shorter list, uses the
                ' prefixed form "@A@C".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeClear, "Clear", "Signal the program that the Clear key has been pressed.", "@C")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' This mnemonic is the same string as FCC Clear's. Mnemonics are not unique within
                ' a set, which is one reason every lookup in this class searches by key type
                ' rather than by mnemonic.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeClearChange, "Clear Change", String.Empty, "@A@\")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Clear Page is added for Unknown only.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeClearPage, "Clear Page", String.Empty, "@A@p")
        End Select
        Select Case venmEmulatorType
            ' Command goes only to Unknown and the three UNISYS types. Erase EOL uses the same
            ' list.
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA
                ' For example, after setup for UNISYSCHARDATA,
                ' IsCtrlKeyAllowed(genmHllapiCtrlKeyTypeCommand) is True. After setup for IBM3270
                ' it is False.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeCommand, "Command", String.Empty, "@A@Y")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Control is added for Unknown only.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeControl, "Control", String.Empty, "@A@^")
        End Select
        Select Case venmEmulatorType
            ' This list looks like the full one but omits BULL. Cursor Left, Cursor Right and
            ' Cursor Up do the same, so BULL gets no arrow keys.
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeCursorDown, "Cursor Down", "Move the cursor down one line.", "@V")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Cursor Down Double is added for Unknown only. Cursor Left Double and Cursor
                ' Right Double go to a wider list, so the four "Double" keys do not share one
                ' list.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeCursorDownDouble, "Cursor Down Double", String.Empty, "@A@V")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Cursor End of Field and Cursor End of Line are both added for Unknown only.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeCursorEndOfField, "Cursor End of Field", String.Empty, "@A@)")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeCursorEndOfLine, "Cursor End of Line", String.Empty, "@A@]")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' "@L" is also the mnemonic of Insert Line, added later for Unknown. In the
                ' Unknown set, two entries with different key types therefore carry the same
                ' mnemonic.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeCursorLeft, "Cursor Left", "Move the cursor left one position.", "@L")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF
                ' Cursor Left Double uses the same four-type list as Caps Lock: Unknown, IBM5250,
                ' WANG7228 and UNISYSA26CF.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeCursorLeftDouble, "Cursor Left Double", String.Empty, "@A@L")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' Cursor Right is "@Z", and its double form below is "@A@Z".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeCursorRight, "Cursor Right", "Move the cursor right one position.", "@Z")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF
                ' Same four-type list as Cursor Left Double, so a type gets both double horizontal
                ' moves or neither.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeCursorRightDouble, "Cursor Right Double", String.Empty, "@A@Z")
        End Select
        Select Case venmEmulatorType
            ' Cursor Select is limited to Unknown, IBM5250, IBM3270, IBM3270PRG, WANG7228,
            ' UNISYSA26CF, DG and UNISYSA12F.
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeIBM3270PRG, _
            genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F
                ' For example, after setup for DG,
                ' IsCtrlKeyAllowed(genmHllapiCtrlKeyTypeCursorSelect) is True. After setup for
                ' UNISYS it is False, because no UNISYS type is in this list.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeCursorSelect, "Cursor Select", "Display a list or table from which you can select items.", "@A@J")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Cursor Start of Line is added for Unknown only, like Cursor End of Line.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeCursorStartOfLine, "Cursor Start of Line", String.Empty, "@A@[")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' Cursor Up uses the long list without BULL, like the other three arrow keys.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeCursorUp, "Cursor Up", "Move the cursor up one line.", "@U")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Cursor Up Double is added for Unknown only, like Cursor Down Double.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeCursorUpDouble, "Cursor Up Double", String.Empty, "@A@U")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' Delete is on the full list, BULL included, although BULL gets no arrow keys.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeDelete, "Delete", "Delete the character under the cursor and move subsequent text one position left.", "@D")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Delete Line and Delete Word below share the mnemonic "@A@D" but carry different
                ' key types. Both are present only in the Unknown set.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeDeleteLine, "Delete Line", String.Empty, "@A@D")
        End Select
        Select Case venmEmulatorType
            ' Delete Word goes to Unknown, IBM5250, WANG7228, UNISYSA26CF and DG only.
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG
                ' Delete Word's list is wider than Delete Line's. For IBM5250, WANG7228,
                ' UNISYSA26CF and DG it is the only entry with "@A@D".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeDeleteWord, "Delete Word", String.Empty, "@A@D")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Device Cancel is added for Unknown only. Its "@A@R" is the prefixed form of
                ' Reset's "@R".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeDeviceCancel, "Device Cancel", String.Empty, "@A@R")
        End Select
        Select Case venmEmulatorType
            ' Dup omits both BULL and IBMVT from the long list. Erase Input, Field Mark and New
            ' Line use the same shortened list.
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' Dup's "@S@x" starts with "@S", the mnemonic Shift uses on its own. Field Mark
                ' uses "@S@y".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeDup, "Dup", "Provides a way to duplicate information that is the same for every document (such as a date).", "@S@x")
        End Select
        Select Case venmEmulatorType
            ' End has its own list. It includes BULL and IBMVT but leaves out IBM5250,
            ' UNISYSA26CF, DG and UNKNOWNA12F.
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, _
            genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT
                ' For example, after setup for IBM5250,
                ' GetCtrlKeyNameFromEnum(genmHllapiCtrlKeyTypeEnd) returns String.Empty, while
                ' after setup for BULL it returns "End".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeEnd, "End", "Move the cursor one position beyond the last non-null, non-space character on that line and within that field.", "@q")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' End of Text is added for Unknown only.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeEndOfText, "End of Text", String.Empty, "@A@S")
        End Select
        ' Enter and Erase EOF are added with no Select, so every emulator type gets them. That
        ' includes types named in no case list in this method.
        Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeEnter, "Enter", "Tell the host program when a message is completed.", "@E")
        ' Because this Add is unconditional, IsCtrlKeyAllowed(genmHllapiCtrlKeyTypeEraseEOF) is
        ' True after any main setup in which the Add succeeded, whatever the emulator type.
        Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeEraseEOF, "Erase EOF", "Erase all character locations in the input field in which the cursor currently resides.", "@F")
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA
                ' Erase EOL's "@A@1" is the prefixed form of F1's "@1". The two are separate
                ' entries.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeEraseEOL, "Erase EOL", String.Empty, "@A@1")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' Erase Input's "@A@F" is the prefixed form of Erase EOF's "@F". Erase Input goes
                ' to fewer types, since BULL and IBMVT are left out.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeEraseInput, "Erase Input", "Erase all input fields on the screen.", "@A@F")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' F1 through F24 all use the full fifteen-type list. Every type that gets one
                ' function key gets all twenty-four.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeF1, "F1", "Send the F1 key to the emulator session.", "@1")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' Function keys F1 to F9 use the digits "@1" to "@9" as mnemonics.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeF2, "F2", "Send the F2 key to the emulator session.", "@2")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' F3 continues the digit pattern with "@3".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeF3, "F3", "Send the F3 key to the emulator session.", "@3")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' F4 uses "@4" on the same full list.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeF4, "F4", "Send the F4 key to the emulator session.", "@4")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' F5 uses "@5".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeF5, "F5", "Send the F5 key to the emulator session.", "@5")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' F6 uses "@6".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeF6, "F6", "Send the F6 key to the emulator session.", "@6")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' F7 uses "@7".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeF7, "F7", "Send the F7 key to the emulator session.", "@7")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' F8 uses "@8".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeF8, "F8", "Send the F8 key to the emulator session.", "@8")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' F9 uses "@9", the last digit mnemonic.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeF9, "F9", "Send the F9 key to the emulator session.", "@9")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' From F10 onward, the mnemonics switch to lowercase letters, starting with "@a"
                ' for F10. Case matters here, because uppercase letters belong to other keys, for
                ' example "@A" for Alt.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeF10, "F10", "Send the F10 key to the emulator session.", "@a")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' F11 uses "@b".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeF11, "F11", "Send the F11 key to the emulator session.", "@b")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' F12 uses "@c". The letter sequence continues one key per letter up to F24.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeF12, "F12", "Send the F12 key to the emulator session.", "@c")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' F13 uses "@d".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeF13, "F13", "Send the F13 key to the emulator session.", "@d")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' F14 uses "@e".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeF14, "F14", "Send the F14 key to the emulator session.", "@e")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' F15 uses "@f".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeF15, "F15", "Send the F15 key to the emulator session.", "@f")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' F16 uses "@g".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeF16, "F16", "Send the F16 key to the emulator session.", "@g")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' F17 uses "@h".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeF17, "F17", "Send the F17 key to the emulator session.", "@h")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' F18 uses "@i".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeF18, "F18", "Send the F18 key to the emulator session.", "@i")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' F19 uses "@j".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeF19, "F19", "Send the F19 key to the emulator session.", "@j")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' F20 uses "@k".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeF20, "F20", "Send the F20 key to the emulator session.", "@k")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' F21 uses "@l".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeF21, "F21", "Send the F21 key to the emulator session.", "@l")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' F22 uses "@m".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeF22, "F22", "Send the F22 key to the emulator session.", "@m")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' F23 uses "@n".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeF23, "F23", "Send the F23 key to the emulator session.", "@n")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' F24 uses "@o", the end of the letter run that starts at F10 with "@a".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeF24, "F24", "Send the F24 key to the emulator session.", "@o")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' FCC Clear repeats Clear Change's mnemonic. In the Unknown set both are present,
                ' and each is reachable only through its own key type.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeFCCClear, "FCC Clear", String.Empty, "@A@\")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' FCC Enable's "@A@e" is also Pink's mnemonic. Both are added for Unknown only.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeFCCEnable, "FCC Enable", String.Empty, "@A@e")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' FCC Generate's "@A@g" is also Yellow's mnemonic, again in the Unknown set only.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeFCCGenerate, "FCC Generate", String.Empty, "@A@g")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' FCC Locate's "@A@/" is the prefixed form of Queue Overrun's "@/".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeFCCLocate, "FCC Locate", String.Empty, "@A@/")
        End Select
        Select Case venmEmulatorType
            ' Field Backward and Field Forward share this list: Unknown, the three UNISYS types,
            ' IBM3270, IBM3270PRG and DECVT.
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeIBM3270PRG, _
            genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeDECVT
                ' For example, after setup for DECVT,
                ' IsCtrlKeyAllowed(genmHllapiCtrlKeyTypeFieldBackward) is True. For IBM5250 it is
                ' False, because IBM5250 is not in this list.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeFieldBackward, "Field Backward", "Move the cursor to the previous field on the screen.", "@A@-")
        End Select
        Select Case venmEmulatorType
            ' Field Exit goes only to Unknown, the three UNISYS types and DECVT.
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeDECVT
                ' Field Exit's "@A@E" is the prefixed form of Enter's "@E".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeFieldExit, "Field Exit", String.Empty, "@A@E")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeIBM3270PRG, _
            genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeDECVT
                ' Field Forward's "@A@+" is the prefixed form of PA4's "@+". The list matches
                ' Field Backward's exactly, so a type gets both field directions or neither.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeFieldForward, "Field Forward", "Move the cursor to the next field on the screen.", "@A@+")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' Field Mark uses the long list without BULL and IBMVT, the same as Dup.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeFieldMark, "Field Mark", "Specifies the end of a field when operating with an unformatted display.", "@S@y")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Green is added for Unknown only.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeGreen, "Green", String.Empty, "@A@f")
        End Select
        Select Case venmEmulatorType
            ' Help goes to Unknown, the three UNISYS types, IBM3270, IBM3270PRG, DECVT and IBMVT.
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeIBM3270PRG, _
            genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT
                ' Help is "@H", and System Request uses the prefixed "@A@H".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeHelp, "Help", "Go to the Help Search dialog box.", "@H")
        End Select
        Select Case venmEmulatorType
            ' Hexadecimal goes to Unknown, the three UNISYS types, UNISYSA12F and DECVT.
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, _
            genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT
                ' Hexadecimal's "@A@X" is the prefixed form of the reserved entry's "@X".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeHex, "Hexadecimal", String.Empty, "@A@X")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' Home, "@0", is on the full list, so BULL and IBMVT both get it.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeHome, "Home", "Move the cursor to the first input character location on the screen or to the first position on line 1.", "@0")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' Insert is "@I", and Insert Toggle, Unknown-only, is "@A@I".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeInsert, "Insert", "Insert characters into existing input field text.", "@I")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' The Unknown set holds both this entry and Cursor Left with the mnemonic "@L".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeInsertLine, "Insert Line", String.Empty, "@L")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Insert Toggle is added for Unknown only.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeInsertToggle, "Insert Toggle", String.Empty, "@A@I")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Jump's "@J" is the unprefixed form of Cursor Select's "@A@J".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeJump, "Jump", String.Empty, "@J")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Local Mode is added for Unknown only.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeLocalMode, "Local Mode", String.Empty, "@A@W")
        End Select
        Select Case venmEmulatorType
            ' Local Print goes to Unknown, the three UNISYS types, IBM3270 and IBM3270PRG only.
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeIBM3270PRG, _
            genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA
                ' Local Print's "@P" is also Print Screen's mnemonic. Types in both lists, for
                ' example UNISYS, therefore get two entries with the same mnemonic and different
                ' key types.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeLocalPrint, "Local Print", String.Empty, "@P")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' New Line is the first entry in this method tagged genmHllapiCtrlKeyTypeNewLine.
                ' It is on the long list without BULL and IBMVT.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeNewLine, "New Line", "Move the cursor to the first input character location of the next line which can receive input.", "@N")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' This Num Lock entry is tagged genmHllapiCtrlKeyTypeNewLine, not a type of its
                ' own. In the Unknown set, a search for NewLine stops at whichever of the two
                ' entries the enumeration yields first, and GetCtrlKeyNameFromEnum returns that
                ' entry's name.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeNewLine, "Num Lock", String.Empty, "@t")
        End Select
        Select Case venmEmulatorType
            ' PA1 to PA3 use the long list without BULL.
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' PA1 uses "@x". The same letter follows "@S" in Dup and "@A" in Transmit Line,
                ' but the full strings differ.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypePA1, "PA1", "Send the PA1 program attention key to the host.", "@x")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' PA2 uses "@y", on the same list as PA1.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypePA2, "PA2", "Send the PA2 program attention key to the host.", "@y")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' PA3 uses "@z", the last program attention key for most types in the long list.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypePA3, "PA3", "Send the PA3 program attention key to the host.", "@z")
        End Select
        Select Case venmEmulatorType
            ' PA4 to PA10 go only to Unknown, IBM3270 and IBM3270PRG. Other types get at most PA1
            ' to PA3.
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeIBM3270PRG
                ' PA4's "@+" starts the symbol mnemonics that PA5 to PA10 continue.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypePA4, "PA4", "Send the PA4 program attention key to the host.", "@+")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeIBM3270PRG
                ' PA5 uses "@%".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypePA5, "PA5", "Send the PA5 program attention key to the host.", "@%")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeIBM3270PRG
                ' PA6 uses "@&".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypePA6, "PA6", "Send the PA6 program attention key to the host.", "@&")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeIBM3270PRG
                ' PA7 uses "@'".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypePA7, "PA7", "Send the PA7 program attention key to the host.", "@'")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeIBM3270PRG
                ' PA8 uses "@(".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypePA8, "PA8", "Send the PA8 program attention key to the host.", "@(")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeIBM3270PRG
                ' PA9 uses "@)".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypePA9, "PA9", "Send the PA9 program attention key to the host.", "@)")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeIBM3270PRG
                ' PA10 uses "@*", the last of the IBM3270-only program attention keys.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypePA10, "PA10", "Send the PA10 program attention key to the host.", "@*")
        End Select
        Select Case venmEmulatorType
            ' Page Down and Page Up go only to Unknown, the three UNISYS types, BULL and IBMVT.
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeBULL, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, _
            genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeIBMVT
                ' Page Down's "@v" and Page Up's "@u" are lowercase. "@V" and "@U" belong to
                ' Cursor Down and Cursor Up, so the case of the letter separates paging from
                ' cursor movement.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypePageDown, "Page Down", String.Empty, "@v")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeBULL, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, _
            genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeIBMVT
                ' Page Up uses exactly the same six-type list as Page Down.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypePageUp, "Page Up", String.Empty, "@u")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Pink shares "@A@e" with FCC Enable.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypePink, "Pink", String.Empty, "@A@e")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Print PS's "@A@T" is the prefixed form of Tab's "@T".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypePrintPS, "Print PS", String.Empty, "@A@T")
        End Select
        Select Case venmEmulatorType
            ' Print Screen goes to Unknown, the three UNISYS types, DG and UNISYSA12F.
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F
                ' For UNISYS, UNISYSCHARDATA and UNISYSFIELDATA, this entry and Local Print are
                ' both present with the mnemonic "@P". For DG and UNISYSA12F, only this one is.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypePrintScreen, "Print Screen", String.Empty, "@P")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Queue Overrun is added for Unknown only.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeQueueOverrun, "Queue Overrun", String.Empty, "@/")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Receive Mode is added for Unknown only.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeReceiveMode, "Receive Mode", String.Empty, "@A@M")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Record Backspace is added for Unknown only. It pairs by mnemonic with Backspace.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeRecordBackspace, "Record Backspace", String.Empty, "@A@<")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Red is added for Unknown only.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeRed, "Red", String.Empty, "@A@d")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' Reset is on the full list, BULL included.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeReset, "Reset", "Restore keyboard operation and turns off the 'Do Not Enter' message.", "@R")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Reset Host Colors is added for Unknown only.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeResetHostColors, "Reset Host Colors", String.Empty, "@A@l")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Reset Reverse Video and Reverse Video On below are both Unknown-only.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeResetReverseVideo, "Reset Reverse Video", String.Empty, "@A@c")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Reverse Video On uses "@A@9". F9 uses "@9".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeReverseVideoOn, "Reverse Video On", String.Empty, "@A@9")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Screen Lock is added for Unknown only, with the lowercase "@s".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeScreenLock, "Screen Lock", String.Empty, "@s")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Shift's "@S" is also the leading part of Dup's and Field Mark's mnemonics. Shift
                ' itself is added for Unknown only.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeShift, "Shift", String.Empty, "@S")
        End Select
        ' Space is added for every emulator type. Its mnemonic is a single literal space
        ' character, the only mnemonic in this set that does not start with "@".
        Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeSpace, "Space", "Send a space to the screen.", Chr(32))
        Select Case venmEmulatorType
            ' System Request omits BULL and UNKNOWNA12F from the long list.
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT
                ' For example, after setup for IBMVT,
                ' IsCtrlKeyAllowed(genmHllapiCtrlKeyTypeSystemRequest) is True. After setup for
                ' UNKNOWNA12F it is False.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeSystemRequest, "System Request", "Send a System Request to the host.", "@A@H")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeBULL, _
            genmEmulatorType.genmEmulatorTypeIBM3270PRG, genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF, _
            genmEmulatorType.genmEmulatorTypeDG, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT, genmEmulatorType.genmEmulatorTypeUNKNOWNA12F
                ' Tab is on the full list, so every type in that list gets Tab and Back Tab.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeTab, "Tab", "Move the cursor to the first character position of the next input field.", "@T")
        End Select
        Select Case venmEmulatorType
            ' Test goes to Unknown, the three UNISYS types, IBM3270, IBM3270PRG, UNISYSA12F, DECVT
            ' and IBMVT.
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeUNISYS, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeIBM3270PRG, _
            genmEmulatorType.genmEmulatorTypeUNISYSCHARDATA, genmEmulatorType.genmEmulatorTypeUNISYSFIELDATA, genmEmulatorType.genmEmulatorTypeUNISYSA12F, genmEmulatorType.genmEmulatorTypeDECVT, genmEmulatorType.genmEmulatorTypeIBMVT
                ' Test's "@A@C" is the prefixed form of Clear's "@C".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeTest, "Test", "Put the controller into test mode.", "@A@C")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Transmit Line is added for Unknown only.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeTransmitLine, "Transmit Line", String.Empty, "@A@x")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Turquoise is added for Unknown only.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeTurquoise, "Turquoise", String.Empty, "@A@i")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Underscore is added for Unknown only.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeUnderscore, "Underscore", String.Empty, "@A@b")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' White is added for Unknown only.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeWhite, "White", String.Empty, "@A@j")
        End Select
        Select Case venmEmulatorType
            ' Word Tab Back and Word Tab Forward go to Unknown, IBM5250, IBM3270, IBM3270PRG,
            ' WANG7228 and UNISYSA26CF.
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeIBM3270PRG, _
            genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF
                ' Word Tab Back's "@A@z" is the prefixed form of PA3's "@z".
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeWordTabBack, "Word Tab Back", String.Empty, "@A@z")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeIBM5250, genmEmulatorType.genmEmulatorTypeIBM3270, genmEmulatorType.genmEmulatorTypeIBM3270PRG, _
            genmEmulatorType.genmEmulatorTypeWANG7228, genmEmulatorType.genmEmulatorTypeUNISYSA26CF
                ' Word Tab Forward uses the same six-type list as Word Tab Back.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeWordTabForward, "Word Tab Forward", String.Empty, "@A@y")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Yellow shares "@A@g" with FCC Generate.
                Call AddHllapiCtrlKeyDef(genmCtrlKeyType.genmHllapiCtrlKeyTypeYellow, "Yellow", String.Empty, "@A@g")
        End Select
        ' Ends normal flow before the handler label.
        Exit Sub

' Any error in one Add is logged and execution resumes at the next statement, so a single failing
' key is left out and the rest of the list is still built.
vbErrorHandler:

        ' Passes the method identity and error details to PrintDebugMessage before resuming.
        Call PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    Public Sub SetUpTandemHllapiCtrlKeyDefs(ByVal venmEmulatorType As genmEmulatorType)
        ' The add helper traps its own errors, so this handler sees errors from this method's own
        ' statements.
        On Error GoTo vbErrorHandler

        ' Clearing first replaces any main set built by SetupHllapiCtrlKeyDefs, so main-set
        ' lookups find nothing useful after this call.
        Clear()
        ' Stored before the Any-to-Unknown mapping, so EmulatorType reports gcintAnyEmulatorType
        ' after an Any request.
        mvenmEmulatorType = venmEmulatorType

        ' Same mapping as the main setup: Any becomes Unknown, so it yields the full Tandem
        ' superset of 169 Add calls. Only Unknown, WANGPT and CONTRAVES appear in the case lists
        ' below, and WANGPT and CONTRAVES always appear together, so those two always get
        ' identical sets. Any other emulator type, for example IBM3270, leaves the collection
        ' empty after Clear. Count is then 0 and every Tandem lookup returns Nothing, an empty
        ' string or False.
        If venmEmulatorType = genmEmulatorType.gcintAnyEmulatorType Then venmEmulatorType = genmEmulatorType.genmEmulatorTypeUnknown

        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Unknown-only Tandem entries are excluded for WANGPT and CONTRAVES, so those two
                ' get a smaller set than the 169 Add calls Unknown makes.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAlt1, "Alt 1", String.Empty, "120")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt 2 is one of the Tandem entries that carry a description. Many entries,
                ' including every Tandem function key, pass String.Empty instead.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAlt2, "Alt 2", "Clear text from current cursor position to end of line.", "121")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt 2 Keypad and Alt 8 Keypad are both Unknown-only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAlt2Keypad, "Alt 2 Keypad", String.Empty, "169")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt 3 is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAlt3, "Alt 3", String.Empty, "122")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt 4 is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAlt4, "Alt 4", String.Empty, "123")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt 5 is given to Unknown, WANGPT and CONTRAVES, with a description.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAlt5, "Alt 5", "Communication Options", "124")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt 6 follows the same three-type list as Alt 5.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAlt6, "Alt 6", "Send File", "125")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt 7 is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAlt7, "Alt 7", String.Empty, "126")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt 8 is on the three-type list. Its keypad form is Unknown-only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAlt8, "Alt 8", "Terminal Status display", "127")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt 8 Keypad is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAlt8Keypad, "Alt 8 Keypad", String.Empty, "170")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt 9 is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAlt9, "Alt 9", String.Empty, "128")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt 0 is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAlt0, "Alt 0", String.Empty, "129")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' From here, the Alt letter keys begin. Most are Unknown-only, and only some, such
                ' as Alt C, Alt D, Alt E, Alt H, Alt K, Alt O, Alt R, Alt U and Alt Z, also go to
                ' WANGPT and CONTRAVES.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltA, "Alt A", String.Empty, "30")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt B is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltB, "Alt B", String.Empty, "48")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt Back Quote is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltBackQuote, "Alt Back Quote", String.Empty, "41")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt Back Slash is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltBackSlash, "Alt Back Slash", String.Empty, "42")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt Backspace is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltBackspace, "Alt Backspace", String.Empty, "14")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt C is on the three-type list, with the one-word description "Clear".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltC, "Alt C", "Clear", "46")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt Close Bracket is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltCloseBracket, "Alt Close Bracket", String.Empty, "27")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt Comma is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltComma, "Alt Comma", String.Empty, "51")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt D is on the three-type list.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltD, "Alt D", "Scroll down", "32")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt Delete is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltDelete, "Alt Delete", String.Empty, "163")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt Down Arrow is on the three-type list.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltDownArrow, "Alt Down Arrow", "Scroll up", "160")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt E is on the three-type list.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltE, "Alt E", "Edit Menu", "18")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt End is on the three-type list.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltEnd, "Alt End", "Run program COMMAND.COM", "159")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt Equal and Alt R both carry the description "Reset Menu". Descriptions, like
                ' mnemonics, are not unique and are never used for lookup.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltEqual, "Alt Equal", "Reset Menu", "131")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt Enter is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltEnter, "Alt Enter", String.Empty, "28")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt Enter Keypad has the mnemonic "201", the same string as Enter Keypad. In the
                ' Unknown set both entries exist with different Tandem types.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltEnterKeypad, "Alt Enter Keypad", String.Empty, "201")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt Esc's "1" is the shortest mnemonic in the Tandem set.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltEsc, "Alt Esc", "Move widnow back", "1")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt F1 to Alt F6 use "104" to "109", the same strings that Shift F11 to Shift
                ' F16 use later.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltF1, "Alt F1", String.Empty, "104")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt F2 uses "105" on the three-type list.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltF2, "Alt F2", String.Empty, "105")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt F3 uses "106".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltF3, "Alt F3", String.Empty, "106")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt F4 uses "107".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltF4, "Alt F4", String.Empty, "107")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt F5 uses "108".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltF5, "Alt F5", String.Empty, "108")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt F6 uses "109", the last Alt function key on the three-type list.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltF6, "Alt F6", String.Empty, "109")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' From Alt F7 onward, the Alt function keys are Unknown-only. WANGPT and CONTRAVES
                ' get Alt F1 to Alt F6 only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltF7, "Alt F7", String.Empty, "110")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt F8 is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltF8, "Alt F8", String.Empty, "111")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt F9 is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltF9, "Alt F9", String.Empty, "112")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt F10 uses "113", the end of the run that starts at "104" with Alt F1.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltF10, "Alt F10", String.Empty, "113")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt F11 and Alt F12 use "139" and "140" and do not continue the sequence of Alt
                ' F1 to Alt F10.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltF11, "Alt F11", String.Empty, "139")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt F12 is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltF12, "Alt F12", String.Empty, "140")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt G is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltG, "Alt G", String.Empty, "34")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt H is on the three-type list.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltH, "Alt H", "Help Menu", "35")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt Home is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltHome, "Alt Home", String.Empty, "151")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltI, "Alt I", String.Empty, "23")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt Ins is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltIns, "Alt Ins", String.Empty, "162")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt J is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltJ, "Alt J", String.Empty, "36")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt K is on the three-type list.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltK, "Alt K", "Key Map", "37")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt L is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltL, "Alt L", String.Empty, "38")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt Left Arrow is Unknown-only, while Alt Down Arrow and Alt Up Arrow also go to
                ' WANGPT and CONTRAVES.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltLeftArrow, "Alt Left Arrow", String.Empty, "155")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt M is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltM, "Alt M", String.Empty, "50")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt Minus is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltMinus, "Alt Minus", String.Empty, "130")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt Minus Grey is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltMinusGrey, "Alt Minus Grey", String.Empty, "74")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt N is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltN, "Alt N", String.Empty, "49")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt O is on the three-type list.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltO, "Alt O", "Options Menu", "24")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt Open Bracket is Unknown-only but still carries a description.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltOpenBracket, "Alt Open Bracket", "Scorll Up", "26")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt P is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltP, "Alt P", String.Empty, "25")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt Period is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltPeriod, "Alt Period", String.Empty, "52")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt Page down is added for Unknown only. Its name keeps the lowercase "down" as
                ' written, and that is the string GetTandemCtrlKeyNameFromEnum returns.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltPagedown, "Alt Page down", String.Empty, "161")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt Page Up is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltPageUp, "Alt Page Up", String.Empty, "153")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt Plus is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltPlus, "Alt Plus", String.Empty, "78")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt Q is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltQ, "Alt Q", String.Empty, "16")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt Quote is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltQuote, "Alt Quote", String.Empty, "40")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt R is on the three-type list. It shares its description with Alt Equal.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltR, "Alt R", "Reset Menu", "19")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt Right Arrow is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltRightArrow, "Alt Right Arrow", String.Empty, "157")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt S is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltS, "Alt S", String.Empty, "31")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt Scroll lock is on the three-type list.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltScrollock, "Alt Scroll lock", "Toggel Scroll lock", "180")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt SemiColon is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltSemiColon, "Alt SemiColon", String.Empty, "39")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt Slash is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltSlash, "Alt Slash", String.Empty, "53")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt Slash Keypad is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltSlashKeypad, "Alt Slash Keypad", String.Empty, "164")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt Star is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltStar, "Alt Star", String.Empty, "55")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt Shift 1 and Alt Shift 2 are Unknown-only, unlike the Alt Shift function keys
                ' that follow.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltShift1, "Alt Shift 1", String.Empty, "167")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt Shift 2 is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltShift2, "Alt Shift 2", String.Empty, "168")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt Shift F1 to Alt Shift F6 use "171" to "176", all on the three-type list.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltShiftF1, "Alt Shift F1", String.Empty, "171")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt Shift F2 uses "172".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltShiftF2, "Alt Shift F2", String.Empty, "172")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt Shift F3 uses "173".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltShiftF3, "Alt Shift F3", String.Empty, "173")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt Shift F4 uses "174".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltShiftF4, "Alt Shift F4", String.Empty, "174")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt Shift F5 uses "175".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltShiftF5, "Alt Shift F5", String.Empty, "175")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt Shift F6 uses "176", the last Alt Shift function key.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltShiftF6, "Alt Shift F6", String.Empty, "176")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt T is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltT, "Alt T", String.Empty, "20")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt Tab is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltTab, "Alt Tab", String.Empty, "165")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt U is on the three-type list.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltU, "Alt U", "Scorll Up", "22")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt Up Arrow is on the three-type list.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltUpArrow, "Alt Up Arrow", "Scorll Down", "152")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt V is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltV, "Alt V", String.Empty, "47")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt W is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltW, "Alt W", String.Empty, "17")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt X is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltX, "Alt X", String.Empty, "45")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Alt Y is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltY, "Alt Y", String.Empty, "21")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Alt Z is on the three-type list but, unlike most of its neighbours there, passes
                ' String.Empty as its description.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeAltZ, "Alt Z", String.Empty, "44")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Copy and Paste use the consecutive mnemonics "215" and "216", both on the
                ' three-type list.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCopy, "Copy", "Copy highlighted text to the clip board", "215")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' The enum member is spelled genmTandemHllapiCtrlKeyTypeCrtlDelete, so a caller
                ' must use that exact member to find the entry named "Ctrl Delete".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCrtlDelete, "Ctrl Delete", "Delete Line", "147")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Ctrl Down Arrow is on the three-type list.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCtrlDownArrow, "Ctrl Down Arrow", "Scroll down", "145")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Ctrl End and Shift Ctrl End are separate entries with different mnemonics. Both
                ' are on the three-type list.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCtrlEnd, "Ctrl End", "Close Emulator", "117")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Ctrl Enter is one of four Enter-style Tandem entries, together with Enter, Enter
                ' Keypad and Shift Enter, each with its own Tandem type.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCtrlEnter, "Ctrl Enter", "Move cursor to the next row, if there is text the cursor will be placed at the next available position.", "177")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Ctrl F1 to Ctrl F6 use "94" to "99", the same strings as the Tandem F11 to F16
                ' entries. Within one set, a mnemonic does not identify a single key.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCtrlF1, "Ctrl F1", String.Empty, "94")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Ctrl F2 uses "95".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCtrlF2, "Ctrl F2", String.Empty, "95")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Ctrl F3 uses "96".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCtrlF3, "Ctrl F3", String.Empty, "96")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Ctrl F4 uses "97".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCtrlF4, "Ctrl F4", String.Empty, "97")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Ctrl F5 uses "98".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCtrlF5, "Ctrl F5", String.Empty, "98")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Ctrl F6 uses "99", the last Ctrl function key on the three-type list.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCtrlF6, "Ctrl F6", String.Empty, "99")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Ctrl F7 to Ctrl F12 are Unknown-only, matching the split used for the Alt
                ' function keys.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCtrlF7, "Ctrl F7", String.Empty, "100")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Ctrl F8 is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCtrlF8, "Ctrl F8", String.Empty, "101")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Ctrl F9 is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCtrlF9, "Ctrl F9", String.Empty, "102")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Ctrl F10 uses "103", ending the run that starts at "94".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCtrlF10, "Ctrl F10", String.Empty, "103")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Ctrl F11 and Ctrl F12 use "137" and "138", outside the run of Ctrl F1 to Ctrl
                ' F10.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCtrlF11, "Ctrl F11", String.Empty, "137")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Ctrl F12 is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCtrlF12, "Ctrl F12", String.Empty, "138")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Ctrl Home is on the three-type list.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCtrlHome, "Ctrl Home", "Terminal Options window", "119")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Ctrl Ins is on the three-type list.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCtrlIns, "Ctrl Ins", "Insert Line", "146")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Ctrl Left Arrow is on the three-type list, with a description.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCtrlLeftArrow, "Ctrl Left Arrow", "Move cursor to the beginnig of the previous word", "115")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Ctrl Minus is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCtrlMinus, "Ctrl Minus", String.Empty, "142")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Ctrl Print Screen is added for Unknown only, while plain Print Screen also goes
                ' to WANGPT and CONTRAVES.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCtrlPrintScreen, "Ctrl Print Screen", String.Empty, "114")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Ctrl Page Down's description equals plain Page Down's. The two entries differ
                ' only in name, mnemonic and Tandem type.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCtrlPageDown, "Ctrl Page Down", "Page Down", "118")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Ctrl Page Up likewise shares its description with plain Page Up.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCtrlPageUp, "Ctrl Page Up", "Page Up", "132")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Ctrl Plus is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCtrlPlus, "Ctrl Plus", String.Empty, "144")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Ctrl Right Arrow is on the three-type list, with a description.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCtrlRightArrow, "Ctrl Right Arrow", "Move cursor to the beginng of the next word", "116")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Ctrl Scroll Lock is Unknown-only, while Alt Scroll lock is on the three-type
                ' list.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCtrlScrollLock, "Ctrl Scroll Lock", String.Empty, "179")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Ctrl Slash is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCtrlSlash, "Ctrl Slash", String.Empty, "149")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Ctrl Star is added for Unknown only.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCtrlStar, "Ctrl Star", String.Empty, "150")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Ctrl Tab is on the three-type list, with no description.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCtrlTab, "Ctrl Tab", String.Empty, "148")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Ctrl Up Arrow is on the three-type list.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeCtrlUpArrow, "Ctrl Up Arrow", "scroll Up", "141")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' The Tandem Delete key is added for Unknown only, so
                ' IsTandemCtrlKeyAllowed(genmTandemHllapiCtrlKeyTypeDelete) is False after setup
                ' for WANGPT or CONTRAVES.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeDelete, "Delete", String.Empty, "83")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Down Arrow is on the three-type list.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeDownArrow, "Down Arrow", "Move the cursor down one line.", "80")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' This Tandem End entry carries the same name and description as the main-set End,
                ' but it is found only through genmTandemHllapiCtrlKeyTypeEnd.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeEnd, "End", "Move the cursor one position beyond the last non-null, non-space character on that line and within that field.", "79")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' The Tandem mnemonics are numeric strings except this one, "ASCII13". A mnemonic
                ' from this set cannot be assumed to parse as a number.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeEnter, "Enter", "Tell the host program when a message is completed.", "ASCII13")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Enter Keypad shares its description with Enter, and its mnemonic "201" with Alt
                ' Enter Keypad.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeEnterKeypad, "Enter Keypad", "Tell the host program when a message is completed.", "201")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' The Tandem F1 to F10 use the consecutive strings "59" to "68".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeF1, "F1", String.Empty, "59")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' F2 uses "60".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeF2, "F2", String.Empty, "60")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' F3 uses "61".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeF3, "F3", String.Empty, "61")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' F4 uses "62".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeF4, "F4", String.Empty, "62")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' F5 uses "63".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeF5, "F5", String.Empty, "63")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' F6 uses "64".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeF6, "F6", String.Empty, "64")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' F7 uses "65".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeF7, "F7", String.Empty, "65")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' F8 uses "66".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeF8, "F8", String.Empty, "66")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' F9 uses "67".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeF9, "F9", String.Empty, "67")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' F10 uses "68", the end of the consecutive run.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeF10, "F10", String.Empty, "68")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' F11 to F16 use "94" to "99", the same strings as Ctrl F1 to Ctrl F6.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeF11, "F11", String.Empty, "94")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' F12 uses "95".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeF12, "F12", String.Empty, "95")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' F13 uses "96".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeF13, "F13", String.Empty, "96")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' F14 uses "97".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeF14, "F14", String.Empty, "97")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' F15 uses "98".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeF15, "F15", String.Empty, "98")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' F16 uses "99". The Tandem set has no F17 to F24, unlike the main set.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeF16, "F16", String.Empty, "99")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Home shares its name and description with the main-set Home.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeHome, "Home", "Move the cursor to the first input character location on the screen or to the first position on line 1.", "71")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown
                ' Ins is Unknown-only, while Ctrl Ins, with the same description, is also given to
                ' WANGPT and CONTRAVES.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeIns, "Ins", "Insert Line", "82")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Left Arrow is on the three-type list.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeLeftArrow, "Left Arrow", "Move the cursor left one position.", "75")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Paste is on the three-type list, with no description.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypePaste, "Paste", String.Empty, "216")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Pause is on the three-type list.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypePause, "Pause", String.Empty, "202")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Page Down is on the three-type list.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypePageDown, "Page Down", "Page Down", "81")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Page Up is on the three-type list.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypePageUp, "Page Up", "Page Up", "73")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Print Screen is on the three-type list.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypePrintScreen, "Print Screen", String.Empty, "189")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' This entry is named "Cursor Right" although its enum member is RightArrow. Name
                ' lookups by that member return "Cursor Right".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeRightArrow, "Cursor Right", "Move cursor one position to the right", "77")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Shift Tab is on the three-type list, with a description.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeShiftTab, "Shift Tab", "Move cursor to the first position of the row it is currently in", "15")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Shift F1 to Shift F10 use the consecutive strings "84" to "93".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeShiftF1, "Shift F1", String.Empty, "84")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Shift F2 uses "85".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeShiftF2, "Shift F2", String.Empty, "85")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Shift F3 uses "86".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeShiftF3, "Shift F3", String.Empty, "86")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Shift F4 uses "87".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeShiftF4, "Shift F4", String.Empty, "87")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Shift F5 uses "88".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeShiftF5, "Shift F5", String.Empty, "88")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Shift F6 uses "89".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeShiftF6, "Shift F6", String.Empty, "89")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Shift F7 uses "90".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeShiftF7, "Shift F7", String.Empty, "90")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Shift F8 uses "91".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeShiftF8, "Shift F8", String.Empty, "91")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Shift F9 uses "92".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeShiftF9, "Shift F9", String.Empty, "92")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Shift F10 uses "93", the end of the run that starts at "84".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeShiftF10, "Shift F10", String.Empty, "93")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Shift F11 to Shift F16 use "104" to "109", the same strings as Alt F1 to Alt F6.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeShiftF11, "Shift F11", String.Empty, "104")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Shift F12 uses "105".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeShiftF12, "Shift F12", String.Empty, "105")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Shift Enter is added between Shift F12 and Shift F13, so enumeration reaches it
                ' in that position.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeShiftEnter, "Shift Enter", "Enter", "178")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Shift F13 uses "106".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeShiftF13, "Shift F13", String.Empty, "106")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Shift F14 uses "107".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeShiftF14, "Shift F14", String.Empty, "107")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Shift F15 uses "108".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeShiftF15, "Shift F15", String.Empty, "108")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Shift F16 uses "109".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeShiftF16, "Shift F16", String.Empty, "109")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Shift Ctrl End is on the three-type list.
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeShiftCtrlEnd, "Shift Ctrl End", "Close the emulator", "200")
        End Select
        Select Case venmEmulatorType
            Case genmEmulatorType.genmEmulatorTypeUnknown, genmEmulatorType.genmEmulatorTypeWANGPT, genmEmulatorType.genmEmulatorTypeCONTRAVES
                ' Up Arrow's description is "Cursor Up", while its name is "Up Arrow".
                Call AddTandemHllapiCtrlKeyDef(genmTandemCtrlKeyType.genmTandemHllapiCtrlKeyTypeUpArrow, "Up Arrow", "Cursor Up", "72")
        End Select

        ' Errors after the last block are ignored on the way out.
        On Error Resume Next

        ' Ends normal flow before the handler label.
        Exit Sub

' This handler does not call PrintDebugMessage. It copies the error number and description into
' locals and resumes at the next statement, so a failure adding one key skips only that key and
' the remaining blocks still run.
vbErrorHandler:

        ' The error details are copied into locals that nothing reads, so nothing is passed to
        ' PrintDebugMessage here.
        Dim lngErrorNumber As Long = Err.Number
        Dim strErrorDescription As String = Err.Description

        ' Continues with the next block, so one failure skips only the statement that failed.
        Resume Next
    End Sub

    ''' <summary>
    ''' The description comes before the mnemonic in the parameter list, while the properties are
    ''' assigned mnemonic first. Both are Strings, so swapping the two arguments at a call site
    ''' compiles and silently stores the wrong values.
    ''' </summary>
    Private Sub AddHllapiCtrlKeyDef(ByVal venmHllapiCtrlKeyType As genmCtrlKeyType, ByVal strCtrlKeyName As String, ByVal strCtrlKeyDescription As String, ByVal strCtrlKeyMnemonic As String)
        ' Errors while creating, filling or adding the entry go to the handler at the end of this
        ' method.
        On Error GoTo vbErrorHandler

        ' A new object is created on every call, so each Add receives its own instance.
        Dim objHllapiCtrlKeyDef As New CHllapiCtrlKeyDef

        With objHllapiCtrlKeyDef
            ' Only the main key type is set here. TandemCtrlKeyType keeps the value the new object
            ' starts with.
            .CtrlKeyType = venmHllapiCtrlKeyType
            .CtrlKeyName = strCtrlKeyName
            ' Stored exactly as passed. For Space, it is the single character Chr(32).
            .CtrlKeyMnemonic = strCtrlKeyMnemonic
            ' Many calls pass String.Empty here, so an entry's description may be empty even
            ' though its name never is.
            .CtrlKeyDescription = strCtrlKeyDescription
        End With

        ' Errors raised by Add go to the handler below, so the setup method carries on with the
        ' next key.
        Add(objHllapiCtrlKeyDef)

        On Error Resume Next

        ' This clears only the local variable.
        If Not objHllapiCtrlKeyDef Is Nothing Then objHllapiCtrlKeyDef = Nothing

        ' Ends normal flow before the handler label.
        Exit Sub

' Logs and resumes, so a failed Add leaves the key out without raising anything to the setup
' method.
vbErrorHandler:

        ' Logs the failure with this helper's identity, not the identity of the setup method that
        ' called it.
        Call PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        ' Continues after the failing statement, so the setup method never sees the error.
        Resume Next
    End Sub

    ''' <summary>
    ''' Only TandemCtrlKeyType is assigned here; CtrlKeyType is left as the new object has it. The
    ''' CtrlKeyType searches (GetCtrlKeyDefFromEnum, IsCtrlKeyAllowed and the type indexer)
    ''' therefore match nothing set by this method.
    ''' </summary>
    Private Sub AddTandemHllapiCtrlKeyDef(ByVal venmTandemHllapiCtrlKeyType As genmTandemCtrlKeyType, ByVal strCtrlKeyName As String, ByVal strCtrlKeyDescription As String, ByVal strCtrlKeyMnemonic As String)
        ' Errors while creating, filling or adding the Tandem entry go to the handler below.
        On Error GoTo vbErrorHandler

        ' A new object is created on every call, so each Tandem entry is its own instance.
        Dim objHllapiCtrlKeyDef As New CHllapiCtrlKeyDef

        With objHllapiCtrlKeyDef
            ' Only the Tandem key type is set.
            .TandemCtrlKeyType = venmTandemHllapiCtrlKeyType
            .CtrlKeyName = strCtrlKeyName
            ' Stored exactly as passed. Almost every Tandem mnemonic is a numeric string.
            .CtrlKeyMnemonic = strCtrlKeyMnemonic
            ' Descriptions can be String.Empty. Callers reading CtrlKeyDescription should allow
            ' for that.
            .CtrlKeyDescription = strCtrlKeyDescription
        End With

        ' Errors raised by Add go to the handler below, which resumes without logging.
        Add(objHllapiCtrlKeyDef)

        On Error Resume Next

        ' This clears only the local variable.
        If Not objHllapiCtrlKeyDef Is Nothing Then objHllapiCtrlKeyDef = Nothing

        ' Ends normal flow before the handler label.
        Exit Sub

' The error number and description go only into locals before resuming. A failed Add leaves the
' entry out of the collection and the caller gets no signal of it.
vbErrorHandler:

        ' Copied into locals that are not read afterwards, so nothing is logged for a failed
        ' Tandem Add.
        Dim lngErrorNumber As Long = Err.Number
        Dim strErrorDescription As String = Err.Description

        ' Resumes after the failing statement, so the setup method carries on with the next key.
        Resume Next
    End Sub
End Class
