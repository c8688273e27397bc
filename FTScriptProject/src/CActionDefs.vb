''' <summary>
''' Catalogue of every script action, one CActionDef per action, each stored under a key generated
''' from its display name. The constructor fills it. Lookups by type, name or key scan in insertion
''' order and stop at the first match. ComClass exposes the public members to COM clients.
''' </summary>
<ComClass()>
Public Class CActionDefs
    Inherits FTCollection.CGeneric_Collection


#Region "Bindings"
    ''' <summary>
    ''' Returns Nothing for a position that ItemExists rejects, instead of raising. ItemExists and
    ''' ItemByIndex in the base collection decide whether positions start at 0 or 1.
    ''' </summary>
    Public ReadOnly Property ActionDef(ByVal intPositionIndex As Integer) As CActionDef
        Get
            ' ItemExists runs before ItemByIndex, so ItemByIndex only sees positions that the base
            ' collection accepts. Without this check, a bad position would reach ItemByIndex
            ' directly, and whatever it does with such a position would pass to the caller. The
            ' result is set on both branches, so the single Return below covers both cases.
            Dim ActionDef_Renamed As CActionDef
            If ItemExists(intPositionIndex) Then
                ' CType raises if the stored item is not a CActionDef. AddActionDef only ever
                ' stores CActionDef objects.
                ActionDef_Renamed = CType(ItemByIndex(intPositionIndex), CActionDef)
            Else
                ' This branch runs for every position that ItemExists rejects. After Clear has
                ' emptied the collection, that means every position. Callers must test for Nothing
                ' before reading members such as ActionName.
                ActionDef_Renamed = Nothing
            End If
            Return ActionDef_Renamed
        End Get
    End Property

    ''' <summary>
    ''' strKey must be the generated ActionKey, not the display name;
    ''' RetrieveActionKeyFromActionName maps one to the other. Returns Nothing when the key is
    ''' absent. COM interfaces cannot overload, so through COM this property and the Integer one are
    ''' exported under distinct names.
    ''' </summary>
    Public ReadOnly Property ActionDef(ByVal strKey As String) As CActionDef
        Get
            Dim ActionDef_Renamed As CActionDef
            ' The key is looked up twice in each call: once by ItemExists and again by ItemByKey.
            ' Exists calls this property after its own ItemExists test, so one successful Exists
            ' call makes three lookups for the same key.
            If ItemExists(strKey) Then
                ActionDef_Renamed = CType(ItemByKey(strKey), CActionDef)
            Else
                ' This does no fallback search by display name. A string that is not a stored key,
                ' such as a display name whose form differs from its generated key, always ends
                ' here.
                ActionDef_Renamed = Nothing
            End If
            Return ActionDef_Renamed
        End Get
    End Property

    ''' <summary>
    ''' This forwards to MyBase.Count, so the value is the number of entries actually stored.
    ''' Entries that AddActionDef failed to add are not counted. Count can therefore be lower than
    ''' the number of AddActionDef calls in SetupActionDefinitions.
    ''' </summary>
    Public Overrides ReadOnly Property Count() As Integer
        Get
            Return MyBase.Count
        End Get
    End Property

    ''' <summary>
    ''' This is the default property, so objDefs(actType) runs this scan and returns Nothing when no
    ''' entry has that type. It has no error handler, so a failure while iterating reaches the
    ''' caller, unlike GetActionDefFromActionType. Each call walks several hundred entries from the
    ''' start.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal venmActionType As GalvoTra.genmAction) As CActionDef
        Get
            ' Nothing stays the answer when no entry matches. That includes an empty collection,
            ' where the loop body never runs.
            Dim objFoundActionDef As CActionDef = Nothing
            ' For Each casts every element to CActionDef, so an element of another type raises
            ' InvalidCastException here.
            For Each objActionDef As CActionDef In Me
                ' Enum values are compared as their underlying integers. Any value of the enum's
                ' type can be passed; one that no entry stores matches nothing and yields Nothing.
                If objActionDef.ActionType = venmActionType Then
                    objFoundActionDef = objActionDef
                    ' Exit For keeps the first match. When two entries share a type, the one added
                    ' earlier wins here and in every other type lookup below.
                    Exit For
                End If
            Next
            ' A caller that writes objDefs(actType).ActionName raises when the type is absent,
            ' because this returns Nothing. Test the result first.
            Return objFoundActionDef
        End Get
    End Property

#End Region

    ''' <summary>
    ''' AddActionDef uses this helper to turn each action name into its collection key.
    ''' </summary>
    Private mobjFTWin32 As FTWin32.CWin32Helper

    ''' <summary>
    ''' COM clients create the class through this public parameterless constructor.
    ''' </summary>
    Public Sub New()
        ' SetupActionDefinitions traps its own errors, so failed entries are skipped inside it. A
        ' failure before it runs, such as in creating mobjFTWin32, is swallowed by the Catch and
        ' leaves the catalogue empty.
        Try
            ' This must be created before SetupActionDefinitions, because every AddActionDef call
            ' uses it to generate the key.
            mobjFTWin32 = New FTWin32.CWin32Helper
            ' Nothing else in the class calls SetupActionDefinitions. After Clear, the catalogue
            ' stays empty for the life of this object, and a new CActionDefs must be created to
            ' get the entries back.
            Call SetupActionDefinitions()
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Any exception from the base Clear is swallowed. After a Clear, every lookup here returns
    ''' Nothing, False, 0 or "" until entries are added again.
    ''' </summary>
    Public Overrides Sub Clear()
        Try
            ' A failure here is not reported, so the caller cannot tell whether anything was
            ' removed. Count is the way to check.
            MyBase.Clear()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' True only when an entry is stored under strActionName as its collection key and that entry's
    ''' ActionName is not empty. The argument is matched against keys, so it finds an entry only
    ''' where it equals the key GenerateKey produced for it. RetrieveActionKeyFromActionName
    ''' compares against display names instead.
    ''' </summary>
    Public Function Exists(ByVal strActionName As String) As Boolean
        ' This holds the fetched entry only long enough to read ActionName. CleanUp sets it back
        ' to Nothing on the success path.
        Dim objActionDef As CActionDef = Nothing

        On Error GoTo ErrHandler

        ' This is set before any call that can raise, so an error reaching ErrHandler leaves the
        ' result False.
        Exists = False

        ' For example, Exists("Add Sheet") is True only if GenerateKey("Add Sheet") returned
        ' exactly "Add Sheet". Passing the result of RetrieveActionKeyFromActionName("Add Sheet")
        ' is the form that matches the stored key.
        If ItemExists(strActionName) Then
            ' If ItemByKey or the cast in ActionDef raises, control jumps to ErrHandler with
            ' Exists still False. A stored entry that cannot be read is therefore reported as
            ' absent.
            objActionDef = ActionDef(strActionName)
            ' An entry stored with an empty ActionName counts as absent.
            If objActionDef.ActionName <> "" Then
                Exists = True
            End If
        End If

' On success CleanUp falls through into ErrHandler and the function ends with whatever Exists
' holds.
CleanUp:
        ' From here on errors are ignored, so releasing objActionDef cannot send control back into
        ' ErrHandler.
        On Error Resume Next
        objActionDef = Nothing

ErrHandler:
    End Function


    ''' <summary>
    ''' This is the same search as the default Item property, with errors trapped. It returns the
    ''' first entry with this type, or Nothing when none matches or the scan fails before a match.
    ''' </summary>
    Public Function GetActionDefFromActionType(ByVal venmActionType As GalvoTra.genmAction) As CActionDef
        ' This routes an InvalidCastException from an element that is not a CActionDef, or any
        ' other failure during the scan, to ErrHandler. The function then ends with the result
        ' assigned so far.
        On Error GoTo ErrHandler

        Dim objActionDef As CActionDef = Nothing
        For Each objActionDef In Me
            With objActionDef
                If .ActionType = venmActionType Then
                    ' Assigning to the function name sets the return value without leaving the
                    ' function. Exit For skips the rest of the scan, and control falls through the
                    ' ErrHandler label to End Function.
                    GetActionDefFromActionType = objActionDef
                    Exit For
                End If
            End With
        Next objActionDef

' Control reaches this label by falling through on success as well as on error. Either way the
' result is whatever was assigned, which is Nothing by default.
ErrHandler:
        On Error Resume Next
    End Function

    ''' <summary>
    ''' Returns AllowClearInputInhibit of the first entry with this type, or False when the type is
    ''' absent. A False result therefore does not show whether the type exists. For example, Enter
    ''' Key gives True and Click gives False.
    ''' </summary>
    Public Function GetAllowClearInputInhibit(ByVal venmActionType As GalvoTra.genmAction) As Boolean
        ' The flag is kept in a local and copied to the result once, after the loop. Both the
        ' normal path and the Resume Next path from ErrHandler leave through that same assignment
        ' and Exit Function.
        Dim blnAllowClearInputInhibit As Boolean
        On Error GoTo ErrHandler

        Dim objActionDef As CActionDef = Nothing
        ' For a type that no entry stores, the loop visits every entry and False remains. For
        ' example, actSearchScreen stops at its entry and returns True, while actUnlockScreen
        ' stops at its entry and returns False.
        blnAllowClearInputInhibit = False
        For Each objActionDef In Me
            With objActionDef
                If .ActionType = venmActionType Then
                    ' This is the last of the sixteen AddActionDef arguments, the value at the far
                    ' right of each line in SetupActionDefinitions.
                    blnAllowClearInputInhibit = .AllowClearInputInhibit
                    Exit For
                End If
            End With
        Next objActionDef
        ' The error mode changes before returning, so nothing after the scan can jump back into
        ' ErrHandler.
        On Error Resume Next
        GetAllowClearInputInhibit = blnAllowClearInputInhibit
        Exit Function

' Resume Next returns to the statement after the one that failed, so the scan carries on. The
' function still returns through the assignment above, with False unless a match set it.
ErrHandler:
        Resume Next
    End Function


    ''' <summary>
    ''' Returns AllowErrorHandling of the first entry with this type, or False for an unknown type
    ''' or a failed scan. For example, Click gives True and Delay gives False.
    ''' </summary>
    Public Function GetAllowErrHandling(ByVal venmActionType As GalvoTra.genmAction) As Boolean
        ' This follows the same pattern as GetAllowClearInputInhibit, but the result is assigned
        ' before the switch to Resume Next, not after. The order does not change the value
        ' returned.
        Dim blnAllowErrHandling As Boolean
        On Error GoTo ErrHandler

        Dim objActionDef As CActionDef = Nothing
        blnAllowErrHandling = False
        For Each objActionDef In Me
            With objActionDef
                If .ActionType = venmActionType Then
                    ' AllowErrorHandling is the eighth AddActionDef argument, the one right after
                    ' the group string. For example, Email passes "Feedback", True and so returns
                    ' True here; Box passes "Feedback", False and returns False.
                    blnAllowErrHandling = .AllowErrorHandling
                    Exit For
                End If
            End With
        Next objActionDef
        GetAllowErrHandling = blnAllowErrHandling
        On Error Resume Next
        Exit Function

ErrHandler:
        ' Resume Next continues after the failing statement, so one bad entry does not end the
        ' search.
        Resume Next
    End Function


    ''' <summary>
    ''' Maps a display name such as "Add Sheet" to its generated key. The comparison uses =, so case
    ''' handling follows the Option Compare setting in effect. "" comes back both for no match and
    ''' for an error, and the caller cannot tell the two apart.
    ''' </summary>
    Public Function RetrieveActionKeyFromActionName(ByVal strActionName As String) As String
        ' Any display name from SetupActionDefinitions can be passed here, including a generated
        ' control-key name, as long as it is the full string with its " Key" suffix.
        On Error GoTo ErrHandler

        Dim strActionKey As String = ""
        Dim objActionDef As CActionDef = Nothing
        For Each objActionDef In Me
            With objActionDef
                ' ActionName holds AddActionDef's first argument unchanged. So "Mute & Unmute"
                ' must be passed with the ampersand and spacing exactly as written in the table.
                ' The key returned is the one GenerateKey made from that same string.
                If .ActionName = strActionName Then
                    strActionKey = .ActionKey
                    Exit For
                End If
            End With
        Next objActionDef
        ' This runs after Exit For or after a full scan. strActionKey still holds its initial
        ' value when nothing matched.
        RetrieveActionKeyFromActionName = strActionKey

CleanUp:
        On Error Resume Next
        ' Exit Function keeps the success path from falling into ErrHandler, which would overwrite
        ' a found key.
        Exit Function

' An error anywhere above lands here and yields "", even if a key was already found.
ErrHandler:
        RetrieveActionKeyFromActionName = ""
        ' GoTo CleanUp jumps back up, so both paths leave through the same Exit Function.
        GoTo CleanUp
    End Function


    ''' <summary>
    ''' Returns the key of the first entry with this type. With repeated types, it is the key of the
    ''' entry added earliest.
    ''' </summary>
    Public Function RetrieveActionKeyFromActionType(ByVal venmActionType As GalvoTra.genmAction) As String
        ' With RetrieveActionTypeFromActionKey, this gives a round trip. Taking the key of a
        ' type's first entry and looking that key up again returns the same type, as long as no
        ' earlier entry holds that key.
        On Error GoTo ErrHandler

        Dim strActionKey As String = ""
        Dim objActionDef As CActionDef = Nothing
        For Each objActionDef In Me
            With objActionDef
                If .ActionType = venmActionType Then
                    ' ActionKey came from GenerateKey applied to the same string now held in
                    ' ActionName, so this is the key under which Add stored the entry.
                    strActionKey = .ActionKey
                    Exit For
                End If
            End With
        Next objActionDef
        RetrieveActionKeyFromActionType = strActionKey

CleanUp:
        On Error Resume Next
        ' As in the name lookup, Exit Function stops a found key from being replaced when control
        ' would otherwise run into ErrHandler.
        Exit Function

' Any error gives "", whatever the loop had found.
ErrHandler:
        RetrieveActionKeyFromActionType = ""
        GoTo CleanUp
    End Function


    ''' <summary>
    ''' Returns the display name of the first entry with this type. With repeated types, the name
    ''' added earliest is returned.
    ''' </summary>
    Public Function RetrieveActionNameFromActionType(ByVal venmActionType As GalvoTra.genmAction) As String
        ' For control-key types, the name returned is the one that GetCtrlKeyNameFromEnum or
        ' GetTandemCtrlKeyNameFromEnum gave during setup, with " Key" appended. It is read from
        ' the stored entry and not computed again here.
        On Error GoTo ErrHandler

        Dim strActionName As String = ""
        Dim objActionDef As CActionDef = Nothing
        For Each objActionDef In Me
            With objActionDef
                If .ActionType = venmActionType Then
                    ' For example, actAddSheet returns "Add Sheet". actEnterKey stops at the plain
                    ' "Enter Key" line, which is added before the entry built from ctkEnter that
                    ' also passes actEnterKey.
                    strActionName = .ActionName
                    Exit For
                End If
            End With
        Next objActionDef
        RetrieveActionNameFromActionType = strActionName

CleanUp:
        On Error Resume Next
        Exit Function

' Any error gives "", whatever the loop had found.
ErrHandler:
        RetrieveActionNameFromActionType = ""
        GoTo CleanUp
    End Function


    ''' <summary>
    ''' Keys are compared with =, the same way they were produced by GenerateKey in AddActionDef. 0
    ''' stands for both no match and failure, and the two are not told apart.
    ''' </summary>
    Public Function RetrieveActionTypeFromActionKey(ByVal strActionKey As String) As GalvoTra.genmAction
        ' The argument is a collection key, but the lookup compares ActionKey on each entry in
        ' turn. It does not fetch through ItemByKey, so the cost grows with the catalogue's size.
        On Error GoTo ErrHandler

        Dim venmActionType As GalvoTra.genmAction = 0
        Dim objActionDef As CActionDef = Nothing
        For Each objActionDef In Me
            With objActionDef
                ' Keys are compared as whole strings with =, so a partial key or one with extra
                ' spaces matches nothing and leaves 0.
                If .ActionKey = strActionKey Then
                    venmActionType = .ActionType
                    Exit For
                End If
            End With
        Next objActionDef
        RetrieveActionTypeFromActionKey = venmActionType

CleanUp:
        On Error Resume Next
        Exit Function

ErrHandler:
        ' Any error resets the result to 0, discarding a type already found.
        RetrieveActionTypeFromActionKey = 0
        GoTo CleanUp
    End Function


    ''' <summary>
    ''' This sets its result to 0 first. ErrHandler does not reset it, so a match found before an
    ''' error is kept, unlike in the key lookups above.
    ''' </summary>
    Public Function RetrieveActionTypeFromActionName(ByVal strActionName As String) As GalvoTra.genmAction
        ' There is no CleanUp label or Exit Function here. Success and failure both end by falling
        ' through ErrHandler to End Function.
        On Error GoTo ErrHandler

        RetrieveActionTypeFromActionName = 0
        Dim objActionDef As CActionDef = Nothing
        For Each objActionDef In Me
            With objActionDef
                ' The name is compared with =, so case handling follows Option Compare. With
                ' repeated names, the first entry added wins.
                If .ActionName = strActionName Then
                    ' For example, "Log" matches the Log entry and returns actLog. "Log Off" is a
                    ' different whole string and matches only its own entry.
                    RetrieveActionTypeFromActionName = .ActionType
                    Exit For
                End If
            End With
        Next objActionDef

ErrHandler:
        On Error Resume Next
    End Function


    ''' <summary>
    ''' Returns 0 for an unknown type, but 0 is also the stored count for Else, End If, End Loop,
    ''' End Task, Log, Write Data, Clear Data, Clear Log and Collect Garbage. So 0 does not prove
    ''' the type is absent.
    ''' </summary>
    Public Function RetrieveDetailLineCountFromActionType(ByVal venmActionType As GalvoTra.genmAction) As Integer
        ' The count comes from the third AddActionDef argument. For example, actAddSheet gives 1
        ' because its line passes 1 in that position, and actCVSearch gives 3.
        On Error GoTo ErrHandler

        Dim intDetailLineCount As Integer = 0
        Dim objActionDef As CActionDef = Nothing
        For Each objActionDef In Me
            With objActionDef
                If .ActionType = venmActionType Then
                    ' DetailLineCount is read from the first entry with this type. For
                    ' actEnterKey, that is the plain Enter Key line, which passes 1.
                    intDetailLineCount = .DetailLineCount
                    Exit For
                End If
            End With
        Next objActionDef
        RetrieveDetailLineCountFromActionType = intDetailLineCount

CleanUp:
        On Error Resume Next
        Exit Function

ErrHandler:
        ' Any error gives 0, whatever the loop had found.
        RetrieveDetailLineCountFromActionType = 0
        GoTo CleanUp
    End Function



    '****************************************************************************************************
    ' Action definitions
    '****************************************************************************************************

    Private Sub AddActionDef(ByVal strActionName As String, _
                             ByVal venmActionType As GalvoTra.genmAction, _
                             ByVal intDetailLineCount As Integer, _
                             ByVal blnEditable As Boolean, ByVal blnEditableNote As Boolean, _
                             ByVal blnListable As Boolean, ByVal strActionGroup As String, _
                             ByVal blnAllowErrorHandling As Boolean, ByVal blnAllowInMouseSeq As Boolean, ByVal blnAllowOutsideMouseSeq As Boolean, _
                             ByVal blnAllowInMouseButton As Boolean, _
                             ByVal blnAllowInErrorTask As Boolean, _
                             ByVal blnAllowOutsideErrorTask As Boolean, _
                             ByVal strIconKeyOverride As String, _
                             ByVal blnIsHllapiCtrlKey As Boolean, _
                             ByVal blnAllowClearInputInhibit As Boolean)
        ' Builds one CActionDef from positional arguments and adds it under its generated key.
        ' Arguments run in this order: name, type, detail line count, Editable, EditableNote,
        ' Listable, group, AllowErrorHandling, AllowInMouseSeq, AllowOutsideMouseSeq,
        ' AllowInMouseButton, AllowInErrorTask, AllowOutsideErrorTask, icon override,
        ' IsHllapiCtrlKey, AllowClearInputInhibit. The assignments below follow a different order,
        ' so check calls against the signature, not the With block.
        Dim objActionDef As CActionDef = Nothing
        ' String.Empty is only a starting value. GenerateKey's result replaces it before it is
        ' used.
        Dim strActionKey As String = String.Empty

        ' If Add raises, the entry is not stored; Resume Next then runs on into CleanUp and the
        ' caller is not told. If an earlier assignment raises, that property keeps its default
        ' value and the entry is still added.
        On Error GoTo ErrHandler

        ' Each call builds a fresh CActionDef, so every entry in the catalogue is its own object.
        objActionDef = New CActionDef

        ' The key is derived from strActionName alone; ActionType plays no part in it.
        strActionKey = mobjFTWin32.GenerateKey(strActionName)

        With objActionDef
            ' An empty group is stored as "Other". Else, End If, End Loop and End Task pass "" and
            ' so land in "Other".
            If strActionGroup = "" Then
                .ActionGroup = "Other"
            Else
                .ActionGroup = strActionGroup
            End If
            ' ActionKey and ActionName both derive from strActionName: the key through
            ' GenerateKey, the name unchanged. Entries whose names differ can therefore share a
            ' key only if GenerateKey maps them to the same string.
            .ActionKey = strActionKey
            .ActionName = strActionName
            .ActionType = venmActionType
            .AllowClearInputInhibit = blnAllowClearInputInhibit
            .AllowErrorHandling = blnAllowErrorHandling
            .AllowInMouseSeq = blnAllowInMouseSeq
            .AllowOutsideMouseSeq = blnAllowOutsideMouseSeq
            .AllowInErrorTask = blnAllowInErrorTask
            .AllowInMouseButton = blnAllowInMouseButton
            .AllowOutsideErrorTask = blnAllowOutsideErrorTask
            ' DetailLineCount is stored exactly as passed, with no range check. The table passes
            ' 0, 1, 2, 3 or 5.
            .DetailLineCount = intDetailLineCount
            .Editable = blnEditable
            .EditableNote = blnEditableNote
            ' IconKeyOverride is stored as passed: "" for most entries, "BLANKKEY" for most key
            ' entries. Nothing in this class reads it back.
            .IconKeyOverride = strIconKeyOverride
            ' IsHllapiCtrlKey and AllowClearInputInhibit are the last two arguments and are both
            ' Boolean. The compiler does not catch a call that swaps them, so check their order
            ' against the signature.
            .IsHllapiCtrlKey = blnIsHllapiCtrlKey
            .Listable = blnListable
        End With

        ' ActionKey is both a stored property and the collection key, and it is what
        ' ActionDef(strKey), ItemExists and Exists look up.
        Add(objActionDef, objActionDef.ActionKey)

CleanUp:
        On Error Resume Next
        ' This runs on the success path and also after an error, because ErrHandler's Resume Next
        ' leads back down to CleanUp.
        objActionDef = Nothing
        Exit Sub

' Resume Next continues with the statement after the failing one, so an error in one property does
' not stop the entry from being added.
ErrHandler:
        Resume Next
    End Sub

    ''' <summary>
    ''' This one method references the action, control-key, Tandem key and emulator enums plus
    ''' CHllapiCtrlKeyDefs, which is what trips CA1506.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Maintainability", "CA1506:AvoidExcessiveClassCoupling")> _
    Private Sub SetupActionDefinitions()
        ' The control-key name tables are local and last only for setup. CleanUp releases the
        ' variable after every name has been stored in an entry's ActionName.
        Dim objHllapiCtrlKeyDefs As LansaVik.CHllapiCtrlKeyDefs
        ' Each error resumes at the next statement. An AddActionDef call whose name expression
        ' raises, such as a failing GetCtrlKeyNameFromEnum, is skipped as a whole, so that action
        ' is missing with no report.
        On Error GoTo ErrHandler

        ' Entries run in rough alphabetical order, but order matters only for the type and name
        ' scans, where the earlier entry wins. Read this line as: 1 detail line; Editable and
        ' EditableNote True; Listable False; group "Excel Sheets"; AllowErrorHandling True;
        ' AllowInMouseSeq False; AllowOutsideMouseSeq True; AllowInMouseButton False;
        ' AllowInErrorTask and AllowOutsideErrorTask True; no icon override; IsHllapiCtrlKey
        ' False; AllowClearInputInhibit False.
        AddActionDef("Add Sheet", GalvoTra.genmAction.actAddSheet, 1, True, True, False, "Excel Sheets", True, False, True, False, True, True, "", False, False)
        ' Arrange Workbooks passes False for AllowErrorHandling. Close Workbook, Create Workbook,
        ' Open Workbook and Save Workbook share its group string and pass True.
        ' GetAllowErrHandling(actArrangeWorkbooks) therefore returns False even though the type
        ' exists.
        AddActionDef("Arrange Workbooks", GalvoTra.genmAction.actArrangeWorkbooks, 1, True, True, False, "Excel Workbooks", False, False, True, False, True, True, "", False, False)
        ' Among the plain-named entries, AllowClearInputInhibit is True only for Ascii Gold Key,
        ' Copy Data, Enter Key, Mnemonic Key, Move Cursor, Search Screen, Send Data, Wait for
        ' Cursor and Wait for Text.
        AddActionDef("Ascii Gold Key", GalvoTra.genmAction.actAsciiGoldKey, 1, True, True, False, "Keys (Advanced)", True, False, True, False, True, True, "", False, True)
        ' Every "Images" entry passes the same flags and differs only in name and type: 1 detail
        ' line, Editable, EditableNote and Listable True, AllowErrorHandling True, AllowInMouseSeq
        ' False, AllowOutsideMouseSeq True, AllowInMouseButton False, both error-task flags True.
        AddActionDef("Border Image", GalvoTra.genmAction.actBorderImage, 1, True, True, True, "Images", True, False, True, False, True, True, "", False, False)
        ' Box passes False for AllowErrorHandling. So do Display Message, Mute & Unmute, Note and
        ' Play Sound in the same group, while Email, Speak and Text Message pass True.
        AddActionDef("Box", GalvoTra.genmAction.actBox, 1, True, True, True, "Feedback", False, False, True, False, True, True, "", False, False)
        ' Capture Image is filed under "Graphics" with Pixel Exists and Screenshot, not under
        ' "Images". It is not Listable, while every "Images" entry is.
        AddActionDef("Capture Image", GalvoTra.genmAction.actCaptureImage, 1, True, True, False, "Graphics", True, False, True, False, True, True, "", False, False)
        ' After "Data", read the flags as: AllowErrorHandling True, AllowInMouseSeq True,
        ' AllowOutsideMouseSeq True, AllowInMouseButton False, AllowInErrorTask True,
        ' AllowOutsideErrorTask True. Formula passes the same values in the same order.
        AddActionDef("Calculation", GalvoTra.genmAction.actCalculation, 1, True, True, True, "Data", True, True, True, False, True, True, "", False, False)
        ' Change Speed passes True for AllowInMouseSeq, the ninth argument, and False for
        ' AllowErrorHandling, the eighth.
        AddActionDef("Change Speed", GalvoTra.genmAction.actChangeSpeed, 1, True, True, True, "Flow", False, True, True, False, True, True, "", False, False)
        ' Clear All Variables passes False for Listable, the sixth argument, while Clear Variable
        ' passes True. Apart from that, the two lines carry the same flags.
        AddActionDef("Clear All Variables", GalvoTra.genmAction.actClearAllVariables, 1, True, True, False, "Data", False, True, True, False, True, True, "", False, False)
        AddActionDef("Clear Cell", GalvoTra.genmAction.actClearCell, 1, True, True, False, "Excel Cells", True, False, True, False, True, True, "", False, False)
        ' Clear Clipboard and Set Clipboard pass identical flags. Both are Listable "Data" entries
        ' with AllowErrorHandling False.
        AddActionDef("Clear Clipboard", GalvoTra.genmAction.actClearClipboard, 1, True, True, True, "Data", False, False, True, False, True, True, "", False, False)
        AddActionDef("Clear Column", GalvoTra.genmAction.actClearColumn, 1, True, True, False, "Excel Columns", True, False, True, False, True, True, "", False, False)
        ' Clear Data File and Write Data File pass identical flags. Clear Data and Write Data are
        ' separate entries with 0 detail lines.
        AddActionDef("Clear Data File", GalvoTra.genmAction.actClearDataFile, 1, True, True, True, "Data", False, False, True, False, True, True, "", False, False)
        ' Clear Data has 0 detail lines and is neither Editable nor note-editable nor Listable.
        ' Clear Log, Log and Write Data have the same shape.
        AddActionDef("Clear Data", GalvoTra.genmAction.actClearData, 0, False, False, False, "Data", False, False, True, False, True, True, "", False, False)
        ' AllowInErrorTask is False here. It is also False for Set Error Task, Run Task, Go To
        ' Start, Go To Task, Skip To End, Exit Sequence, Mouse Button, Mouse Down, Mouse Sequence
        ' and Mouse Up.
        AddActionDef("Clear Error Task", GalvoTra.genmAction.actClearErrorTask, 1, True, True, True, "Errors", False, False, True, False, False, True, "", False, False)
        ' Clear Field and Set Field pass identical flags, including AllowInMouseSeq True.
        AddActionDef("Clear Field", GalvoTra.genmAction.actClearField, 1, True, True, True, "Data", False, True, True, False, True, True, "", False, False)
        ' Clear Highlight passes False for AllowErrorHandling. Move Highlight and Start Highlight,
        ' in the same "Highlight" group, pass True.
        AddActionDef("Clear Highlight", GalvoTra.genmAction.actClearHighlight, 1, True, True, False, "Highlight", False, False, True, False, True, True, "", False, False)
        AddActionDef("Clear Log", GalvoTra.genmAction.actClearLog, 0, False, False, False, "Data", False, False, True, False, True, True, "", False, False)
        ' All four "Printing" entries pass identical flags: Clear Print Area, Print Workbook, Set
        ' Orientation and Set Print Area.
        AddActionDef("Clear Print Area", GalvoTra.genmAction.actClearPrintArea, 1, True, True, False, "Printing", True, False, True, False, True, True, "", False, False)
        AddActionDef("Clear Row", GalvoTra.genmAction.actClearRow, 1, True, True, False, "Excel Rows", True, False, True, False, True, True, "", False, False)
        AddActionDef("Clear Variable", GalvoTra.genmAction.actClearVariable, 1, True, True, True, "Data", False, True, True, False, True, True, "", False, False)
        ' Click, Double-Click, Right-Click, Super Click and Hover Mouse all have
        ' AllowErrorHandling and AllowInMouseSeq True.
        AddActionDef("Click", GalvoTra.genmAction.actClick, 1, True, True, False, "Mouse", True, True, True, False, True, True, "", False, False)
        ' Close App is Listable, but its AllowErrorHandling is False.
        AddActionDef("Close App", GalvoTra.genmAction.actCloseApp, 1, True, True, True, "Foxtrot", False, False, True, False, True, True, "", False, False)
        ' Close Data passes True for AllowErrorHandling, while Open Data passes False.
        ' GetAllowErrHandling gives different answers for the two.
        AddActionDef("Close Data", GalvoTra.genmAction.actCloseData, 1, True, True, True, "Data", True, False, True, False, True, True, "", False, False)
        ' Close Document, New Document, Open Document and Save Document pass identical flags in
        ' the "Document" group.
        AddActionDef("Close Document", GalvoTra.genmAction.actCloseDocument, 1, True, True, False, "Document", True, False, True, False, True, True, "", False, False)
        AddActionDef("Close FoxtrotOne", GalvoTra.genmAction.actCloseFoxtrotOne, 1, True, True, False, "Foxtrot", False, False, True, False, True, True, "", False, False)
        AddActionDef("Close Image", GalvoTra.genmAction.actCloseImage, 1, True, True, True, "Images", True, False, True, False, True, True, "", False, False)
        ' Close PDF, Open PDF, Print PDF and Save PDF pass identical flags and are not Listable.
        AddActionDef("Close PDF", GalvoTra.genmAction.actClosePdf, 1, True, True, False, "PDF Documents", True, False, True, False, True, True, "", False, False)
        AddActionDef("Close Window", GalvoTra.genmAction.actCloseWindow, 1, True, True, False, "Window", True, False, True, False, True, True, "", False, False)
        AddActionDef("Close Workbook", GalvoTra.genmAction.actCloseWorkbook, 1, True, True, False, "Excel Workbooks", True, False, True, False, True, True, "", False, False)
        ' Collect Garbage is the only entry with 0 detail lines that is still Editable.
        AddActionDef("Collect Garbage", GalvoTra.genmAction.actCollectGarbage, 0, True, True, True, "Diagnostics", False, False, True, False, True, True, "", False, False)
        ' Connect and Disconnect pass identical flags under the group string "Connection".
        AddActionDef("Connect", GalvoTra.genmAction.actConnect, 1, True, True, False, "Connection", True, False, True, False, True, True, "", False, False)
        ' Nine clipboard entries carry the same group string and identical flags: Copy, Insert
        ' Copied and Paste, each for Cell, Column and Row.
        AddActionDef("Copy Cell", GalvoTra.genmAction.actCopyCell, 1, True, True, False, "Excel Clipboard", True, False, True, False, True, True, "", False, False)
        AddActionDef("Copy Column", GalvoTra.genmAction.actCopyColumn, 1, True, True, False, "Excel Clipboard", True, False, True, False, True, True, "", False, False)
        ' Copy Data and Send Data pass identical flags, both ending in AllowClearInputInhibit
        ' True. Select Item and Sequence, also "Data" entries with AllowErrorHandling True, end in
        ' False.
        AddActionDef("Copy Data", GalvoTra.genmAction.actCopyData, 1, True, True, False, "Data", True, False, True, False, True, True, "", False, True)
        AddActionDef("Copy File", GalvoTra.genmAction.actCopyFile, 1, True, True, True, "Files & Folders", True, False, True, False, True, True, "", False, False)
        AddActionDef("Copy Folder", GalvoTra.genmAction.actCopyFolder, 1, True, True, True, "Files & Folders", True, False, True, False, True, True, "", False, False)
        AddActionDef("Copy Row", GalvoTra.genmAction.actCopyRow, 1, True, True, False, "Excel Clipboard", True, False, True, False, True, True, "", False, False)
        ' Copy Sheet and Move Sheet pass True for AllowInMouseSeq. The other entries in their
        ' sheet group pass False.
        AddActionDef("Copy Sheet", GalvoTra.genmAction.actCopySheet, 1, True, True, False, "Excel Sheets", True, True, True, False, True, True, "", False, False)
        AddActionDef("Create Folder", GalvoTra.genmAction.actCreateFolder, 1, True, True, True, "Files & Folders", True, False, True, False, True, True, "", False, False)
        AddActionDef("Create List", GalvoTra.genmAction.actCreateList, 1, True, True, True, "Lists", True, False, True, False, True, True, "", False, False)
        ' Create Variable passes True for AllowErrorHandling and Delete Variable passes False.
        ' Both pass False for AllowInMouseSeq, while Set Variable and Clear Variable pass True.
        AddActionDef("Create Variable", GalvoTra.genmAction.actCreateVariable, 1, True, True, True, "Data", True, False, True, False, True, True, "", False, False)
        AddActionDef("Create Workbook", GalvoTra.genmAction.actCreateWorkbook, 1, True, True, False, "Excel Workbooks", True, False, True, False, True, True, "", False, False)
        AddActionDef("Crop Image", GalvoTra.genmAction.actCropImage, 1, True, True, True, "Images", True, False, True, False, True, True, "", False, False)
        ' DDE Command and Run VBScript share the "Programming" group and identical flags, with
        ' AllowErrorHandling False.
        AddActionDef("DDE Command", GalvoTra.genmAction.actDdeCommand, 1, True, True, True, "Programming", False, False, True, False, True, True, "", False, False)
        ' Only four entries have AllowInMouseButton True: Delay, Diagnostic Line, Move Mouse and
        ' Note.
        AddActionDef("Delay", GalvoTra.genmAction.actDelay, 1, True, True, True, "Flow", False, True, True, True, True, True, "", False, False)
        ' Delete Background and Set Background pass identical flags.
        AddActionDef("Delete Background", GalvoTra.genmAction.actDeleteBackground, 1, True, True, False, "Background", True, False, True, False, True, True, "", False, False)
        AddActionDef("Delete Cell", GalvoTra.genmAction.actDeleteCell, 1, True, True, False, "Excel Cells", True, False, True, False, True, True, "", False, False)
        AddActionDef("Delete Column", GalvoTra.genmAction.actDeleteColumn, 1, True, True, False, "Excel Columns", True, False, True, False, True, True, "", False, False)
        ' Delete Connection and Set Connection pass identical flags under "Connections", with
        ' AllowErrorHandling False.
        AddActionDef("Delete Connection", GalvoTra.genmAction.actDeleteConnection, 1, True, True, False, "Connections", False, False, True, False, True, True, "", False, False)
        AddActionDef("Delete File", GalvoTra.genmAction.actDeleteFile, 1, True, True, True, "Files & Folders", True, False, True, False, True, True, "", False, False)
        AddActionDef("Delete Folder", GalvoTra.genmAction.actDeleteFolder, 1, True, True, True, "Files & Folders", True, False, True, False, True, True, "", False, False)
        ' Delete List passes False for AllowErrorHandling, while Create List and Sort List pass
        ' True.
        AddActionDef("Delete List", GalvoTra.genmAction.actDeleteList, 1, True, True, True, "Lists", False, False, True, False, True, True, "", False, False)
        AddActionDef("Delete Row", GalvoTra.genmAction.actDeleteRow, 1, True, True, False, "Excel Rows", True, False, True, False, True, True, "", False, False)
        AddActionDef("Delete Sheet", GalvoTra.genmAction.actDeleteSheet, 1, True, True, False, "Excel Sheets", True, False, True, False, True, True, "", False, False)
        AddActionDef("Delete Variable", GalvoTra.genmAction.actDeleteVariable, 1, True, True, True, "Data", False, False, True, False, True, True, "", False, False)
        ' Eight entries share the selection group string and identical flags: the three Deselect
        ' entries, Invert Selection, Move Selection and the three Select entries for Cell, Column
        ' and Row.
        AddActionDef("Deselect Column", GalvoTra.genmAction.actDeselectColumn, 1, True, True, False, "Excel Selection", True, False, True, False, True, True, "", False, False)
        AddActionDef("Deselect Cell", GalvoTra.genmAction.actDeselectCell, 1, True, True, False, "Excel Selection", True, False, True, False, True, True, "", False, False)
        AddActionDef("Deselect Row", GalvoTra.genmAction.actDeselectRow, 1, True, True, False, "Excel Selection", True, False, True, False, True, True, "", False, False)
        ' The four Detect entries pass identical flags: Listable True, AllowErrorHandling False.
        ' Get Target Info, in the same "Target" group, is not Listable and has AllowErrorHandling
        ' True.
        AddActionDef("Detect Browsers", GalvoTra.genmAction.actDetectBrowsers, 1, True, True, True, "Target", False, False, True, False, True, True, "", False, False)
        AddActionDef("Detect Emulators", GalvoTra.genmAction.actDetectEmulators, 1, True, True, True, "Target", False, False, True, False, True, True, "", False, False)
        AddActionDef("Detect Excel", GalvoTra.genmAction.actDetectExcel, 1, True, True, True, "Target", False, False, True, False, True, True, "", False, False)
        AddActionDef("Detect PDFs", GalvoTra.genmAction.actDetectPdfs, 1, True, True, True, "Target", False, False, True, False, True, True, "", False, False)
        ' Diagnostic Line shares the "Diagnostics" group with Collect Garbage. It has 1 detail
        ' line, while Collect Garbage has 0, and it allows both mouse sequences and mouse buttons.
        AddActionDef("Diagnostic Line", GalvoTra.genmAction.actDiagnosticLine, 1, True, True, True, "Diagnostics", False, True, True, True, True, True, "", False, False)
        AddActionDef("Disconnect", GalvoTra.genmAction.actDisconnect, 1, True, True, False, "Connection", True, False, True, False, True, True, "", False, False)
        ' Display Message is in "Feedback" and not Listable. Show Message is in "Display" and is
        ' Listable. These are two separate entries with separate types and keys.
        AddActionDef("Display Message", GalvoTra.genmAction.actDisplayMessage, 1, True, True, False, "Feedback", False, False, True, False, True, True, "", False, False)
        AddActionDef("Double-Click", GalvoTra.genmAction.actDoubleClick, 1, True, True, False, "Mouse", True, True, True, False, True, True, "", False, False)
        ' Download File and FTP Download File are separate entries with different names, so each
        ' has its own key.
        AddActionDef("Download File", GalvoTra.genmAction.actDownloadFile, 1, True, True, True, "Files & Folders", True, False, True, False, True, True, "", False, False)
        ' Else, End If and End Loop have Editable False but EditableNote True. End Task, further
        ' down, has both False.
        AddActionDef("Else", GalvoTra.genmAction.actElse, 0, False, True, False, "", False, True, True, False, True, True, "", False, False)
        AddActionDef("Email", GalvoTra.genmAction.actEmail, 1, True, True, True, "Feedback", True, False, True, False, True, True, "", False, False)
        ' Empty Recycle Bin, File Exists and Folder Exists are the "Files & Folders" entries with
        ' AllowErrorHandling False. Every other entry in that group passes True.
        AddActionDef("Empty Recycle Bin", GalvoTra.genmAction.actEmptyRecycleBin, 1, True, True, True, "Files & Folders", False, False, True, False, True, True, "", False, False)
        AddActionDef("End If", GalvoTra.genmAction.actEndIf, 0, False, True, False, "", False, True, True, False, True, True, "", False, False)
        AddActionDef("End Loop", GalvoTra.genmAction.actEndLoop, 0, False, True, False, "", False, True, True, False, True, True, "", False, False)
        AddActionDef("End Task", GalvoTra.genmAction.actEndTask, 0, False, False, False, "", False, True, True, False, True, True, "", False, False)
        ' Among the plain-named entries, only Enter Key passes True for IsHllapiCtrlKey.
        AddActionDef("Enter Key", GalvoTra.genmAction.actEnterKey, 1, True, True, False, "Keys", True, False, True, False, True, True, "", True, True)
        ' The eight "Loop" entries pass identical flags: Exit All Loops, Exit Loop, Go To Loop,
        ' Loop, Next Loop, Previous Loop, Repeat Loop and Restart Loop. End Loop passes "" and is
        ' stored under "Other".
        AddActionDef("Exit All Loops", GalvoTra.genmAction.actExitAllLoops, 1, True, True, True, "Loop", False, True, True, False, True, True, "", False, False)
        AddActionDef("Exit Loop", GalvoTra.genmAction.actExitLoop, 1, True, True, True, "Loop", False, True, True, False, True, True, "", False, False)
        ' Exit Sequence, Mouse Down and Mouse Up are the only entries with AllowOutsideMouseSeq
        ' False.
        AddActionDef("Exit Sequence", GalvoTra.genmAction.actExitSequence, 1, True, True, True, "Flow", False, True, False, False, False, True, "", False, False)
        ' Exit Task and Stop Task pass identical flags. Exit Task passes False for
        ' AllowInMouseSeq, while Exit Sequence passes True.
        AddActionDef("Exit Task", GalvoTra.genmAction.actExitTask, 1, True, True, True, "Flow", False, False, True, False, True, True, "", False, False)
        ' The five "Display" entries pass identical flags: File Prompt, Folder Prompt, Question,
        ' Show Message and Show Prompt.
        AddActionDef("File Prompt", GalvoTra.genmAction.actFilePrompt, 1, True, True, True, "Display", False, False, True, False, True, True, "", False, False)
        AddActionDef("File Exists", GalvoTra.genmAction.actFileExists, 1, True, True, True, "Files & Folders", False, False, True, False, True, True, "", False, False)
        AddActionDef("Flip Image", GalvoTra.genmAction.actFlipImage, 1, True, True, True, "Images", True, False, True, False, True, True, "", False, False)
        AddActionDef("Folder Prompt", GalvoTra.genmAction.actFolderPrompt, 1, True, True, True, "Display", False, False, True, False, True, True, "", False, False)
        AddActionDef("Folder Exists", GalvoTra.genmAction.actFolderExists, 1, True, True, True, "Files & Folders", False, False, True, False, True, True, "", False, False)
        AddActionDef("Fill Cells", GalvoTra.genmAction.actFillCells, 1, True, True, False, "Excel Cells", True, False, True, False, True, True, "", False, False)
        AddActionDef("Format Cell", GalvoTra.genmAction.actFormatCell, 1, True, True, False, "Excel Cells", True, False, True, False, True, True, "", False, False)
        AddActionDef("Format Column", GalvoTra.genmAction.actFormatColumn, 1, True, True, False, "Excel Columns", True, False, True, False, True, True, "", False, False)
        AddActionDef("Format Row", GalvoTra.genmAction.actFormatRow, 1, True, True, False, "Excel Rows", True, False, True, False, True, True, "", False, False)
        ' Formula's flags repeat Calculation's exactly. A change to one line does not affect the
        ' other.
        AddActionDef("Formula", GalvoTra.genmAction.actFormula, 1, True, True, True, "Data", True, True, True, False, True, True, "", False, False)
        ' The four "View" entries pass identical flags: Freeze Panes, Full Screen Mode, Unfreeze
        ' Panes and Zoom Workbook.
        AddActionDef("Freeze Panes", GalvoTra.genmAction.actFreezePanes, 1, True, True, False, "View", True, False, True, False, True, True, "", False, False)
        ' All eight FTP entries carry identical flags; only name and type differ.
        AddActionDef("FTP Create Folder", GalvoTra.genmAction.actFtpCreateFolder, 1, True, True, True, "FTP", True, False, True, False, True, True, "", False, False)
        AddActionDef("FTP Delete File", GalvoTra.genmAction.actFtpDeleteFile, 1, True, True, True, "FTP", True, False, True, False, True, True, "", False, False)
        AddActionDef("FTP Download File", GalvoTra.genmAction.actFtpDownloadFile, 1, True, True, True, "FTP", True, False, True, False, True, True, "", False, False)
        AddActionDef("FTP Go To Folder", GalvoTra.genmAction.actFtpGoToFolder, 1, True, True, True, "FTP", True, False, True, False, True, True, "", False, False)
        AddActionDef("FTP Log Off", GalvoTra.genmAction.actFtpLogOff, 1, True, True, True, "FTP", True, False, True, False, True, True, "", False, False)
        AddActionDef("FTP Log On", GalvoTra.genmAction.actFtpLogOn, 1, True, True, True, "FTP", True, False, True, False, True, True, "", False, False)
        AddActionDef("FTP Rename File", GalvoTra.genmAction.actFtpRenameFile, 1, True, True, True, "FTP", True, False, True, False, True, True, "", False, False)
        AddActionDef("FTP Upload File", GalvoTra.genmAction.actFtpUploadFile, 1, True, True, True, "FTP", True, False, True, False, True, True, "", False, False)
        AddActionDef("Full Screen Mode", GalvoTra.genmAction.actFullScreenMode, 1, True, True, False, "View", True, False, True, False, True, True, "", False, False)
        AddActionDef("Get Target Info", GalvoTra.genmAction.actGetTargetInfo, 1, True, True, False, "Target", True, False, True, False, True, True, "", False, False)
        ' Go To Label and Label pass identical flags, including AllowInMouseSeq True.
        AddActionDef("Go To Label", GalvoTra.genmAction.actGoToLabel, 1, True, True, True, "Flow", False, True, True, False, True, True, "", False, False)
        AddActionDef("Go To Loop", GalvoTra.genmAction.actGoToLoop, 1, True, True, True, "Loop", False, True, True, False, True, True, "", False, False)
        AddActionDef("Go To Record", GalvoTra.genmAction.actGoToRecord, 1, True, True, True, "Data", False, False, True, False, True, True, "", False, False)
        ' Go To Start, Run Task and Skip To End pass identical flags, each with AllowInErrorTask
        ' False.
        AddActionDef("Go To Start", GalvoTra.genmAction.actGoToStart, 1, True, True, True, "Flow", False, False, True, False, False, True, "", False, False)
        ' Go To Task keeps 1 detail line but is not Editable, not note-editable and not Listable.
        AddActionDef("Go To Task", GalvoTra.genmAction.actGoToTask, 1, False, False, False, "Flow", False, False, True, False, False, True, "", False, False)
        AddActionDef("Grayscale Image", GalvoTra.genmAction.actGrayscaleImage, 1, True, True, True, "Images", True, False, True, False, True, True, "", False, False)
        ' Hide All Comments and Show All Comments pass identical flags.
        AddActionDef("Hide All Comments", GalvoTra.genmAction.actHideAllComments, 1, True, True, False, "Comments", True, False, True, False, True, True, "", False, False)
        AddActionDef("Hover Mouse", GalvoTra.genmAction.actHoverMouse, 1, True, True, False, "Mouse", True, True, True, False, True, True, "", False, False)
        ' If has 1 detail line and is Listable. Else and End If have 0 detail lines, are not
        ' Listable and are grouped under "Other".
        AddActionDef("If", GalvoTra.genmAction.actIf, 1, True, True, True, "Flow", False, True, True, False, True, True, "", False, False)
        AddActionDef("Insert Cell", GalvoTra.genmAction.actInsertCell, 1, True, True, False, "Excel Cells", True, False, True, False, True, True, "", False, False)
        AddActionDef("Insert Copied Cell", GalvoTra.genmAction.actInsertCopiedCell, 1, True, True, False, "Excel Clipboard", True, False, True, False, True, True, "", False, False)
        AddActionDef("Insert Column", GalvoTra.genmAction.actInsertColumn, 1, True, True, False, "Excel Columns", True, False, True, False, True, True, "", False, False)
        AddActionDef("Insert Copied Column", GalvoTra.genmAction.actInsertCopiedColumn, 1, True, True, False, "Excel Clipboard", True, False, True, False, True, True, "", False, False)
        AddActionDef("Insert Row", GalvoTra.genmAction.actInsertRow, 1, True, True, False, "Excel Rows", True, False, True, False, True, True, "", False, False)
        AddActionDef("Insert Copied Row", GalvoTra.genmAction.actInsertCopiedRow, 1, True, True, False, "Excel Clipboard", True, False, True, False, True, True, "", False, False)
        AddActionDef("Invert Selection", GalvoTra.genmAction.actInvertSelection, 1, True, True, False, "Excel Selection", True, False, True, False, True, True, "", False, False)
        AddActionDef("Join Images", GalvoTra.genmAction.actJoinImages, 1, True, True, True, "Images", True, False, True, False, True, True, "", False, False)
        ' Kill Process and Start Process pass identical flags under "Processes".
        AddActionDef("Kill Process", GalvoTra.genmAction.actKillProcess, 1, True, True, True, "Processes", True, False, True, False, True, True, "", False, False)
        AddActionDef("Label", GalvoTra.genmAction.actLabel, 1, True, True, True, "Flow", False, True, True, False, True, True, "", False, False)
        AddActionDef("Label Image", GalvoTra.genmAction.actLabelImage, 1, True, True, True, "Images", True, False, True, False, True, True, "", False, False)
        ' The three "Application" entries pass identical flags and are not Listable.
        AddActionDef("Launch Application", GalvoTra.genmAction.actLaunchApplication, 1, True, True, False, "Application", True, False, True, False, True, True, "", False, False)
        ' Lock is Listable and Lock Workstation is not. Both pass False for AllowErrorHandling, as
        ' do Log Off, Reboot and Shut Down. Unlock is the "Workstation" entry that passes True.
        AddActionDef("Lock", GalvoTra.genmAction.actLock, 1, True, True, True, "Workstation", False, False, True, False, True, True, "", False, False)
        AddActionDef("Lock Workstation", GalvoTra.genmAction.actLockWorkstation, 1, True, True, False, "Workstation", False, False, True, False, True, True, "", False, False)
        AddActionDef("Log", GalvoTra.genmAction.actLog, 0, False, False, False, "Data", False, False, True, False, True, True, "", False, False)
        AddActionDef("Log Off", GalvoTra.genmAction.actLogOff, 1, True, True, True, "Workstation", False, False, True, False, True, True, "", False, False)
        AddActionDef("Loop", GalvoTra.genmAction.actLoop, 1, True, True, True, "Loop", False, True, True, False, True, True, "", False, False)
        ' Mark Record and Unmark Record are Listable, while Unmark Records is not. All three pass
        ' True for AllowInMouseSeq.
        AddActionDef("Mark Record", GalvoTra.genmAction.actMarkRecord, 1, True, True, True, "Data", True, True, True, False, True, True, "", False, False)
        AddActionDef("Maximize Window", GalvoTra.genmAction.actMaximizeWindow, 1, True, True, False, "Window", True, False, True, False, True, True, "", False, False)
        AddActionDef("Menu Click", GalvoTra.genmAction.actMenuClick, 1, True, True, False, "Application", True, False, True, False, True, True, "", False, False)
        AddActionDef("Merge Cells", GalvoTra.genmAction.actMergeCells, 1, True, True, False, "Excel Cells", True, False, True, False, True, True, "", False, False)
        AddActionDef("Minimize Window", GalvoTra.genmAction.actMinimizeWindow, 1, True, True, False, "Window", True, False, True, False, True, True, "", False, False)
        AddActionDef("Mnemonic Key", GalvoTra.genmAction.actMnemonicKey, 1, True, True, False, "Keys (Advanced)", True, False, True, False, True, True, "", False, True)
        ' Mouse Button passes False for its own AllowInMouseButton and for AllowInErrorTask.
        AddActionDef("Mouse Button", GalvoTra.genmAction.actMouseButton, 1, True, True, False, "Mouse", False, True, True, False, False, True, "", False, False)
        ' Mouse Down and Mouse Up differ only in Editable: True here, False for Mouse Up.
        AddActionDef("Mouse Down", GalvoTra.genmAction.actMouseDown, 1, True, True, False, "Mouse", False, True, False, False, False, True, "", False, False)
        ' Mouse Sequence has AllowInMouseSeq False, while Mouse Button, Mouse Down and Mouse Up
        ' have it True.
        AddActionDef("Mouse Sequence", GalvoTra.genmAction.actMouseSequence, 1, True, True, False, "Mouse", True, False, True, False, False, True, "", False, False)
        ' Mouse Up is the only entry in the Mouse group with Editable False.
        AddActionDef("Mouse Up", GalvoTra.genmAction.actMouseUp, 1, False, True, False, "Mouse", False, True, False, False, False, True, "", False, False)
        ' Move Cursor is the "Cursor" group's entry. Its last argument is True, so
        ' GetAllowClearInputInhibit(actMoveCursor) returns True.
        AddActionDef("Move Cursor", GalvoTra.genmAction.actMoveCursor, 1, True, True, False, "Cursor", True, False, True, False, True, True, "", False, True)
        AddActionDef("Move File", GalvoTra.genmAction.actMoveFile, 1, True, True, True, "Files & Folders", True, False, True, False, True, True, "", False, False)
        AddActionDef("Move Folder", GalvoTra.genmAction.actMoveFolder, 1, True, True, True, "Files & Folders", True, False, True, False, True, True, "", False, False)
        AddActionDef("Move Highlight", GalvoTra.genmAction.actMoveHighlight, 1, True, True, False, "Highlight", True, False, True, False, True, True, "", False, False)
        ' Move Mouse passes True for all six flags from AllowErrorHandling to
        ' AllowOutsideErrorTask. Only IsHllapiCtrlKey and AllowClearInputInhibit are False.
        AddActionDef("Move Mouse", GalvoTra.genmAction.actMoveMouse, 1, True, True, False, "Mouse", True, True, True, True, True, True, "", False, False)
        AddActionDef("Move Selection", GalvoTra.genmAction.actMoveSelection, 1, True, True, False, "Excel Selection", True, False, True, False, True, True, "", False, False)
        AddActionDef("Move Sheet", GalvoTra.genmAction.actMoveSheet, 1, True, True, False, "Excel Sheets", True, True, True, False, True, True, "", False, False)
        AddActionDef("Move Window", GalvoTra.genmAction.actMoveWindow, 1, True, True, False, "Window", True, False, True, False, True, True, "", False, False)
        ' The ampersand is part of the name, so it reaches GenerateKey and shapes the key. Lookups
        ' by name must include it.
        AddActionDef("Mute & Unmute", GalvoTra.genmAction.actMuteUnmute, 1, True, True, True, "Feedback", False, True, True, False, True, True, "", False, False)
        ' Navigate Web and Zoom Browser pass identical flags under "Browser".
        AddActionDef("Navigate Web", GalvoTra.genmAction.actNavigateWeb, 1, True, True, False, "Browser", True, False, True, False, True, True, "", False, False)
        AddActionDef("New Document", GalvoTra.genmAction.actNewDocument, 1, True, True, False, "Document", True, False, True, False, True, True, "", False, False)
        AddActionDef("Next Loop", GalvoTra.genmAction.actNextLoop, 1, True, True, True, "Loop", False, True, True, False, True, True, "", False, False)
        ' Note is Editable and Listable but passes False for EditableNote.
        AddActionDef("Note", GalvoTra.genmAction.actNote, 1, True, False, True, "Feedback", False, True, True, True, True, True, "", False, False)
        AddActionDef("Open Data", GalvoTra.genmAction.actOpenData, 1, True, True, True, "Data", False, False, True, False, True, True, "", False, False)
        AddActionDef("Open Document", GalvoTra.genmAction.actOpenDocument, 1, True, True, False, "Document", True, False, True, False, True, True, "", False, False)
        AddActionDef("Open File", GalvoTra.genmAction.actOpenFile, 1, True, True, True, "Files & Folders", True, False, True, False, True, True, "", False, False)
        AddActionDef("Open Folder", GalvoTra.genmAction.actOpenFolder, 1, True, True, True, "Files & Folders", True, False, True, False, True, True, "", False, False)
        AddActionDef("Open Image", GalvoTra.genmAction.actOpenImage, 1, True, True, True, "Images", True, False, True, False, True, True, "", False, False)
        AddActionDef("Open PDF", GalvoTra.genmAction.actOpenPdf, 1, True, True, False, "PDF Documents", True, False, True, False, True, True, "", False, False)
        AddActionDef("Open Workbook", GalvoTra.genmAction.actOpenWorkbook, 1, True, True, False, "Excel Workbooks", True, False, True, False, True, True, "", False, False)
        AddActionDef("Pad Image", GalvoTra.genmAction.actPadImage, 1, True, True, True, "Images", True, False, True, False, True, True, "", False, False)
        AddActionDef("Paste Cell", GalvoTra.genmAction.actPasteCell, 1, True, True, False, "Excel Clipboard", True, False, True, False, True, True, "", False, False)
        AddActionDef("Paste Column", GalvoTra.genmAction.actPasteColumn, 1, True, True, False, "Excel Clipboard", True, False, True, False, True, True, "", False, False)
        AddActionDef("Paste Row", GalvoTra.genmAction.actPasteRow, 1, True, True, False, "Excel Clipboard", True, False, True, False, True, True, "", False, False)
        ' Pixel Exists passes True for AllowInMouseSeq. Capture Image and Screenshot, in the same
        ' "Graphics" group, pass False.
        AddActionDef("Pixel Exists", GalvoTra.genmAction.actPixelExists, 1, True, True, False, "Graphics", True, True, True, False, True, True, "", False, False)
        ' Play Sound passes False for AllowErrorHandling, while Speak passes True. Both allow
        ' mouse sequences.
        AddActionDef("Play Sound", GalvoTra.genmAction.actPlaySound, 1, True, True, True, "Feedback", False, True, True, False, True, True, "", False, False)
        AddActionDef("Previous Loop", GalvoTra.genmAction.actPreviousLoop, 1, True, True, True, "Loop", False, True, True, False, True, True, "", False, False)
        AddActionDef("Print PDF", GalvoTra.genmAction.actPrintPdf, 1, True, True, False, "PDF Documents", True, False, True, False, True, True, "", False, False)
        ' Print Report and Save Project pass True for AllowErrorHandling. Close App, Switch View
        ' and the other entry in their shared group pass False.
        AddActionDef("Print Report", GalvoTra.genmAction.actPrintReport, 1, True, True, True, "Foxtrot", True, False, True, False, True, True, "", False, False)
        AddActionDef("Print Workbook", GalvoTra.genmAction.actPrintWorkbook, 1, True, True, False, "Printing", True, False, True, False, True, True, "", False, False)
        AddActionDef("Protect Sheet", GalvoTra.genmAction.actProtectSheet, 1, True, True, False, "Excel Sheets", True, False, True, False, True, True, "", False, False)
        AddActionDef("Question", GalvoTra.genmAction.actQuestion, 1, True, True, True, "Display", False, False, True, False, True, True, "", False, False)
        AddActionDef("Reboot", GalvoTra.genmAction.actReboot, 1, True, True, True, "Workstation", False, False, True, False, True, True, "", False, False)
        AddActionDef("Rename File", GalvoTra.genmAction.actRenameFile, 1, True, True, True, "Files & Folders", True, False, True, False, True, True, "", False, False)
        AddActionDef("Rename Folder", GalvoTra.genmAction.actRenameFolder, 1, True, True, True, "Files & Folders", True, False, True, False, True, True, "", False, False)
        AddActionDef("Rename Sheet", GalvoTra.genmAction.actRenameSheet, 1, True, True, False, "Excel Sheets", True, False, True, False, True, True, "", False, False)
        AddActionDef("Repeat Loop", GalvoTra.genmAction.actRepeatLoop, 1, True, True, True, "Loop", False, True, True, False, True, True, "", False, False)
        AddActionDef("Resize Image", GalvoTra.genmAction.actResizeImage, 1, True, True, True, "Images", True, False, True, False, True, True, "", False, False)
        AddActionDef("Resize Window", GalvoTra.genmAction.actResizeWindow, 1, True, True, False, "Window", True, False, True, False, True, True, "", False, False)
        AddActionDef("Restart Loop", GalvoTra.genmAction.actRestartLoop, 1, True, True, True, "Loop", False, True, True, False, True, True, "", False, False)
        AddActionDef("Restore Window", GalvoTra.genmAction.actRestoreWindow, 1, True, True, False, "Window", True, False, True, False, True, True, "", False, False)
        ' Resume Script is the only entry with AllowOutsideErrorTask False, and its
        ' AllowInErrorTask is True.
        AddActionDef("Resume Script", GalvoTra.genmAction.actResumeScript, 1, True, True, True, "Errors", False, False, True, False, True, False, "", False, False)
        AddActionDef("Right-Click", GalvoTra.genmAction.actRightClick, 1, True, True, False, "Mouse", True, True, True, False, True, True, "", False, False)
        AddActionDef("Rotate Image", GalvoTra.genmAction.actRotateImage, 1, True, True, True, "Images", True, False, True, False, True, True, "", False, False)
        AddActionDef("Run Excel Macro", GalvoTra.genmAction.actRunExcelMacro, 1, True, True, False, "Excel Macros", True, False, True, False, True, True, "", False, False)
        AddActionDef("Run VBScript", GalvoTra.genmAction.actRunVBScript, 1, True, True, True, "Programming", False, False, True, False, True, True, "", False, False)
        AddActionDef("Run Task", GalvoTra.genmAction.actRunTask, 1, True, True, True, "Flow", False, False, True, False, False, True, "", False, False)
        AddActionDef("Save Document", GalvoTra.genmAction.actSaveDocument, 1, True, True, False, "Document", True, False, True, False, True, True, "", False, False)
        AddActionDef("Save Image", GalvoTra.genmAction.actSaveImage, 1, True, True, True, "Images", True, False, True, False, True, True, "", False, False)
        AddActionDef("Save PDF", GalvoTra.genmAction.actSavePdf, 1, True, True, False, "PDF Documents", True, False, True, False, True, True, "", False, False)
        AddActionDef("Save Project", GalvoTra.genmAction.actSaveProject, 1, True, True, True, "Foxtrot", True, False, True, False, True, True, "", False, False)
        AddActionDef("Save Workbook", GalvoTra.genmAction.actSaveWorkbook, 1, True, True, False, "Excel Workbooks", True, False, True, False, True, True, "", False, False)
        AddActionDef("Screenshot", GalvoTra.genmAction.actScreenshot, 1, True, True, False, "Graphics", True, False, True, False, True, True, "", False, False)
        ' Search is a "Data" entry with 1 detail line. VW Search and CV Search are separate
        ' entries with their own names, keys and 3 detail lines each.
        AddActionDef("Search", GalvoTra.genmAction.actSearch, 1, True, True, False, "Data", False, False, True, False, True, True, "", False, False)
        ' Search Cells passes False for AllowErrorHandling. Every other entry under its group
        ' string passes True.
        AddActionDef("Search Cells", GalvoTra.genmAction.actSearchCells, 1, True, True, False, "Excel Cells", False, False, True, False, True, True, "", False, False)
        ' Search Screen passes False for AllowErrorHandling and True for AllowClearInputInhibit.
        ' Unlock Screen, the other "Screen" entry, passes the reverse.
        AddActionDef("Search Screen", GalvoTra.genmAction.actSearchScreen, 1, True, True, False, "Screen", False, False, True, False, True, True, "", False, True)
        AddActionDef("Select All Cells", GalvoTra.genmAction.actSelectAllCells, 1, True, True, False, "Excel Cells", True, False, True, False, True, True, "", False, False)
        AddActionDef("Select Cell", GalvoTra.genmAction.actSelectCell, 1, True, True, False, "Excel Selection", True, False, True, False, True, True, "", False, False)
        AddActionDef("Select Column", GalvoTra.genmAction.actSelectColumn, 1, True, True, False, "Excel Selection", True, False, True, False, True, True, "", False, False)
        AddActionDef("Select Row", GalvoTra.genmAction.actSelectRow, 1, True, True, False, "Excel Selection", True, False, True, False, True, True, "", False, False)
        AddActionDef("Select Item", GalvoTra.genmAction.actSelectItem, 1, True, True, False, "Data", True, False, True, False, True, True, "", False, False)
        AddActionDef("Select Sheet", GalvoTra.genmAction.actSelectSheet, 1, True, True, False, "Excel Sheets", True, False, True, False, True, True, "", False, False)
        AddActionDef("Send Data", GalvoTra.genmAction.actSendData, 1, True, True, False, "Data", True, False, True, False, True, True, "", False, True)
        AddActionDef("Sequence", GalvoTra.genmAction.actSequence, 1, True, True, False, "Data", True, False, True, False, True, True, "", False, False)
        AddActionDef("Set Background", GalvoTra.genmAction.actSetBackground, 1, True, True, False, "Background", True, False, True, False, True, True, "", False, False)
        AddActionDef("Set Clipboard", GalvoTra.genmAction.actSetClipboard, 1, True, True, True, "Data", False, False, True, False, True, True, "", False, False)
        AddActionDef("Set Column Width", GalvoTra.genmAction.actSetColumnWidth, 1, True, True, False, "Excel Columns", True, False, True, False, True, True, "", False, False)
        AddActionDef("Set Connection", GalvoTra.genmAction.actSetConnection, 1, True, True, False, "Connections", False, False, True, False, True, True, "", False, False)
        ' Set Error Task and Clear Error Task pass identical flags under "Errors". Resume Script
        ' differs in both error-task flags.
        AddActionDef("Set Error Task", GalvoTra.genmAction.actSetErrorTask, 1, True, True, True, "Errors", False, False, True, False, False, True, "", False, False)
        AddActionDef("Set Field", GalvoTra.genmAction.actSetField, 1, True, True, True, "Data", False, True, True, False, True, True, "", False, False)
        AddActionDef("Set Orientation", GalvoTra.genmAction.actSetOrientation, 1, True, True, False, "Printing", True, False, True, False, True, True, "", False, False)
        AddActionDef("Set Print Area", GalvoTra.genmAction.actSetPrintArea, 1, True, True, False, "Printing", True, False, True, False, True, True, "", False, False)
        AddActionDef("Set Row Height", GalvoTra.genmAction.actSetRowHeight, 1, True, True, False, "Excel Rows", True, False, True, False, True, True, "", False, False)
        AddActionDef("Set Variable", GalvoTra.genmAction.actSetVariable, 1, True, True, True, "Data", False, True, True, False, True, True, "", False, False)
        AddActionDef("Show All Comments", GalvoTra.genmAction.actShowAllComments, 1, True, True, False, "Comments", True, False, True, False, True, True, "", False, False)
        AddActionDef("Show Message", GalvoTra.genmAction.actShowMessage, 1, True, True, True, "Display", False, False, True, False, True, True, "", False, False)
        AddActionDef("Show Prompt", GalvoTra.genmAction.actShowPrompt, 1, True, True, True, "Display", False, False, True, False, True, True, "", False, False)
        AddActionDef("Show Window", GalvoTra.genmAction.actShowWindow, 1, True, True, False, "Window", True, False, True, False, True, True, "", False, False)
        AddActionDef("Shut Down", GalvoTra.genmAction.actShutDown, 1, True, True, True, "Workstation", False, False, True, False, True, True, "", False, False)
        AddActionDef("Skip To End", GalvoTra.genmAction.actSkipToEnd, 1, True, True, True, "Flow", False, False, True, False, False, True, "", False, False)
        AddActionDef("Sort List", GalvoTra.genmAction.actSortList, 1, True, True, True, "Lists", True, False, True, False, True, True, "", False, False)
        AddActionDef("Speak", GalvoTra.genmAction.actSpeak, 1, True, True, True, "Feedback", True, True, True, False, True, True, "", False, False)
        AddActionDef("Start Highlight", GalvoTra.genmAction.actStartHighlight, 1, True, True, False, "Highlight", True, False, True, False, True, True, "", False, False)
        AddActionDef("Start Process", GalvoTra.genmAction.actStartProcess, 1, True, True, True, "Processes", True, False, True, False, True, True, "", False, False)
        AddActionDef("Start Reflection", GalvoTra.genmAction.actStartReflection, 1, True, True, False, "Application", True, False, True, False, True, True, "", False, False)
        ' Stop Task passes True for AllowInErrorTask, while Run Task passes False.
        AddActionDef("Stop Task", GalvoTra.genmAction.actStopTask, 1, True, True, True, "Flow", False, False, True, False, True, True, "", False, False)
        AddActionDef("Super Click", GalvoTra.genmAction.actSuperClick, 1, True, True, False, "Mouse", True, True, True, False, True, True, "", False, False)
        AddActionDef("Switch View", GalvoTra.genmAction.actSwitchView, 1, True, True, True, "Foxtrot", False, False, True, False, True, True, "", False, False)
        AddActionDef("Text Message", GalvoTra.genmAction.actTextMessage, 1, True, True, True, "Feedback", True, False, True, False, True, True, "", False, False)
        AddActionDef("Trim Image", GalvoTra.genmAction.actTrimImage, 1, True, True, True, "Images", True, False, True, False, True, True, "", False, False)
        AddActionDef("Unfreeze Panes", GalvoTra.genmAction.actUnfreezePanes, 1, True, True, False, "View", True, False, True, False, True, True, "", False, False)
        AddActionDef("Unlock Screen", GalvoTra.genmAction.actUnlockScreen, 1, True, True, False, "Screen", True, False, True, False, True, True, "", False, False)
        ' Unlock is Listable. Unlock Screen is a separate entry in the "Screen" group.
        AddActionDef("Unlock", GalvoTra.genmAction.actUnlock, 1, True, True, True, "Workstation", True, False, True, False, True, True, "", False, False)
        AddActionDef("Unmark Record", GalvoTra.genmAction.actUnmarkRecord, 1, True, True, True, "Data", True, True, True, False, True, True, "", False, False)
        AddActionDef("Unmark Records", GalvoTra.genmAction.actUnmarkRecords, 1, True, True, False, "Data", True, True, True, False, True, True, "", False, False)
        AddActionDef("Unmerge Cells", GalvoTra.genmAction.actUnmergeCells, 1, True, True, False, "Excel Cells", True, False, True, False, True, True, "", False, False)
        AddActionDef("Unprotect Sheet", GalvoTra.genmAction.actUnprotectSheet, 1, True, True, False, "Excel Sheets", True, False, True, False, True, True, "", False, False)
        ' Unzip and Zip pass identical "Files & Folders" flags.
        AddActionDef("Unzip", GalvoTra.genmAction.actUnzip, 1, True, True, True, "Files & Folders", True, False, True, False, True, True, "", False, False)
        ' Wait for Cursor and Wait for Text pass identical flags, ending in AllowClearInputInhibit
        ' True. Wait for Target passes False there but True for AllowInMouseSeq.
        AddActionDef("Wait for Cursor", GalvoTra.genmAction.actWaitForCursor, 1, True, True, False, "Flow", True, False, True, False, True, True, "", False, True)
        AddActionDef("Wait for File", GalvoTra.genmAction.actWaitForFile, 1, True, True, True, "Files & Folders", True, False, True, False, True, True, "", False, False)
        AddActionDef("Wait for Folder", GalvoTra.genmAction.actWaitForFolder, 1, True, True, True, "Files & Folders", True, False, True, False, True, True, "", False, False)
        AddActionDef("Wait for Target", GalvoTra.genmAction.actWaitForTarget, 1, True, True, False, "Flow", True, True, True, False, True, True, "", False, False)
        AddActionDef("Wait for Text", GalvoTra.genmAction.actWaitForText, 1, True, True, False, "Flow", True, False, True, False, True, True, "", False, True)
        ' Window Control passes False for AllowErrorHandling. Every other "Window" entry passes
        ' True.
        AddActionDef("Window Control", GalvoTra.genmAction.actWindowControl, 1, True, True, False, "Window", False, False, True, False, True, True, "", False, False)
        ' Write Data has 0 detail lines and is neither Editable, note-editable nor Listable. Write
        ' Data File has 1 detail line and all three True.
        AddActionDef("Write Data", GalvoTra.genmAction.actWriteData, 0, False, False, False, "Data", False, False, True, False, True, True, "", False, False)
        AddActionDef("Write Data File", GalvoTra.genmAction.actWriteDataFile, 1, True, True, True, "Data", False, False, True, False, True, True, "", False, False)
        AddActionDef("Zip", GalvoTra.genmAction.actZip, 1, True, True, True, "Files & Folders", True, False, True, False, True, True, "", False, False)
        AddActionDef("Zoom Browser", GalvoTra.genmAction.actZoomBrowser, 1, True, True, False, "Browser", True, False, True, False, True, True, "", False, False)
        AddActionDef("Zoom Workbook", GalvoTra.genmAction.actZoomWorkbook, 1, True, True, False, "View", True, False, True, False, True, True, "", False, False)

        ' The control-key names come from this object, so it is created before the first entry
        ' that calls GetCtrlKeyNameFromEnum. If creation fails, each call below that uses it
        ' raises and Resume Next drops those entries one by one. All Keys and Emulator Keys, which
        ' use fixed names, are still added.
        objHllapiCtrlKeyDefs = New LansaVik.CHllapiCtrlKeyDefs
        ' This setup call comes before every GetCtrlKeyNameFromEnum call below, and new
        ' control-key entries belong after it.
        objHllapiCtrlKeyDefs.SetupHllapiCtrlKeyDefs(GalvoTra.genmEmulatorType.emtAll)

        ' All Keys and Emulator Keys use fixed names and pass False for IsHllapiCtrlKey, unlike
        ' the generated control-key entries that follow.
        AddActionDef("All Keys", GalvoTra.genmAction.actAllKeys, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", False, True)
        ' Emulator Keys passes the same flags and icon override as All Keys.
        AddActionDef("Emulator Keys", GalvoTra.genmAction.actEmulatorKeys, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", False, True)
        ' Each action name is the looked-up key name followed by " Key". For example, a lookup
        ' result of "Tab" gives the action name "Tab Key", and GenerateKey turns that full string
        ' into the collection key. A change in the looked-up name therefore changes both the
        ' display name and the key.
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkAltView) & " Key", GalvoTra.genmAction.actKeyAltView, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        ' The line reads: 1 detail line, Editable and EditableNote True, Listable False, group
        ' "Keys", AllowErrorHandling True, AllowInMouseSeq False, AllowOutsideMouseSeq True,
        ' AllowInMouseButton False, both error-task flags True, icon "BLANKKEY", IsHllapiCtrlKey
        ' True, AllowClearInputInhibit True.
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkAltCursor) & " Key", GalvoTra.genmAction.actKeyAltCursor, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkAttention) & " Key", GalvoTra.genmAction.actKeyAttention, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        ' Backspace, Backtab, End, Enter, Home, Page Down, Page Up and Tab pass "" as the icon
        ' override, where the other control keys pass "BLANKKEY".
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkBackspace) & " Key", GalvoTra.genmAction.actKeyBackspace, 1, True, True, False, "Keys", True, False, True, False, True, True, "", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkBacktab) & " Key", GalvoTra.genmAction.actKeyBacktab, 1, True, True, False, "Keys", True, False, True, False, True, True, "", True, True)
        ' Each line here calls GetCtrlKeyNameFromEnum once. The name, and with it the key,
        ' therefore depends on the table set up by SetupHllapiCtrlKeyDefs for emtAll.
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkBreak) & " Key", GalvoTra.genmAction.actKeyBreak, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkCapsLock) & " Key", GalvoTra.genmAction.actKeyCapsLock, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkClear) & " Key", GalvoTra.genmAction.actKeyClear, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkClearChar) & " Key", GalvoTra.genmAction.actKeyClearChar, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkClearPartition) & " Key", GalvoTra.genmAction.actKeyClearPartition, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkColumnSeparator) & " Key", GalvoTra.genmAction.actKeyColumnSeparator, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkContextMenu) & " Key", GalvoTra.genmAction.actKeyContextMenu, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        ' Entries in this block need not follow the enum's order. Order matters only when two
        ' entries share a type or name.
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkCursorDownFast) & " Key", GalvoTra.genmAction.actKeyCursorDownFast, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkCursorDown) & " Key", GalvoTra.genmAction.actKeyCursorDown, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkCursorHome) & " Key", GalvoTra.genmAction.actKeyCursorHome, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkCursorLeft) & " Key", GalvoTra.genmAction.actKeyCursorLeft, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkCursorRight) & " Key", GalvoTra.genmAction.actKeyCursorRight, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkCursorLeftFast) & " Key", GalvoTra.genmAction.actKeyCursorLeftFast, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkCursorSelect) & " Key", GalvoTra.genmAction.actKeyCursorSelect, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkCursorRightFast) & " Key", GalvoTra.genmAction.actKeyCursorRightFast, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkCursorUp) & " Key", GalvoTra.genmAction.actKeyCursorUp, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkCursorUpFast) & " Key", GalvoTra.genmAction.actKeyCursorUpFast, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkCutField) & " Key", GalvoTra.genmAction.actKeyCutField, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkCut) & " Key", GalvoTra.genmAction.actKeyCut, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkDelete) & " Key", GalvoTra.genmAction.actKeyDelete, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkDeleteLine) & " Key", GalvoTra.genmAction.actKeyDeleteLine, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkDeleteWord) & " Key", GalvoTra.genmAction.actKeyDeleteWord, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkDeviceCancel) & " Key", GalvoTra.genmAction.actKeyDeviceCancel, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkDup) & " Key", GalvoTra.genmAction.actKeyDup, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        ' End passes "" as the icon override, like the other seven keys named in the comment on
        ' Backspace.
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkEnd) & " Key", GalvoTra.genmAction.actKeyEnd, 1, True, True, False, "Keys", True, False, True, False, True, True, "", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkEndOfField) & " Key", GalvoTra.genmAction.actKeyEndOfField, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        ' This line also passes actEnterKey, as the plain Enter Key line does. Type scans stop at
        ' that earlier line and return its name and key, not the name built here.
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkEnter) & " Key", GalvoTra.genmAction.actEnterKey, 1, True, True, False, "Keys", True, False, True, False, True, True, "", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkEraseEOF) & " Key", GalvoTra.genmAction.actKeyEraseEOF, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkEraseField) & " Key", GalvoTra.genmAction.actKeyEraseField, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkEraseInput) & " Key", GalvoTra.genmAction.actKeyEraseInput, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        ' F1 through F24 each pair a ctkF value with the matching actKeyF type. The name comes
        ' from the lookup, not from the digits in the enum name.
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkF1) & " Key", GalvoTra.genmAction.actKeyF1, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkF2) & " Key", GalvoTra.genmAction.actKeyF2, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkF3) & " Key", GalvoTra.genmAction.actKeyF3, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkF4) & " Key", GalvoTra.genmAction.actKeyF4, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkF5) & " Key", GalvoTra.genmAction.actKeyF5, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkF6) & " Key", GalvoTra.genmAction.actKeyF6, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkF7) & " Key", GalvoTra.genmAction.actKeyF7, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkF8) & " Key", GalvoTra.genmAction.actKeyF8, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkF9) & " Key", GalvoTra.genmAction.actKeyF9, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkF10) & " Key", GalvoTra.genmAction.actKeyF10, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkF11) & " Key", GalvoTra.genmAction.actKeyF11, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkF12) & " Key", GalvoTra.genmAction.actKeyF12, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkF13) & " Key", GalvoTra.genmAction.actKeyF13, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkF14) & " Key", GalvoTra.genmAction.actKeyF14, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkF15) & " Key", GalvoTra.genmAction.actKeyF15, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkF16) & " Key", GalvoTra.genmAction.actKeyF16, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkF17) & " Key", GalvoTra.genmAction.actKeyF17, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkF18) & " Key", GalvoTra.genmAction.actKeyF18, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkF19) & " Key", GalvoTra.genmAction.actKeyF19, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkF20) & " Key", GalvoTra.genmAction.actKeyF20, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkF21) & " Key", GalvoTra.genmAction.actKeyF21, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkF22) & " Key", GalvoTra.genmAction.actKeyF22, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkF23) & " Key", GalvoTra.genmAction.actKeyF23, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkF24) & " Key", GalvoTra.genmAction.actKeyF24, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkFieldExit) & " Key", GalvoTra.genmAction.actKeyFieldExit, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkFieldMark) & " Key", GalvoTra.genmAction.actKeyFieldMark, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkFieldMinus) & " Key", GalvoTra.genmAction.actKeyFieldMinus, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkFieldPlus) & " Key", GalvoTra.genmAction.actKeyFieldPlus, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkFieldShift) & " Key", GalvoTra.genmAction.actKeyFieldShift, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkFieldRelease) & " Key", GalvoTra.genmAction.actKeyFieldRelease, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkFieldTab) & " Key", GalvoTra.genmAction.actKeyFieldTab, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkFieldSeparator) & " Key", GalvoTra.genmAction.actKeyFieldSeparator, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkGraphicCursor) & " Key", GalvoTra.genmAction.actKeyGraphicCursor, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkHelp) & " Key", GalvoTra.genmAction.actKeyHelp, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkHexMode) & " Key", GalvoTra.genmAction.actKeyHexMode, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        ' Home passes "" as the icon override. Neighbouring keys such as Help and Insert pass
        ' "BLANKKEY".
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkHome) & " Key", GalvoTra.genmAction.actKeyHome, 1, True, True, False, "Keys", True, False, True, False, True, True, "", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkInsert) & " Key", GalvoTra.genmAction.actKeyInsert, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkInsertMode) & " Key", GalvoTra.genmAction.actKeyInsertMode, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkIsolate) & " Key", GalvoTra.genmAction.actKeyIsolate, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkJump) & " Key", GalvoTra.genmAction.actKeyJump, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkLeftTab) & " Key", GalvoTra.genmAction.actKeyLeftTab, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkLocalCopy) & " Key", GalvoTra.genmAction.actKeyLocalCopy, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkNewLine) & " Key", GalvoTra.genmAction.actKeyNewLine, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkNumLock) & " Key", GalvoTra.genmAction.actKeyNumLock, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        ' PA1 through PA10 follow the same pattern as the function keys, each with its own ctkPA
        ' value and actKeyPA type.
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkPA1) & " Key", GalvoTra.genmAction.actKeyPA1, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkPA2) & " Key", GalvoTra.genmAction.actKeyPA2, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkPA3) & " Key", GalvoTra.genmAction.actKeyPA3, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkPA4) & " Key", GalvoTra.genmAction.actKeyPA4, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkPA5) & " Key", GalvoTra.genmAction.actKeyPA5, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkPA6) & " Key", GalvoTra.genmAction.actKeyPA6, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkPA7) & " Key", GalvoTra.genmAction.actKeyPA7, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkPA8) & " Key", GalvoTra.genmAction.actKeyPA8, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkPA9) & " Key", GalvoTra.genmAction.actKeyPA9, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkPA10) & " Key", GalvoTra.genmAction.actKeyPA10, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        ' Page Down and Page Up both pass "" as the icon override.
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkPageDown) & " Key", GalvoTra.genmAction.actKeyPageDown, 1, True, True, False, "Keys", True, False, True, False, True, True, "", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkPageUp) & " Key", GalvoTra.genmAction.actKeyPageUp, 1, True, True, False, "Keys", True, False, True, False, True, True, "", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkPause) & " Key", GalvoTra.genmAction.actKeyPause, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkPrint) & " Key", GalvoTra.genmAction.actKeyPrint, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkPrintScreen) & " Key", GalvoTra.genmAction.actKeyPrintScreen, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkQuit) & " Key", GalvoTra.genmAction.actKeyQuit, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkRecord) & " Key", GalvoTra.genmAction.actKeyRecord, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkRecordBackspace) & " Key", GalvoTra.genmAction.actKeyRecordBackspace, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkRefresh) & " Key", GalvoTra.genmAction.actKeyRefresh, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkReset) & " Key", GalvoTra.genmAction.actKeyReset, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkResetField) & " Key", GalvoTra.genmAction.actKeyResetField, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkResetHost) & " Key", GalvoTra.genmAction.actKeyResetHost, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkResetLock) & " Key", GalvoTra.genmAction.actKeyResetLock, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkReturn) & " Key", GalvoTra.genmAction.actKeyReturn, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkScreenErase) & " Key", GalvoTra.genmAction.actKeyScreenErase, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkShift) & " Key", GalvoTra.genmAction.actKeyShift, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkSysReq) & " Key", GalvoTra.genmAction.actKeySysReq, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        ' Tab passes "" as the icon override. The comment before the first control-key entry gives
        ' its name as the example.
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkTab) & " Key", GalvoTra.genmAction.actKeyTab, 1, True, True, False, "Keys", True, False, True, False, True, True, "", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkTest) & " Key", GalvoTra.genmAction.actKeyTest, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkToggle) & " Key", GalvoTra.genmAction.actKeyToggle, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkTypeAhead) & " Key", GalvoTra.genmAction.actKeyTypeAhead, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkUnderline) & " Key", GalvoTra.genmAction.actKeyUnderline, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkWideScreen) & " Key", GalvoTra.genmAction.actKeyWideScreen, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkWordLeft) & " Key", GalvoTra.genmAction.actKeyWordLeft, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkWordRight) & " Key", GalvoTra.genmAction.actKeyWordRight, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        ' This is the last name drawn from GetCtrlKeyNameFromEnum. The calls after it depend on
        ' the separate table that SetUpTandemHllapiCtrlKeyDefs prepares.
        AddActionDef(objHllapiCtrlKeyDefs.GetCtrlKeyNameFromEnum(GalvoTra.genmCtrlKeyType.ctkYes) & " Key", GalvoTra.genmAction.actKeyYes, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)

        ' The Tandem name table is set up by its own call on the same object. It comes before
        ' every GetTandemCtrlKeyNameFromEnum call below.
        objHllapiCtrlKeyDefs.SetUpTandemHllapiCtrlKeyDefs(GalvoTra.genmEmulatorType.emtAll)

        ' Entries named through GetTandemCtrlKeyNameFromEnum take the same flags as the generic
        ' control keys; only the name source and the type differ.
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltA) & " Key", GalvoTra.genmAction.actTandemAltA, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltB) & " Key", GalvoTra.genmAction.actTandemAltB, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltD) & " Key", GalvoTra.genmAction.actTandemAltD, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltC) & " Key", GalvoTra.genmAction.actTandemAltC, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltD) & " Key", GalvoTra.genmAction.actTandemAltD, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltE) & " Key", GalvoTra.genmAction.actTandemAltE, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltF) & " Key", GalvoTra.genmAction.actTandemAltF, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltG) & " Key", GalvoTra.genmAction.actTandemAltG, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltH) & " Key", GalvoTra.genmAction.actTandemAltH, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltJ) & " Key", GalvoTra.genmAction.actTandemAltJ, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltK) & " Key", GalvoTra.genmAction.actTandemAltK, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltL) & " Key", GalvoTra.genmAction.actTandemAltL, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltM) & " Key", GalvoTra.genmAction.actTandemAltM, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltN) & " Key", GalvoTra.genmAction.actTandemAltN, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltO) & " Key", GalvoTra.genmAction.actTandemAltO, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltP) & " Key", GalvoTra.genmAction.actTandemAltP, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltQ) & " Key", GalvoTra.genmAction.actTandemAltQ, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltR) & " Key", GalvoTra.genmAction.actTandemAltR, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltS) & " Key", GalvoTra.genmAction.actTandemAltS, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltT) & " Key", GalvoTra.genmAction.actTandemAltT, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltU) & " Key", GalvoTra.genmAction.actTandemAltU, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltV) & " Key", GalvoTra.genmAction.actTandemAltV, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltW) & " Key", GalvoTra.genmAction.actTandemAltW, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltX) & " Key", GalvoTra.genmAction.actTandemAltX, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltY) & " Key", GalvoTra.genmAction.actTandemAltY, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltZ) & " Key", GalvoTra.genmAction.actTandemAltZ, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        ' The digit keys follow the letter keys. Each maps one tck value to one actTandem type.
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAlt0) & " Key", GalvoTra.genmAction.actTandemAlt0, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAlt1) & " Key", GalvoTra.genmAction.actTandemAlt1, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAlt2) & " Key", GalvoTra.genmAction.actTandemAlt2, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAlt3) & " Key", GalvoTra.genmAction.actTandemAlt3, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAlt4) & " Key", GalvoTra.genmAction.actTandemAlt4, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAlt5) & " Key", GalvoTra.genmAction.actTandemAlt5, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAlt6) & " Key", GalvoTra.genmAction.actTandemAlt6, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAlt7) & " Key", GalvoTra.genmAction.actTandemAlt7, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAlt8) & " Key", GalvoTra.genmAction.actTandemAlt8, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAlt9) & " Key", GalvoTra.genmAction.actTandemAlt9, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        ' Alt with F1 through F16 forms one run. The Alt Shift and Alt Ctrl runs below follow the
        ' same pattern with their own enum values.
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltF1) & " Key", GalvoTra.genmAction.actTandemAltF1, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltF2) & " Key", GalvoTra.genmAction.actTandemAltF2, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltF3) & " Key", GalvoTra.genmAction.actTandemAltF3, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltF4) & " Key", GalvoTra.genmAction.actTandemAltF4, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltF5) & " Key", GalvoTra.genmAction.actTandemAltF5, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltF6) & " Key", GalvoTra.genmAction.actTandemAltF6, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltF7) & " Key", GalvoTra.genmAction.actTandemAltF7, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltF8) & " Key", GalvoTra.genmAction.actTandemAltF8, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltF9) & " Key", GalvoTra.genmAction.actTandemAltF9, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltF10) & " Key", GalvoTra.genmAction.actTandemAltF10, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltF11) & " Key", GalvoTra.genmAction.actTandemAltF11, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltF12) & " Key", GalvoTra.genmAction.actTandemAltF12, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltF13) & " Key", GalvoTra.genmAction.actTandemAltF13, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltF14) & " Key", GalvoTra.genmAction.actTandemAltF14, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltF15) & " Key", GalvoTra.genmAction.actTandemAltF15, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltF16) & " Key", GalvoTra.genmAction.actTandemAltF16, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        ' The Alt Shift function keys take their names from GetTandemCtrlKeyNameFromEnum, so the
        ' action names depend on that table.
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltShiftF1) & " Key", GalvoTra.genmAction.actTandemAltShiftF1, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltShiftF2) & " Key", GalvoTra.genmAction.actTandemAltShiftF2, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltShiftF3) & " Key", GalvoTra.genmAction.actTandemAltShiftF3, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltShiftF4) & " Key", GalvoTra.genmAction.actTandemAltShiftF4, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltShiftF5) & " Key", GalvoTra.genmAction.actTandemAltShiftF5, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltShiftF6) & " Key", GalvoTra.genmAction.actTandemAltShiftF6, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltShiftF7) & " Key", GalvoTra.genmAction.actTandemAltShiftF7, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltShiftF8) & " Key", GalvoTra.genmAction.actTandemAltShiftF8, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltShiftF9) & " Key", GalvoTra.genmAction.actTandemAltShiftF9, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltShiftF10) & " Key", GalvoTra.genmAction.actTandemAltShiftF10, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltShiftF11) & " Key", GalvoTra.genmAction.actTandemAltShiftF11, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltShiftF12) & " Key", GalvoTra.genmAction.actTandemAltShiftF12, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltShiftF13) & " Key", GalvoTra.genmAction.actTandemAltShiftF13, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltShiftF14) & " Key", GalvoTra.genmAction.actTandemAltShiftF14, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltShiftF15) & " Key", GalvoTra.genmAction.actTandemAltShiftF15, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltShiftF16) & " Key", GalvoTra.genmAction.actTandemAltShiftF16, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        ' The Alt Ctrl function keys run from F1 to F16, like the other modifier runs.
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltCtrlF1) & " Key", GalvoTra.genmAction.actTandemAltCtrlF1, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltCtrlF2) & " Key", GalvoTra.genmAction.actTandemAltCtrlF2, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltCtrlF3) & " Key", GalvoTra.genmAction.actTandemAltCtrlF3, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltCtrlF4) & " Key", GalvoTra.genmAction.actTandemAltCtrlF4, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltCtrlF5) & " Key", GalvoTra.genmAction.actTandemAltCtrlF5, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltCtrlF6) & " Key", GalvoTra.genmAction.actTandemAltCtrlF6, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltCtrlF7) & " Key", GalvoTra.genmAction.actTandemAltCtrlF7, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltCtrlF8) & " Key", GalvoTra.genmAction.actTandemAltCtrlF8, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltCtrlF9) & " Key", GalvoTra.genmAction.actTandemAltCtrlF9, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltCtrlF10) & " Key", GalvoTra.genmAction.actTandemAltCtrlF10, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltCtrlF11) & " Key", GalvoTra.genmAction.actTandemAltCtrlF11, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltCtrlF12) & " Key", GalvoTra.genmAction.actTandemAltCtrlF12, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltCtrlF13) & " Key", GalvoTra.genmAction.actTandemAltCtrlF13, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltCtrlF14) & " Key", GalvoTra.genmAction.actTandemAltCtrlF14, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltCtrlF15) & " Key", GalvoTra.genmAction.actTandemAltCtrlF15, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltCtrlF16) & " Key", GalvoTra.genmAction.actTandemAltCtrlF16, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltHome) & " Key", GalvoTra.genmAction.actTandemAltHome, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltEnd) & " Key", GalvoTra.genmAction.actTandemAltEnd, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltInsert) & " Key", GalvoTra.genmAction.actTandemAltInsert, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltDelete) & " Key", GalvoTra.genmAction.actTandemAltDelete, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckAltTab) & " Key", GalvoTra.genmAction.actTandemAltTab, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        ' From here the names are single keys or Ctrl combinations, but the flags are unchanged
        ' from the lines above.
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckContinue) & " Key", GalvoTra.genmAction.actTandemContinue, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckCtrlClear) & " Key", GalvoTra.genmAction.actTandemCtrlClear, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckCtrlBreak) & " Key", GalvoTra.genmAction.actTandemCtrlBreak, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        ' The Ctrl function keys cover F1 to F16 with one line each.
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckCtrlF1) & " Key", GalvoTra.genmAction.actTandemCtrlF1, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckCtrlF2) & " Key", GalvoTra.genmAction.actTandemCtrlF2, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckCtrlF3) & " Key", GalvoTra.genmAction.actTandemCtrlF3, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckCtrlF4) & " Key", GalvoTra.genmAction.actTandemCtrlF4, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckCtrlF5) & " Key", GalvoTra.genmAction.actTandemCtrlF5, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckCtrlF6) & " Key", GalvoTra.genmAction.actTandemCtrlF6, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckCtrlF7) & " Key", GalvoTra.genmAction.actTandemCtrlF7, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckCtrlF8) & " Key", GalvoTra.genmAction.actTandemCtrlF8, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckCtrlF9) & " Key", GalvoTra.genmAction.actTandemCtrlF9, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckCtrlF10) & " Key", GalvoTra.genmAction.actTandemCtrlF10, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckCtrlF11) & " Key", GalvoTra.genmAction.actTandemCtrlF11, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckCtrlF12) & " Key", GalvoTra.genmAction.actTandemCtrlF12, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckCtrlF13) & " Key", GalvoTra.genmAction.actTandemCtrlF13, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckCtrlF14) & " Key", GalvoTra.genmAction.actTandemCtrlF14, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckCtrlF15) & " Key", GalvoTra.genmAction.actTandemCtrlF15, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckCtrlF16) & " Key", GalvoTra.genmAction.actTandemCtrlF16, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckCtrlHome) & " Key", GalvoTra.genmAction.actTandemCtrlHome, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckCtrlEnd) & " Key", GalvoTra.genmAction.actTandemCtrlEnd, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckCtrlPageUp) & " Key", GalvoTra.genmAction.actTandemCtrlPageUp, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckCtrlPageDown) & " Key", GalvoTra.genmAction.actTandemCtrlPageDown, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckCtrlLeft) & " Key", GalvoTra.genmAction.actTandemCtrlLeft, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckCtrlRight) & " Key", GalvoTra.genmAction.actTandemCtrlRight, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckCtrlUp) & " Key", GalvoTra.genmAction.actTandemCtrlUp, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckCtrlDown) & " Key", GalvoTra.genmAction.actTandemCtrlDown, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckCtrlInsert) & " Key", GalvoTra.genmAction.actTandemCtrlInsert, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckCtrlDelete) & " Key", GalvoTra.genmAction.actTandemCtrlDelete, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckCtrlTab) & " Key", GalvoTra.genmAction.actTandemCtrlTab, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckCtrlEnter) & " Key", GalvoTra.genmAction.actTandemCtrlEnter, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        ' Escape and the arrow and page keys share the same flags as every other entry named
        ' through GetTandemCtrlKeyNameFromEnum.
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckEscape) & " Key", GalvoTra.genmAction.actTandemEscape, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckDownArrow) & " Key", GalvoTra.genmAction.actTandemDownArrow, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckLeftArrow) & " Key", GalvoTra.genmAction.actTandemLeftArrow, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckPageNext) & " Key", GalvoTra.genmAction.actTandemPageNext, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckPagePrevious) & " Key", GalvoTra.genmAction.actTandemPagePrevious, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckRightArrow) & " Key", GalvoTra.genmAction.actTandemRightArrow, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        ' The Shift function keys cover F1 to F16 and are followed by Shift Tab, Shift Home and
        ' Shift End.
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckShiftF1) & " Key", GalvoTra.genmAction.actTandemShiftF1, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckShiftF2) & " Key", GalvoTra.genmAction.actTandemShiftF2, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckShiftF3) & " Key", GalvoTra.genmAction.actTandemShiftF3, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckShiftF4) & " Key", GalvoTra.genmAction.actTandemShiftF4, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckShiftF5) & " Key", GalvoTra.genmAction.actTandemShiftF5, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckShiftF6) & " Key", GalvoTra.genmAction.actTandemShiftF6, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckShiftF7) & " Key", GalvoTra.genmAction.actTandemShiftF7, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckShiftF8) & " Key", GalvoTra.genmAction.actTandemShiftF8, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckShiftF9) & " Key", GalvoTra.genmAction.actTandemShiftF9, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckShiftF10) & " Key", GalvoTra.genmAction.actTandemShiftF10, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckShiftF11) & " Key", GalvoTra.genmAction.actTandemShiftF11, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckShiftF12) & " Key", GalvoTra.genmAction.actTandemShiftF12, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckShiftF13) & " Key", GalvoTra.genmAction.actTandemShiftF13, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckShiftF14) & " Key", GalvoTra.genmAction.actTandemShiftF14, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckShiftF15) & " Key", GalvoTra.genmAction.actTandemShiftF15, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckShiftF16) & " Key", GalvoTra.genmAction.actTandemShiftF16, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckShiftTab) & " Key", GalvoTra.genmAction.actTandemShiftTab, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckShiftHome) & " Key", GalvoTra.genmAction.actTandemShiftHome, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckShiftEnd) & " Key", GalvoTra.genmAction.actTandemShiftEnd, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)
        ' This is the last entry named through GetTandemCtrlKeyNameFromEnum. The VW and CV entries
        ' below use fixed names again.
        AddActionDef(objHllapiCtrlKeyDefs.GetTandemCtrlKeyNameFromEnum(GalvoTra.genmTandemCtrlKeyType.tckUpArrow) & " Key", GalvoTra.genmAction.actTandemUpArrow, 1, True, True, False, "Keys", True, False, True, False, True, True, "BLANKKEY", True, True)

        ' The VW and CV entries come in pairs with equal settings except Listable, which is False
        ' for VW and True for CV. Their detail line counts are the largest in the catalogue:
        ' Append Page 5, Search 3, Locate Node, Open Document and Setup Document 2, and Create
        ' Document 1.
        AddActionDef("VW Append Page", GalvoTra.genmAction.actVWAppendPage, 5, True, True, False, "Contentverse", True, False, True, False, True, True, "", False, False)
        ' CV Append Page differs from VW Append Page only in Listable, True here. Both have 5
        ' detail lines, the largest count in the catalogue.
        AddActionDef("CV Append Page", GalvoTra.genmAction.actCVAppendPage, 5, True, True, True, "Contentverse", True, False, True, False, True, True, "", False, False)
        ' The Create Document pair has 1 detail line, the fewest among the VW and CV pairs.
        AddActionDef("VW Create Document", GalvoTra.genmAction.actVWCreateDocument, 1, True, True, False, "Contentverse", True, False, True, False, True, True, "", False, False)
        AddActionDef("CV Create Document", GalvoTra.genmAction.actCVCreateDocument, 1, True, True, True, "Contentverse", True, False, True, False, True, True, "", False, False)
        AddActionDef("VW Locate Node", GalvoTra.genmAction.actVWLocateNode, 2, True, True, False, "Contentverse", True, False, True, False, True, True, "", False, False)
        AddActionDef("CV Locate Node", GalvoTra.genmAction.actCVLocateNode, 2, True, True, True, "Contentverse", True, False, True, False, True, True, "", False, False)
        AddActionDef("VW Open Document", GalvoTra.genmAction.actVWOpenDocument, 2, True, True, False, "Contentverse", True, False, True, False, True, True, "", False, False)
        AddActionDef("CV Open Document", GalvoTra.genmAction.actCVOpenDocument, 2, True, True, True, "Contentverse", True, False, True, False, True, True, "", False, False)
        ' The Search pair has 3 detail lines, so RetrieveDetailLineCountFromActionType returns 3
        ' for either type.
        AddActionDef("VW Search", GalvoTra.genmAction.actVWSearch, 3, True, True, False, "Contentverse", True, False, True, False, True, True, "", False, False)
        AddActionDef("CV Search", GalvoTra.genmAction.actCVSearch, 3, True, True, True, "Contentverse", True, False, True, False, True, True, "", False, False)
        AddActionDef("VW Setup Document", GalvoTra.genmAction.actVWSetupDocument, 2, True, True, False, "Contentverse", True, False, True, False, True, True, "", False, False)
        AddActionDef("CV Setup Document", GalvoTra.genmAction.actCVSetupDocument, 2, True, True, True, "Contentverse", True, False, True, False, True, True, "", False, False)

CleanUp:
        ' ErrHandler never jumps here directly. Its Resume Next returns into the list, so this
        ' block runs once, after the last AddActionDef line.
        On Error Resume Next
        objHllapiCtrlKeyDefs = Nothing
        Exit Sub

' Resume Next keeps setup going after any failed statement, so one bad entry does not stop the
' rest of the catalogue from loading.
ErrHandler:
        Resume Next
    End Sub

End Class
