' Decides whether a live MSHTML element matches the element criteria stored in a CAction, and
' whether a window handle is the document window of an Internet Explorer tab. IsHTMLElem_PreVer6_7
' checks tag name, ID, type and then caption, in that order. It jumps to ExitProc on the first
' mismatch, so a later check runs only once the earlier ones pass. IsHTMLElemInTableCell applies a
' smaller set of checks chosen by a phase number, and IsIEBrowser walks up the window parent chain
' one level at a time, returning the tab and frame handles through ByRef arguments. All three
' share the class fields mobjDiagnostics for tracing, mobjTargetBrowserHelper for element
' attributes and mobjFTWin32 for window queries, and each turns any runtime error into a False
' result.
Imports mshtml
Imports EvlaRo
Imports GalvoTra
Imports MeltaRia
Imports FTWin32
Imports CyleNo
Imports FTScriptProject

Partial Public Class CTarget_Browser



#Region "IsHTMLElem_PreVer6_7, + 3 Overload Methods"
    '------------------------------------------------------------------------------
    'Name: IsHTMLElem_PreVer6_7
    '------------------------------------------------------------------------------
    Public Function IsHTMLElem_PreVer6_7( _
                objHTMLElem As IHTMLElement, _
                ByRef objAction As CAction, _
                    blnRequireTagName As Boolean, _
                    blnAdjustElemIDForITINavigator As Boolean) As Boolean

        ' The handler traces the error and leaves through ExitProc with the result False, so a
        ' failing lookup ends the method; the later checks do not run.
        On Error GoTo ErrorHandler

        ' strElemIDToCheck and strTargetElemIDToCheck hold the element ID and the recorded ID in
        ' the form actually compared: adjusted, trimmed to leading characters, or as read.
        Dim strElemIDToCheck As String
        Dim strTargetElemIDToCheck As String
        Dim strElemCaption As String
        Dim strElemCaptionToCheck As String
        Dim strCaptionToCheck As String

        Const conProcName As String = "IsHTMLElem_PreVer6_7"

        ' These start empty so the trace messages that print them still build on paths where the
        ' leading-chars branch did not fill them.
        Dim strSaveCurElemID As String = ""
        Dim strSaveTargetElemID As String = ""
        Dim strElemTagName As String
        Dim strElemType As String

        ' The result starts as False, so every early jump to ExitProc returns a non-match.
        IsHTMLElem_PreVer6_7 = False

        ' Tracing is written only when a diagnostics object exists and its trace switch is on; the
        ' same guard wraps every trace call in this file.
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 3, genmTraceLineColor.genmTraceLineColorBlack)
            End If
        End If

        ' VB's Or evaluates both tests. When either argument is Nothing, no check runs and the
        ' function falls through to ExitProc with False, after the enter trace has already been
        ' written.
        If objHTMLElem Is Nothing Or objAction Is Nothing Then
            'better safe than sorry....
        Else
            ' The tag name is read once here and reused for the comparison and for both trace
            ' messages.
            strElemTagName = objHTMLElem.tagName

            'Tag Name Check
            If blnRequireTagName Then
                'we need to check that the tagName of the passed element matches
                'the Action.ElemTagName property
                'for TAGS ( INPUT, etc ) we need to do a lookup to determine the actual Type ( text, textarea, submit, etc )
                'MSHTML.HTMLInputElement.Type = ( "Text", "Textarea", "Button", "Password", "Submit", etc)


                If UCase$(objAction.ElemTagName) <> UCase$(strElemTagName) Then
                    'write warning message - Name MIsmatch ( cur ElemTagName vs Target.ElemTagName )
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                "Elem TagName('" & strElemTagName & "') does NOT match Target TagName('" & objAction.ElemTagName & "') -> Element is NOT a match.",
                                3, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False
                            )
                        End If
                    End If
                    ' A tag mismatch ends the method with False, so the ID, type and caption
                    ' checks are skipped. Both sides go through UCase$: recorded tag "input"
                    ' passes against element tag "INPUT", while "INPUT" against "BUTTON" jumps
                    ' here.
                    GoTo ExitProc
                Else
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                "Elem TagName('" & strElemTagName & "') MATCHES Target TagName('" & objAction.ElemTagName & "')!!",
                                3, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False
                            )
                        End If
                    End If
                End If
            End If

            'ID Check
            'ELEM ID NOTE: NEED TO HANDLE LIVE DYNAMIC ELEM IDS for ITI Navigator 2008 DV!
            If blnAdjustElemIDForITINavigator Then
                ' With the adjustment flag set, the live ID and the recorded ID go through the
                ' same AdjustDynamicNameOrID call, so they are compared in the same form. The
                ' leading-chars setting is not consulted on this path.
                strElemIDToCheck = AdjustDynamicNameOrID(objHTMLElem.id)
                strTargetElemIDToCheck = AdjustDynamicNameOrID(objAction.ElemID)
            Else
                ' Without the adjustment flag, the raw IDs are the starting point, and they may
                ' still be trimmed below.
                strElemIDToCheck = objHTMLElem.id
                strTargetElemIDToCheck = objAction.ElemID
                ' The leading-chars rule is read only when objAction.CompareVersion returns True
                ' for these arguments; otherwise the whole IDs are compared.
                If objAction.CompareVersion(genmActionVersion.genmActionVersion24, 5, 4, 10, False) Then
                    ' ELEM_ID_VALIDATION must hold a value that DirectCast can turn into
                    ' genmElemIDValidation. If it cannot, the cast raises an error and the handler
                    ' returns False.
                    If DirectCast(objAction.ExtProp.Value("ELEM_ID_VALIDATION"), genmElemIDValidation) = genmElemIDValidation.genmElemIDValidationLeadingChars Then
                        ' The full IDs are kept before trimming so the trace can show the original
                        ' and trimmed forms side by side.
                        strSaveCurElemID = strElemIDToCheck
                        strSaveTargetElemID = strTargetElemIDToCheck
                        ' Both IDs are cut to the same count taken from ELEM_ID_LEADING_CHARS.
                        ' With a count of 4, element ID "txt_1027" and target ID "txt_2211" both
                        ' become "txt_" and match. Left returns the whole string when the count
                        ' exceeds its length, and a negative count raises an error that ends in
                        ' False.
                        strElemIDToCheck = Left(strElemIDToCheck, CType(objAction.ExtProp.Value("ELEM_ID_LEADING_CHARS"), Integer))
                        strTargetElemIDToCheck = Left(strTargetElemIDToCheck, CType(objAction.ExtProp.Value("ELEM_ID_LEADING_CHARS"), Integer))
                        ' For the element and then for the target, each trace line shows the saved
                        ' full ID next to its trimmed form.
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                    "Validate Leading " & CStr(objAction.ExtProp.Value("ELEM_ID_LEADING_CHARS")) & " Chars for the Elem ID('" & strSaveCurElemID & "') => Elem ID to validate='" & strElemIDToCheck & "'",
                                    3, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False
                                )
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                    "Validate Leading " & CStr(objAction.ExtProp.Value("ELEM_ID_LEADING_CHARS")) & " Chars for the Target Elem ID('" & strSaveTargetElemID & "') => Elem ID to validate='" & strTargetElemIDToCheck & "'",
                                    3, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False
                                )
                            End If
                        End If
                    Else
                        ' On this path the IDs are not trimmed and the saved originals are still
                        ' empty, so the trace shows empty originals beside the full IDs that are
                        ' compared.
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                    "Validate Leading " & CStr(objAction.ExtProp.Value("ELEM_ID_LEADING_CHARS")) & " Chars for the Elem ID('" & strSaveCurElemID & "') => Elem ID to validate='" & strElemIDToCheck & "'",
                                    3, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False
                                )
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                    "Validate Leading " & CStr(objAction.ExtProp.Value("ELEM_ID_LEADING_CHARS")) & " Chars for the Target Elem ID('" & strSaveTargetElemID & "') => Elem ID to validate='" & strTargetElemIDToCheck & "'",
                                    3, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False
                                )
                            End If
                        End If
                    End If
                Else
                    ' Here CompareVersion returned False, so the full IDs are compared; the trace
                    ' reuses the leading-chars wording with empty saved originals.
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                "Validate Leading " & CStr(objAction.ExtProp.Value("ELEM_ID_LEADING_CHARS")) & " Chars for the Elem ID('" & strSaveCurElemID & "') => Elem ID to validate='" & strElemIDToCheck & "'",
                                3, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False
                            )
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                "Validate Leading " & CStr(objAction.ExtProp.Value("ELEM_ID_LEADING_CHARS")) & " Chars for the Target Elem ID('" & strSaveTargetElemID & "') => Elem ID to validate='" & strTargetElemIDToCheck & "'",
                                3, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False
                            )
                        End If
                    End If
                End If

            End If

            'NOTE: We DID find a case where MSIE returned an ID with a bogus value lik 'FreeTestwsInitialized".
            'So don't write an error message on ID mismatch
            If UCase$(strTargetElemIDToCheck) <> UCase$(strElemIDToCheck) Then
                'write warning message - ID mismatch ( cur Elem ID vs Target Elem ID )
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                            "Elem ID('" & strElemIDToCheck & "') does NOT match Target ID('" & strTargetElemIDToCheck & "') -> Element is NOT a match.",
                            3, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False
                        )
                    End If
                End If
                ' The IDs are compared after UCase$ on both sides, and a mismatch ends the method
                ' with False before the type check. "Btn1" and "BTN1" pass, while "btn1" and
                ' "btn2" stop here; two empty IDs compare equal and pass.
                GoTo ExitProc
            Else
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                            "Elem ID('" & strElemIDToCheck & "') MATCHES Target ID('" & strTargetElemIDToCheck & "')!!",
                            3, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False
                        )
                    End If
                End If
            End If

            'Type check
            strElemType = mobjTargetBrowserHelper.GetElemAttribute(objHTMLElem, genmElemAttribute.genmElemAttributeType, Nothing)

            ' The element's type comes from mobjTargetBrowserHelper.GetElemAttribute rather than
            ' from the element interface, and it is compared to objAction.ElemType ignoring case.
            If UCase$(objAction.ElemType) <> UCase$(strElemType) Then
                'write warning message - Type mismatch ( cur Elem Type vs Target Elem Type )
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                            "Elem TYPE('" & strElemType & "') does NOT match Target TYPE('" & objAction.ElemType & "') -> Element is NOT a match.",
                            3, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False
                        )
                    End If
                End If
                ' A type mismatch ends the method with False, so the caption check is reached only
                ' after tag, ID and type all pass.
                GoTo ExitProc
            Else
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                            "Elem TYPE('" & strElemType & "') MATCHES Target TYPE('" & objAction.ElemType & "')!!",
                            3, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False
                        )
                    End If
                End If
            End If

            ' The result is set to True before the caption check. In IgnoreCaption mode, and for
            ' any CaptionCheckMode value not listed in the Select below, the first three checks
            ' alone decide the result.
            IsHTMLElem_PreVer6_7 = True

            'Caption Check
            With objAction
                ' Inside the With block, .Caption, .CaptionCheckLen and .CaptionCheckMode refer to
                ' objAction.
                Select Case .CaptionCheckMode
                    ' Both caption modes read the element's caption once through GetElemCaption,
                    ' and they differ only in how much of each caption is compared.
                    Case genmCaptionCheckMode.genmCaptionCheckModeHasCaption, genmCaptionCheckMode.genmCaptionCheckModeRequireCaption
                        'NOTE: We may be making a duplicate trip to the DOMElement in the getElemCaption calls below
                        strElemCaption = mobjTargetBrowserHelper.GetElemCaption(objHTMLElem)

                        ' HasCaption compares only the first CaptionCheckLen characters of both
                        ' captions.
                        If .CaptionCheckMode = genmCaptionCheckMode.genmCaptionCheckModeHasCaption Then
                            ' The target caption goes through
                            ' mobjEngine_Tokens.TranslateEntireString before trimming, while the
                            ' element caption is used as read. With CaptionCheckLen 5, target
                            ' "Submit Order" and element "SUBMIT now" both become "SUBMI" and
                            ' match.
                            strCaptionToCheck = UCase$(Left$(mobjEngine_Tokens.TranslateEntireString(.Caption, False), .CaptionCheckLen))
                            ' Left$ returns the whole caption when it is shorter than
                            ' CaptionCheckLen, so a short caption is compared in full. A length of
                            ' zero leaves both sides empty, and they always match.
                            strElemCaptionToCheck = UCase$(Left$(strElemCaption, .CaptionCheckLen))

                            If mobjDiagnostics IsNot Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                        "Validate 'LEADING Characters of the Caption' (" & .CaptionCheckLen & " chars) -> Orig Element Caption='" & strElemCaption & "'; Orig Target Caption='" & mobjEngine_Tokens.TranslateEntireString(.Caption, False) & "'",
                                        3, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False
                                    )
                                End If
                            End If
                        Else
                            'Caption Must MATCH!!
                            strCaptionToCheck = UCase$(mobjEngine_Tokens.TranslateEntireString(.Caption, False))
                            ' RequireCaption compares the full translated target caption with the
                            ' full element caption, ignoring only case.
                            strElemCaptionToCheck = UCase$(strElemCaption)

                            If mobjDiagnostics IsNot Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                        "Validate WHOLE Caption -> Orig Element Caption='" & strElemCaption & "'; Orig Target Caption='" & mobjEngine_Tokens.TranslateEntireString(.Caption, False) & "'",
                                        3, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False
                                    )
                                End If
                            End If
                        End If

                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                    "Compare Captions -> Element Caption='" & strElemCaptionToCheck & "'; Target Caption='" & strCaptionToCheck & "'",
                                    3, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False
                                )
                            End If
                        End If

                        ' The result is True at this point, so this And leaves it equal to the
                        ' caption comparison alone.
                        IsHTMLElem_PreVer6_7 = IsHTMLElem_PreVer6_7 And (strCaptionToCheck = strElemCaptionToCheck)

                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                ' A mismatch is traced as one line; a match is framed by divider
                                ' lines and written at level 4 instead of 3.
                                If Not IsHTMLElem_PreVer6_7 Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                        "Captions do NOT match -> Element is NOT a match.",
                                        3, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False
                                    )
                                Else
                                    mobjDiagnostics.AddTraceDivider("*", 3, 100, genmTraceLineColor.genmTraceLineColorBlack)
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                        "Captions MATCH -> Element is a MATCH!!",
                                        4, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False
                                    )
                                    mobjDiagnostics.AddTraceDivider("*", 3, 100, genmTraceLineColor.genmTraceLineColorBlack)
                                End If
                            End If
                        End If
                    ' IgnoreCaption skips GetElemCaption entirely and keeps the True set after the
                    ' type check.
                    Case genmCaptionCheckMode.genmCaptionCheckModeIgnoreCaption
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceDivider("*", 3, 100, genmTraceLineColor.genmTraceLineColorBlack)
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                    "Ignore Caption -> Element is MATCH!!",
                                    4, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False
                                )
                                mobjDiagnostics.AddTraceDivider("*", 3, 100, genmTraceLineColor.genmTraceLineColorBlack)
                            End If
                        End If
                End Select
            End With

        End If

' Every path, matched or not, ends here, so the exit trace pairs with the enter trace written at
' the start.
ExitProc:
        ' Errors raised while writing the exit trace are ignored, so they cannot re-enter
        ' ErrorHandler or change the result.
        On Error Resume Next

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 3, genmTraceLineColor.genmTraceLineColorBlack)
            End If
        End If

        Exit Function

ErrorHandler:
        Dim lngErrNumber As Integer
        Dim strErrDescription As String
        ' Err.Number and Err.Description are copied before any call that could reset the Err
        ' object.
        lngErrNumber = Err.Number
        strErrDescription = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNumber, strErrDescription, 0, genmTraceLineColor.genmTraceLineColorRed)
        End If
        ' The result is cleared and the method leaves through ExitProc, so no later step runs.
        IsHTMLElem_PreVer6_7 = False
        Resume ExitProc

    End Function


    ''' <summary>
    ''' Tests one candidate element against the CAction using criteria chosen by intSearchPhase, and
    ''' returns True only when every criterion of that phase matches.
    ''' </summary>
    Public Function IsHTMLElemInTableCell( _
            ByVal objHTMLElem As IHTMLElement, _
            ByRef objAction As CAction,
            ByVal intSearchPhase As Integer) As Boolean

        'NOTE - the passed Action will either contain
        'just the TagType and CellID - in which case we can figure e.g. out the CellID first, and then just check the TagType within the Cell.
        'OR - the Action will contain the TAG Type, and the TagID. In this case, we figure out e.g. the Tag first, and then make sure
        'their "higher order" container's are as expected.

        'To call this method,
        'intSearchPhase should be passed in as 1, to ONLY check for the Elem by type( potentially random)
        'intSearchPhase could then be 2 to only check for the Elem by Tag ID
        'ELSE should be called with intSearchPhase=3, checking both tag and ID - this means are because of a certain Tag ID, e.g. we fo not need to check
        'that it is within a higher order Tag

        On Error GoTo ErrorHandler

        Dim lngErrNumber As Integer
        Dim strErrDescription As String


        Const conProcName As String = "IsHTMLElemInTableCell"

        ' False is the result for Nothing arguments, a failed phase, an unknown phase and errors.
        IsHTMLElemInTableCell = False


        ' This check runs before the enter trace, so a Nothing argument leaves with only the exit
        ' trace written.
        If objHTMLElem Is Nothing Or objAction Is Nothing Then
            'better safe than sorry....
            GoTo ExitProc
        End If

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 3, genmTraceLineColor.genmTraceLineColorBlack)

                ' With tracing on, the candidate's details are logged before any check, so every
                ' candidate tried appears in the trace.
                mobjTargetBrowserHelper.LogElemDetails(objHTMLElem, System.Reflection.MethodBase.GetCurrentMethod(), "Current CANDIDATE Element:", 1)

                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                        "Search Criteria > intSearchPhase=" & intSearchPhase,
                        0, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False
                    )
            End If
        End If

        ' Phase 1 checks tag and type, and phases 2 and 3 add the name attribute.
        Select Case intSearchPhase

            ' Phase 1 ignores the name, so every element with the recorded tag and type matches;
            ' recorded tag "INPUT" with type "text" matches each text input. VB's And evaluates
            ' both sides, so GetElemAttribute runs even when the tag already differs.
            Case 1
                'Check just Tag Type for now
                'NOTE: If no Action.ElemType specified, this does NOT work!

                If UCase$(objAction.ElemTagName) = UCase$(objHTMLElem.tagName) _
                            And _
                        UCase$(objAction.ElemType) = UCase$(mobjTargetBrowserHelper.GetElemAttribute(objHTMLElem, genmElemAttribute.genmElemAttributeType, Nothing)) Then
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                "Elem MATCHED the following Action properties: ElemTagName='" & objAction.ElemTagName & "'  ElemType='" & objAction.ElemType & "'",
                                0, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False
                            )
                        End If
                    End If
                    ' The method then leaves the Select and goes to ExitProc with True.
                    IsHTMLElemInTableCell = True
                Else
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                "Elem FAILED to match the following Action properties: ElemTagName='" & objAction.ElemTagName & "'  ElemType='" & objAction.ElemType & "'",
                                0, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False
                            )
                        End If
                    End If

                    ' A phase 1 mismatch jumps to ExitProc, with the same False result as falling
                    ' out of the Select.
                    GoTo ExitProc

                End If


            ' Phase 2 also compares the name attribute with objAction.ElemName, using plain "="
            ' without UCase$, unlike the tag and type comparisons that ignore case.
            Case 2
                'Check just Tag AND Name/ID for now

                If objAction.ElemName = mobjTargetBrowserHelper.GetElemAttribute(objHTMLElem, genmElemAttribute.genmElemAttributeName, Nothing) _
                            And _
                        UCase$(objAction.ElemTagName) = UCase$(objHTMLElem.tagName) _
                            And _
                        UCase$(objAction.ElemType) = UCase$(mobjTargetBrowserHelper.GetElemAttribute(objHTMLElem, genmElemAttribute.genmElemAttributeType, Nothing)) Then

                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                "Elem MATCHED the following Action properties: ElemTagName='" & objAction.ElemTagName & "'  ElemType='" & objAction.ElemType & "'  ElemName='" & objAction.ElemName & "'",
                                0, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False
                            )
                        End If
                    End If
                    IsHTMLElemInTableCell = True
                Else
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                "Elem FAILED to match the following Action properties: ElemTagName='" & objAction.ElemTagName & "'  ElemType='" & objAction.ElemType & "'  ElemName='" & objAction.ElemName & "'",
                                0, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False
                            )
                        End If
                    End If

                    GoTo ExitProc
                End If

            ' The no-match branch of this phase does not jump; it falls out of the Select with the
            ' result still False.
            Case 3
                'EXACT same code as Case 2 - we do this to potentially consider a LEADING CHARS ONLY approach  as was done for
                'PRE 6.73 version code
                If objAction.ElemName = mobjTargetBrowserHelper.GetElemAttribute(objHTMLElem, genmElemAttribute.genmElemAttributeName, Nothing) _
                            And _
                        UCase$(objAction.ElemTagName) = UCase$(objHTMLElem.tagName) _
                            And _
                        UCase$(objAction.ElemType) = UCase$(mobjTargetBrowserHelper.GetElemAttribute(objHTMLElem, genmElemAttribute.genmElemAttributeType, Nothing)) Then

                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                "Elem MATCHED the following Action properties: ElemTagName='" & objAction.ElemTagName & "'  ElemType='" & objAction.ElemType & "'  ElemName='" & objAction.ElemName & "'",
                                0, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False
                            )
                        End If
                    End If
                    IsHTMLElemInTableCell = True
                Else
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                "Elem FAILED to match the following Action properties: ElemTagName='" & objAction.ElemTagName & "'  ElemType='" & objAction.ElemType & "'  ElemName='" & objAction.ElemName & "'",
                                0, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False
                            )
                        End If
                    End If
                End If

            ' Any other phase number leaves the result False, and no mismatch is traced.
            Case Else
                'Should NEVER happen!

        End Select

' Shared exit for all phases and for the error handler.
ExitProc:
        On Error Resume Next
        If mobjDiagnostics IsNot Nothing Then
            ' The exit trace here uses level 0, while the enter trace above used level 3.
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.genmTraceLineColorBlack)
        End If

        Exit Function

ErrorHandler:
        lngErrNumber = Err.Number
        strErrDescription = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNumber, strErrDescription, 0, genmTraceLineColor.genmTraceLineColorRed)
        End If
        ' The result is cleared so an error raised after a phase set True cannot return True.
        ' Resume ExitProc also clears the error state before the exit trace.
        IsHTMLElemInTableCell = False
        Resume ExitProc

    End Function
#End Region


    '------------------------------------------------------------------------------
    'Name: IsIEBrowser
    'Inputs:   handle to a window which the caller THINKS might be an IE window
    'Outputs:  returns TRUE only IF the Window is an IE Browser Window
    '          PASSES BACK the Main Browser Window AND the Tab Window if found
    'Revision History:
    '20100329    Fix /Enhance correctly for IE8, aka internet Explorer_Server" exists within the IEFrame as a DUMMY
    '            window, BUT NOT the one we want because it is a Parent to a certain window "Shell DocObject View", which
    '            is a parent to the "Internet Explorer_Server" window we are actually looking for
    '------------------------------------------------------------------------------

    Public Function IsIEBrowser(hwndIEServer As IntPtr, _
                            ByRef hwndIEFrameTab As IntPtr, _
                            ByRef hwndMainIEFrame As IntPtr) As Boolean

        Const conProcName As String = "IsIEBrowser"

        On Error GoTo ErrorHandler

        ' hwndParent moves up one level per step, and strParentClass holds the class name of the
        ' window being checked, starting with hwndIEServer itself.
        Dim hwndParent As IntPtr
        Dim strParentClass As String

        ' False is the default, and ExitProc uses it to decide whether the ByRef handles are
        ' cleared.
        IsIEBrowser = False

        ' A zero handle returns False at once, without tracing.
        If hwndIEServer = IntPtr.Zero Then
            GoTo ExitProc
        Else
            ' A handle that no longer names a window is rejected before its class name is
            ' requested.
            If Not mobjFTWin32.IsWindow(hwndIEServer) Then
                If Not mobjDiagnostics Is Nothing Then
                    ' Tracing in this method needs both IsTraceOn and LogHookedMsgs. With only the
                    ' trace switch on, the method writes nothing except errors.
                    If mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "IsWindow(" & Hex(hwndIEServer.ToInt32) & ") = 0 -> Return FALSE", 1, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False)
                    End If
                End If
                GoTo ExitProc
            Else
                ' The chain must start at a window of class "Internet Explorer_Server".
                strParentClass = mobjFTWin32.GetWndClassName(hwndIEServer)
                If strParentClass <> "Internet Explorer_Server" Then
                    'we may be looking at a Win2000 environment?!

                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "hwndIEServer(" & Hex(hwndIEServer.ToInt32) & ") does NOT have ClassName 'Internet Explorer_Server' -> ClassName='" & strParentClass & "' -> Return FALSE", 1, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False)
                        End If
                    End If
                    GoTo ExitProc
                Else
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "hwndIEServer (" & Hex(hwndIEServer.ToInt32) & ") ClassName = '" & strParentClass & "'", 1, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False)
                        End If
                    End If

                    ' Each level is reached by one MyGetParent call. The required chain is
                    ' Internet Explorer_Server, Shell DocObject View, TabWindowClass, Frame Tab
                    ' and then IEFrame, with no level skipped.
                    hwndParent = mobjFTWin32.MyGetParent(hwndIEServer)

                    strParentClass = mobjFTWin32.GetWndClassName(hwndParent)

                    ' The direct parent must be "Shell DocObject View"; an "Internet
                    ' Explorer_Server" window whose parent has any other class is rejected here.
                    If strParentClass <> "Shell DocObject View" Then
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                                    "Parent Window (" & Hex(hwndParent.ToInt32) & ") is NOT a 'Shell DocObject View' Window -> ClassName='" & strParentClass & "' -> Return FALSE",
                                    1, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False
                                )
                            End If
                        End If
                        GoTo ExitProc
                    Else
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Parent Window (" & Hex(hwndParent.ToInt32) & ") ClassName = '" & strParentClass & "'", 1, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False)
                            End If
                        End If

                        ' The window two levels up must be of class "TabWindowClass".
                        hwndParent = mobjFTWin32.MyGetParent(hwndParent)
                        strParentClass = mobjFTWin32.GetWndClassName(hwndParent)
                        If strParentClass <> "TabWindowClass" Then
                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Parent Window (" & Hex(hwndParent.ToInt32) & ") is NOT a 'TabWindowClass' Window -> ClassName='" & strParentClass & "' -> Return FALSE", 1, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False)
                                End If
                            End If
                            GoTo ExitProc
                        Else
                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Parent Window (" & Hex(hwndParent.ToInt32) & ") ClassName = '" & strParentClass & "'", 1, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False)
                                End If
                            End If

                            ' The window three levels up must be "Frame Tab", and this is the tab
                            ' handle passed back.
                            hwndParent = mobjFTWin32.MyGetParent(hwndParent)
                            strParentClass = mobjFTWin32.GetWndClassName(hwndParent)
                            If strParentClass <> "Frame Tab" Then
                                If Not mobjDiagnostics Is Nothing Then
                                    If mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Parent Window (" & Hex(hwndParent.ToInt32) & ") is NOT a 'Frame Tab' Window -> ClassName='" & strParentClass & "' -> Return FALSE", 1, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False)
                                    End If
                                End If
                                GoTo ExitProc
                            Else
                                ' hwndIEFrameTab is written before the IEFrame test. If that test
                                ' fails, ExitProc sets it back to zero, so a caller never gets a
                                ' tab handle with a False result.
                                hwndIEFrameTab = hwndParent
                                If Not mobjDiagnostics Is Nothing Then
                                    If mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs Then
                                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Parent Window (" & Hex(hwndParent.ToInt32) & ") ClassName = '" & strParentClass & "'", 1, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False)
                                    End If
                                End If

                                ' The window four levels up must be "IEFrame", and it becomes the
                                ' main frame handle passed back in hwndMainIEFrame.
                                hwndParent = mobjFTWin32.MyGetParent(hwndParent)
                                strParentClass = mobjFTWin32.GetWndClassName(hwndParent)
                                If strParentClass <> "IEFrame" Then
                                    If Not mobjDiagnostics Is Nothing Then
                                        If mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs Then
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Parent Window (" & Hex(hwndParent.ToInt32) & ") is NOT a 'IEFrame' Window -> ClassName='" & strParentClass & "' -> Return FALSE", 1, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False)
                                        End If
                                    End If
                                    GoTo ExitProc
                                Else
                                    hwndMainIEFrame = hwndParent
                                    If Not mobjDiagnostics Is Nothing Then
                                        If mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs Then
                                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Parent Window (" & Hex(hwndParent.ToInt32) & ") ClassName = '" & strParentClass & "'", 1, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False)
                                        End If
                                    End If

                                    ' True is set only after all five class names matched and both
                                    ' ByRef handles were filled.
                                    IsIEBrowser = True
                                End If
                            End If

                        End If

                    End If

                End If

            End If
        End If


' Shared exit for success, every rejection and errors.
ExitProc:
        On Error Resume Next

        ' On any False result both ByRef handles are zeroed, overwriting whatever the caller
        ' passed in; on True they keep the handles found above. If the chain stops at
        ' "TabWindowClass", both come back as IntPtr.Zero.
        If Not IsIEBrowser Then
            hwndIEFrameTab = IntPtr.Zero
            hwndMainIEFrame = IntPtr.Zero
        End If
        Exit Function

ErrorHandler:
        Dim lngErrNumber As Integer
        Dim strErrDescription As String

        ' The error number and description are captured before tracing, so the values logged are
        ' the ones that sent control here.
        lngErrNumber = Err.Number
        strErrDescription = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNumber, strErrDescription, 0, genmTraceLineColor.genmTraceLineColorRed)
        End If
        ' As in the two methods above, an error here ends the walk and goes straight to ExitProc.
        ' IsIEBrowser is set True only as the last step, so the result is False.
        GoTo ExitProc

    End Function

End Class
