Option Strict Off
Option Explicit On

Imports FTBrowser.CBrowser
Imports FTBrowser.CSearchCandidates
Imports FTBrowser.SafeNativeMethods
Imports FTCollection.CCollection
Imports JalriRel.CMatchCollection
Imports JalriRel.CMatchObject
Imports EvlaRo.CDiag
Imports EvlaRo.CErr
Imports FTEncryption.CTea
Imports GalvoTra
Imports FTScriptProject.CAction
Imports FTScriptProject.CActionExt
Imports FTScriptProject.CProject
Imports FTWin32.CRect
Imports FenreBex.Win32Api
Imports mshtml
Imports System.ComponentModel
Imports System.Reflection
Imports System.Threading.Thread


Partial Public Class CTarget_Browser
    
#Region "Special Declarations for PARTIAL CLASS"
    
    ' Indent levels of the trace lines written by the element filtering methods.
    Private Const gConstTraceIndentLevelZero As Integer = 0
    Private Const _TRACE_LEVEL1 As Integer = 1
    Private Const _TRACE_LEVEL2 As Integer = 2
    Private Const _TRACE_LEVEL3 As Integer = 3
    
#End Region


    ''' <summary>
    ''' Grades every candidate's name against the script's target name and copies candidates and
    ''' match objects into the two output collections in the same order, so position i in one
    ''' matches position i in the other. strTargetElemName is ByRef and is replaced with its
    ''' AdjustDynamicNameOrID form, so the caller sees the adjusted name. Returns False only when
    ''' one of the four collections is Nothing.
    ''' </summary>
    Private Function TrimElems_ByElemName_BestMatch(ByRef objElemCandidates As CSearchCandidates,
                                                    ByRef objElemCandidates_MatchObjs As CMatchCollection,
                                                    ByRef strTargetElemName As String,
                                                    ByRef objBestMatchElems As CSearchCandidates,
                                                    ByRef objBestMatchElems_MatchObjs As CMatchCollection,
                                                    ByVal blnReturnBestMatchGroupOnly As Boolean) As Boolean

        
        ' RELEASE 15 - This function Replaces the "TrimElems_ByElemName_Anchor()" Function for RETRIEVING 
        '               the BEST MATCH Elems for Link-Type HTML Target Elems.
        ' This function is alled either "ElemName_BEST_MATCH" OR "ElemNameFromTargetElemText_BEST_MATCH" 
        '    Compare Strings based on the "Target Elems NAME" 
        '      OR on a string that is derived from the "Target Elem's INNER_TEXT/INNER_HTML/OUTER_TEXT" String Content.
        ' CASE-SENSITIVE Compare.
        ' ALWAYS use the  "Target Elem's NAME" as the COMPARISON STRING for ALL Elem Candidates.

        Dim strElemName As String
        Dim objElemCandidate As IHTMLElement = Nothing
        Dim objMatchObj As CMatchObject = Nothing
        Dim intIndex As Integer

        



        ' An error in any step is traced by the handler below, and Resume Next then goes on with
        ' the following statement. One failing candidate does not stop the loop, and the function
        ' can still reach the True assignment.
        On Error GoTo ErrorHandler

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 2)

                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                             "Orig strTargetElemName='" & strTargetElemName & "'", _
                                             2)
            End If
        End If

        ' Stays False only on the invalid-collection branch, because every other path assigns True
        ' before leaving.
        TrimElems_ByElemName_BestMatch = False

        If objElemCandidates Is Nothing Or objElemCandidates_MatchObjs Is Nothing Or _
           objBestMatchElems Is Nothing Or objBestMatchElems_MatchObjs Is Nothing Then

            ' *** INVALID COLLECTION OBJECT REFERENCE(S) Passed in.

        Else
            ' The Collection OBJECTs appear Valid.

            objBestMatchElems.ClearCollection(True)
            ' Both output collections are cleared before filling, so results from an earlier call
            ' never mix with this one.
            objBestMatchElems_MatchObjs.ClearCollection(True)

            ' ----------------------------------------------
            strTargetElemName = AdjustDynamicNameOrID(strTargetElemName)


            ' After adjustment there is nothing to grade by, so every candidate is passed through
            ' unchanged instead of all being graded as non-matches.
            If strTargetElemName = vbNullString Then
                ' *** The Elem Name in the "Script" is NOT Specified -OR- the Elem had NO NAME.
                ' In either case, we cannot compare any Elems based on NAME

                CopyMatchCollection_IHTMLElems(objElemCandidates, objElemCandidates_MatchObjs, _
                                               objBestMatchElems, objBestMatchElems_MatchObjs, True)

                ' Nothing more to do.

                TrimElems_ByElemName_BestMatch = True

            Else
                ' The "Script's" Specified Elem Name is NOT Blank.

                If Not (mobjDiagnostics Is Nothing) Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceDivider("+", 2)

                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                     "Add 'Best Match' Comparison String to GRADE Each Elem's Name to -> Target Elem Name ('" & strTargetElemName & "')", _
                                                     2)

                        mobjDiagnostics.AddTraceDivider("+", 2)
                    End If
                End If


                ' OK, Lets subject all Elem Candidates to the ElemName Comparison...

                For intIndex = 1 To objElemCandidates.Count
                    ' The loop is 1-based. The match object for candidate i is looked up by the
                    ' same external index i, so the candidate and match collections must be built
                    ' in step.
                    objElemCandidate = GetSearchCandidate_Elem(objElemCandidates.Item(intIndex))

                    strElemName = mobjTargetBrowserHelper.GetElemAttribute(objElemCandidate, _
                                                                           genmElemAttribute.giELEMATT_NAME)
                    ' The candidate name goes through the same AdjustDynamicNameOrID as the target
                    ' name, so the dynamic parts of both are normalised the same way before the
                    ' case-sensitive compare.
                    strElemName = AdjustDynamicNameOrID(strElemName)

                    objMatchObj = objElemCandidates_MatchObjs.ItemByExtCollectionIndex(intIndex)

                    ' Add the "Best Match" (Grading) Comparison String result to the Match Obj

                    ' RELEASE 11 - NEW "ElemName" COMPARISON - Add CASE-Sensitive Match Grade to "ElemName"
                    '                                          - Can score 100p or 0p Match or No Grade.
                    objMatchObj.AddComparisonString(strElemName, _
                                                    strTargetElemName, _
                                                    0, _
                                                    genmMatchComparisonMethod.giMATCHCOMPARISON_BESTMATCH, _
                                                    "ElemName")

                    ' Candidates are added by their browser key, document key and source index
                    ' rather than by the element object.
                    objBestMatchElems.AddElemCandidate(objElemCandidates.Item(intIndex).ParentBrowserKey, _
                                                       objElemCandidates.Item(intIndex).HTMLDocKey, _
                                                       objElemCandidates.Item(intIndex).ElemSourceIndex)

                    ' Count is taken right after AddElemCandidate, so the match object lands at
                    ' the position of the candidate just added. Swapping these two calls would
                    ' misalign the pair.
                    objBestMatchElems_MatchObjs.InsertMatchObject(objMatchObj, _
                                                                  objBestMatchElems.Count)
                    ' Releases this pass's COM element reference and match object before the next
                    ' candidate is read.
                    objElemCandidate = Nothing
                    objMatchObj = Nothing
                Next intIndex

                If Not (mobjDiagnostics Is Nothing) Then
                    If mobjDiagnostics.IsTraceOn Then
                        DiagnosticDump_MatchingElems(objBestMatchElems, objBestMatchElems_MatchObjs, System.Reflection.MethodBase.GetCurrentMethod, _
                                                     "Elems GRADED based on 'Best Match' for -> Target's Elem Name ('" & strTargetElemName & "')", _
                                                     1, False)
                    End If
                End If
                ' --------------------

                If blnReturnBestMatchGroupOnly Then
                    If Not (mobjDiagnostics Is Nothing) Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                         "blnReturnBestMatchGroupOnly = True -> ONLY RETURN the FIRST (and BEST) Match Group in objBestMatchElems", _
                                                         2)
                        End If
                    End If

                    ' The match objects are trimmed first and the candidates are then synced to
                    ' them. In the reverse order the candidates would be synced to the untrimmed
                    ' list.
                    objBestMatchElems_MatchObjs.TrimToFirstMatchGroup()

                    objBestMatchElems.SyncCollectionWithMatchCollection(objBestMatchElems_MatchObjs)

                    If Not (mobjDiagnostics Is Nothing) Then
                        If mobjDiagnostics.IsTraceOn Then
                            DiagnosticDump_MatchingElems(objBestMatchElems, objBestMatchElems_MatchObjs, System.Reflection.MethodBase.GetCurrentMethod, _
                                                         "Aft TrimToFirstMatchGroup -> Best Match Group for -> Target's Elem Name ('" & strTargetElemName & "')", _
                                                         1, False)
                        End If
                    End If
                Else
                    If Not (mobjDiagnostics Is Nothing) Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                         "blnReturnBestMatchGroupOnly = False -> RETURN ALL Match Groups in objBestMatchElems", _
                                                         2)
                        End If
                    End If
                End If


                ' *** SUCCESS! 
                TrimElems_ByElemName_BestMatch = True

            End If

        End If

        ' From here on, errors in tracing or cleanup are ignored rather than re-entering the
        ' handler.
        On Error Resume Next

        objElemCandidate = Nothing
        objMatchObj = Nothing

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 2)
            End If
        End If

        ' Keeps the normal path from falling into the handler below.
        Exit Function

ErrorHandler:
        Dim intErrNum As Integer
        Dim strErrDescription As String

        intErrNum = Err.Number
        strErrDescription = Err.Description

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, _
                                            intErrNum, strErrDescription)
            End If
        End If

        ' Continues after the failing statement, and the return value keeps whatever was last
        ' assigned.
        Resume Next

    End Function


    ''' <summary>
    ''' Adds a BROWSERTYPE ExtProp to the action once, and only after a full match: at least one
    ''' matched character and no unmatched characters. A match object with zero matched characters
    ''' never counts. Returns True only when the property was added.
    ''' </summary>
    Private Function UpdateActionWithElemsBrowserType(ByRef objAction As CAction, _
                                                      ByRef objTargetElem As IHTMLElement, _
                                                      ByRef objTargetElem_MatchObj As CMatchObject) As Boolean

        ' RELEASE 15 - 2019-Feb-07
        '             If the CAction (Action) DOESN'T have a Valid ExtProp for "BROWSERTYPE" value 
        '             AND the selected TargetElem DID HAVE a Full-Match Type ONLY (NO REASON-CODES),
        '             then update the CAction to ADD/SET the "BrowserType" ExtProp to mobjCurTargetBrowser.BrowserType
        '             to ensure BACKWARD COMPATIBILITY with this newly Resolved TargetElem
        '               since it (the TargetElem) MUST have a FULL-MATCH, so the updated CAction's ExtProp
        '               for "BROWSERTYPE" will represent the "better"/"sharper" TargetElem ACTUALLY Selected
        '               for this execution

        Dim objActionExt_BrowserType As CProperty

        ' Starts as UNKNOWN, and this is the value written to the action unless GetElemsInfo
        ' changes it.
        Dim enmBrowserType As genmBrowserType = genmBrowserType.giBROWSERTYPE_UNKNOWN

        On Error GoTo ErrorHandler

        UpdateActionWithElemsBrowserType = False

        ' Returns False without touching the action.
        If objAction Is Nothing Or objTargetElem Is Nothing Or objTargetElem_MatchObj Is Nothing Then
            ' Missing some key object references - this should never happen so Exit this BUGGER
            Exit Function
        End If

        ' An existing BROWSERTYPE is never overwritten, whatever its value.
        If objAction.ExtProp.PropertyExists("BROWSERTYPE") Then
            ' ----------------------------------------------------
            '  Action ALREADY has the "BROWSERTYPE" ExtProp so DO NOTHING more.
            ' ----------------------------------------------------
            Exit Function

        Else
            ' ----------------------------------------------------
            '  Action DOES NOT have the "BROWSERTYPE" ExtProp
            ' ----------------------------------------------------

            ' If the Action Type is "EmailWebpage" OR "SelectDropDownListItem", then DON'T update the Action.
            ' NOTE: The Constant Value for "EmailWebpage" is = 1211
            '       The Constant Value for "SelectDropDownListItem" is = 2303
            If CInt(objAction.ActionType) = 1211 Or _
               CInt(objAction.ActionType) = 2303 Then

                ' ---------------------

                Exit Function

                ' ---------------------

            End If

            ' ------------------------------------
            ' Only proceed if the TargetElem had a full match ONLY (NO reason-codes must be in the objTargetElem_MatchObj 
            ' for ALL COMPARISON STRINGS).
            '   Check the Target Elem's "MatchObj" for {FULL-MATCH} for ALL COMPARISON STRINGS,
            '     then update the Script Action to SET the appropriate BROWSERTYPE.
            ' ------------------------------------

            If objTargetElem_MatchObj.TotalMatchedCharCount > 0 And _
               objTargetElem_MatchObj.TotalUnmatchedCharCount = 0 Then
                ' --------------------------------------------
                ' *** Since FULL MATCH - The ExtProp ACTION Method MUST BE GetTarget
                ' -------------------------------------------
                GetElemsInfo(objTargetElem, False, IntPtr.Zero, False, Nothing, True, enmBrowserType)
                ' ----------------------------------------------

                ' Add the ExtProp to the Action

                With objAction
                    ' The property has to exist before SetValue can give it a value, so these two
                    ' calls must stay in this order.
                    .ExtProp.CreateProperty("BROWSERTYPE", _
                                            genmPropertyDataType.giDataType_Int, _
                                            genmPropertyType.giPropertyType_Target, _
                                            Nothing, Nothing, False)

                    ' NOTE: DON'T SET the "New" ExtProp Value HERE

                    ' Set the New ExtProp VALUE After the CreateProperty() func is executed
                    .ExtProp.SetValue("BROWSERTYPE", enmBrowserType)


                End With

                If Not (mobjDiagnostics Is Nothing) Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Action (v" & CStr(objAction.Version) & "." & CStr(objAction.VersionMinor) & "." & CStr(objAction.VersionRevision) & ") does NOT have ExtProp for 'BROWSERTYPE' -> Updated Action with NEW ExtProp -> BrowserType=" & CStr(enmBrowserType) & " (" & enmBrowserType.ToString & ")", 1)
                    End If
                End If


                ' *** SUCCESS - 
                UpdateActionWithElemsBrowserType = True

                ' --------------------------------------

            End If
        End If

        ' Normal exit; errors past this point are ignored.
        On Error Resume Next

        Exit Function

ErrorHandler:
        Dim intErrNum As Integer
        Dim strErrDescription As String

        intErrNum = Err.Number
        strErrDescription = Err.Description

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, _
                                            intErrNum, strErrDescription)
            End If
        End If

        Resume Next

    End Function


    ''' <summary>
    ''' Raised by mobjBrowsers when its current browser is cleared. Both the target and the
    ''' execution browser references are dropped together, so neither keeps pointing at a browser
    ''' the collection no longer treats as current.
    ''' </summary>
    Private Sub mobjBrowsers_ClearCurrentBrowser() Handles mobjBrowsers.ClearCurrentBrowser

        ' OCX 5.0! - mobjBrowsers REPLACES the 3 Browser Collections/Classes

        On Error GoTo ErrorHandler

        mobjCurTargetBrowser = Nothing
        mobjCurExecBrowser = Nothing

        Exit Sub

ErrorHandler:
        Dim intErrNum As Integer
        Dim strErrDescription As String

        intErrNum = Err.Number
        strErrDescription = Err.Description

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, _
                                            intErrNum, strErrDescription)
            End If
        End If

        Resume Next

    End Sub

    ''' <summary>
    ''' Passes the browser collection's error straight on through this class's FTError with the same
    ''' four values.
    ''' </summary>
    Private Sub mobjBrowsers_FTError(strMsg As String, _
                                     strMsgTitle As String, _
                                     intErrNum As Integer, _
                                     intFlags As Integer) Handles mobjBrowsers.FTError

        ' OCX 5.0! - mobjBrowsers REPLACES the 3 Browser Collections/Classes
        '

        ' NOTE: There is NO CATCHING for this Error Event in the mobjBrowsers Class BECAUSE:
        '
        '       This CTarget_Browser Class is the HIGHEST Level FTError() RAISED Event in the ChainReaction
        '       -> The CBrowsers Class RAISES this FTError() Event to the CTarget_Browser Class
        '       -> The CTarget_Browser Class RAISES the FTError() Event to the CExecute Class

        ' *** This FTError() Event is also RAISED to the "Client" in the "Client" Declarations Module

        On Error GoTo ErrorHandler

        ' Handlers run synchronously. An error thrown inside one comes back here, is traced and is
        ' not raised again.
        RaiseEvent FTError(strMsg, strMsgTitle, intErrNum, intFlags)

        On Error Resume Next

        Exit Sub

ErrorHandler:
        ' Named with _Temp because intErrNum is already a parameter of this Sub.
        Dim intErrNum_Temp As Integer
        Dim strErrDescription As String

        intErrNum_Temp = Err.Number
        strErrDescription = Err.Description

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, _
                                            intErrNum_Temp, strErrDescription)
            End If
        End If

        Resume Next

    End Sub


    ''' <summary>
    ''' Routes the diagnostics object's element-trace request to AddElemTraceItem, with the indent
    ''' and colour passed unchanged.
    ''' </summary>
    Private Sub mobjDiagnostics_AddHTMLElemTraceItem(ByVal objMethodBase As System.Reflection.MethodBase, strLeadDetail As String, _
                                                     objElem As IHTMLElement, _
                                                     Optional ByVal intIndentLev As Integer = 0, _
                                                     Optional ByVal venmColor As GalvoTra.genmTraceLineColor = GalvoTra.genmTraceLineColor.giTRACELINECOLOR_NORMAL) Handles mobjDiagnostics.AddHTMLElemTraceItem

        ' This Function is USED in the Execute.CExecute Class

        ' NOTE: There is NO CATCHING for this Error Event in the CTarget_Browser Class BECAUSE:
        '
        '       This CTarget_Browser Class is the LOWEST Level mobjDiagnostics.AddHTMLElemTraceItem() 
        '         Event in the ChainReaction

        On Error GoTo ErrorHandler


        AddElemTraceItem(objMethodBase, _
                         strLeadDetail, _
                         objElem, _
                         intIndentLev, _
                         venmColor)


        On Error Resume Next

        Exit Sub

ErrorHandler:
        Dim intErrNum_Temp As Integer
        Dim strErrDescription As String

        intErrNum_Temp = Err.Number
        strErrDescription = Err.Description

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                ' Errors here go out as plain trace items rather than through AddTraceErr.
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                             "Error " & CStr(intErrNum_Temp) & ": '" & strErrDescription)
            End If
        End If

        Resume Next

    End Sub

    ''' <summary>
    ''' Same routing as above for the older signature, which carries module and procedure names as
    ''' strings instead of a MethodBase.
    ''' </summary>
    Private Sub mobjDiagnostics_AddHTMLElemTraceItem_Legacy(ByVal strModuleName As String, _
                                                            ByVal strProcedureName As String, _
                                                            ByVal strLeadDetail As String, _
                                                            ByVal objElem As IHTMLElement, _
                                                            Optional ByVal intIndentLev As Integer = 0, _
                                                            Optional ByVal venmColor As GalvoTra.genmTraceLineColor = GalvoTra.genmTraceLineColor.giTRACELINECOLOR_NORMAL) Handles mobjDiagnostics.AddHTMLElemTraceItem_Legacy

        ' Replicates the Older Deprecated mobjDiagnostics_AddHTMLElemTraceItem() Sub
        '   Replaced by _NEW() Sub above

        ' This Function is USED in the Execute.CExecute Class

        ' ----------------------------------------------------------------
        ' NOTE: There is NO Calling LOGIC TO THIS SUB BECAUSE:
        '       ALL CALLS HAVE BEEN REPLACED by calls to the 2nd Parameter Sig above without the Mod/Proc Name.
        ' ----------------------------------------------------------------

        ' NOTE: There is NO CATCHING for this Error Event in the CTarget_Browser Class BECAUSE:
        '
        '       This CTarget_Browser Class is the LOWEST Level mobjDiagnostics.AddHTMLElemTraceItem() 
        '         Event in the ChainReaction

        On Error GoTo ErrorHandler


        AddElemTraceItem_Legacy(strModuleName, _
                                strProcedureName, _
                                strLeadDetail, _
                                objElem, _
                                intIndentLev, _
                                venmColor)


        On Error Resume Next

        Exit Sub

ErrorHandler:
        Dim intErrNum_Temp As Integer
        Dim strErrDescription As String

        intErrNum_Temp = Err.Number
        strErrDescription = Err.Description

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                             "Error " & CStr(intErrNum_Temp) & ": '" & strErrDescription)
            End If
        End If

        Resume Next

    End Sub


    ''' <summary>
    ''' Routes the session settings' clear request to ClearCurrentTargetElem.
    ''' </summary>
    Private Sub mobjSessionSettings_ClearCurrentTargetElem() Handles mobjSessionSettings.ClearCurrentTargetElem

        ' This Function is USED in Target.CTarget_Browser_WaitsEtcTimers Class -> "CheckWait" Function and 
        '     the Execute.CExecute_Delta -> ExecuteDelta's Sub
        On Error GoTo ErrorHandler

        ClearCurrentTargetElem()

        On Error Resume Next

        Exit Sub

ErrorHandler:
        Dim intErrNum As Integer
        Dim strErrDescription As String

        intErrNum = Err.Number
        strErrDescription = Err.Description

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                        "Error " & CStr(intErrNum) & ": '" & strErrDescription)
            End If
        End If

        Resume Next

    End Sub


    ''' <summary>
    ''' These delegates are the event types of CTarget_Browser and are imported at the top so events
    ''' can be declared by their short names. Changing a signature changes every handler.
    ''' </summary>
    Public Delegate Sub EmailWebpageEventHandler(ByVal strEmailAddress As String, ByVal strSubject As String, ByVal strBody As String)

    ''' <summary>
    ''' blnReturn is ByRef so the handler can report whether the combobox item was selected.
    ''' </summary>
    Public Delegate Sub ExecuteSelectItemComboboxEventHandler(ByRef objAction As CAction, ByVal hWndTarget As IntPtr, ByVal intTargetItemIndex As Integer, ByRef blnReturn As Boolean)

    ''' <summary>
    ''' blnReturn is ByRef so the handler can report whether the listbox item was selected.
    ''' </summary>
    Public Delegate Sub ExecuteSelectItemListboxEventHandler(ByRef objAction As CAction, ByVal hWndTarget As IntPtr, ByVal intTargetItemIndex As Integer, ByRef blnReturn As Boolean)

    Public Delegate Sub FTAbortProjectEventHandler(ByVal blnAbortScript As Boolean, ByVal intErrCode As Integer)

    Public Delegate Sub FTErrorEventHandler(ByVal strMsg As String, ByVal strMsgTitle As String, ByVal intErrNum As Integer, ByVal intFlags As Integer)

    Public Delegate Sub FTNotifyEventHandler(ByVal strMsg As String)

    ''' <summary>
    ''' btnResponse is ByRef so the handler can return the user's choice, and btnDefault gives the
    ''' preselected button.
    ''' </summary>
    Public Delegate Sub FTQueryEventHandler(ByVal strMsg As String, ByVal strMsgTitle As String, ByRef btnResponse As GalvoTra.genmMsgBoxResult, ByVal btnDefault As GalvoTra.genmMsgBoxResult)

    ''' <summary>
    ''' Several parameters are ByRef so the handler can return the picture, rectangles and
    ''' client-area flag to the raiser.
    ''' </summary>
    Public Delegate Sub GetWinBMPEventHandler(ByRef objPictureBox As Object, ByVal hWndTarget As IntPtr, ByRef objRect As FTWin32.CRect, ByRef objPreviewPicture As stdole.StdPicture, ByVal blnCheckTitleBar As Boolean, ByVal intMouseX As Integer, ByVal intMouseY As Integer, ByRef blnIsClientArea As Boolean, ByRef objTargetRect As FTWin32.CRect)

    Public Delegate Sub HTMLDocLogEventHandler(ByVal strMsg As String, ByVal strCallerName As String, ByVal objHTMLDoc As mshtml.HTMLDocument)

End Class
