' Decides whether a live MSHTML element is the element that a recorded script action targets,
' returning True only when every check it runs agrees. The checks run in a fixed order: tag name
' (when requested), element ID, caption, then element type, and the first failure jumps to
' BlockExit with the result still False. How the ID and caption are compared is chosen per action
' through its ExtProp values, which can turn a check off or compare only a number of leading or
' trailing characters. Every comparison ignores case, and trace output goes to mobjDiagnostics
' only when it exists and tracing is on, so tracing never changes the result.
Imports System.Reflection
Imports MeltaRia
Imports GalvoTra

Partial Public Class CTarget_Browser
	Implements IDisposable

#Region "Private Declarations"


#End Region

#Region "IsHTMLElem"


	''' <summary>
	''' Returns True only if objHTMLElem passes the tag, ID, caption and type checks against
	''' objAction; blnRequireTagName adds the tag check, and passing False for
	''' blnUseElemIDValidation skips the ID check entirely. Any runtime error, for example from
	''' reading COM properties or converting ExtProp values, ends in ErrHandler and yields False.
	''' </summary>
	Public Function IsHTMLElem(ByVal objHTMLElem As mshtml.IHTMLElement, _
								ByRef objAction As FTScriptProject.CAction, _
								ByVal blnRequireTagName As Boolean, _
								Optional ByVal blnUseElemIDValidation As Boolean = True _
								) As Boolean

		Dim enmElemIDValidation As genmElemIDValidation
		Dim enmElemCaptionValidation As genmElemCaptionValidation
		Dim strElemID As String = ""
		Dim strTargetElemID As String = ""
		Dim strElemCaption As String = ""
		Dim strTargetElemCaption As String = ""
		Dim strElemTagName As String = ""
		Dim strElemType As String = ""
		' The strOrig variables keep the full values before Left or Right shortens them; they are
		' used only in trace messages, so the log shows both the shortened and the original
		' strings.
		Dim strOrigElemID As String = ""
		Dim strOrigTargetElemID As String = ""
		Dim blnValidateCaption As Boolean
		Dim strOrigElemCaption As String = ""
		Dim strOrigTargetElemCaption As String = ""

		' Runtime errors from here on go to ErrHandler, which resumes at BlockExit instead of
		' propagating to the caller.
		On Error GoTo ErrHandler

		' Starting at False means every GoTo BlockExit below returns False without setting the
		' result again.
		IsHTMLElem = False

		' Both operands of Or are evaluated, which is harmless here because each is only compared
		' with Nothing.
		If objHTMLElem Is Nothing Or objAction Is Nothing Then
			GoTo BlockExit
		End If

		'Make sure that the browser has the same Tag Name as the object
		If blnRequireTagName Then

			' UCase on both sides makes the tag comparison case-insensitive, so a recorded 'input'
			' matches an element reporting 'INPUT'.
			strElemTagName = objHTMLElem.tagName

			If UCase(objAction.ElemTagName) <> UCase(strElemTagName) Then
				If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
					mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "TagName does NOT match -> Elem TagName('" & strElemTagName & "') -> Target TagName('" & _
												objAction.ElemTagName & "') -> Return False")
				End If

				GoTo BlockExit
			Else
				If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
					mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Elem TagName('" & strElemTagName & "') MATCHES Target TagName('" & _
												objAction.ElemTagName & "')!!")
				End If
			End If

		End If

        ' With blnUseElemIDValidation False, the whole ID block is skipped and the element passes
        ' this stage, which is logged in the Else branch.
        If blnUseElemIDValidation Then
            ' blnCompleteMisMatch is True when the ID comparison below must run; it starts False,
            ' so an ELEM_ID_VALIDATION value not listed in the Select Case skips the comparison
            ' and counts as a match.
            Dim blnCompleteMisMatch As Boolean = False
            strElemID = objHTMLElem.id
            strTargetElemID = objAction.ElemID

            ' Without an ELEM_ID_VALIDATION property the action falls back to comparing the whole
            ' ID (see the Else branch).
            If objAction.ExtProp.PropertyExists("ELEM_ID_VALIDATION") Then
                ' If the stored value cannot be cast to genmElemIDValidation, the error goes to
                ' ErrHandler and the method returns False.
                enmElemIDValidation = DirectCast(objAction.ExtProp.Value("ELEM_ID_VALIDATION"), genmElemIDValidation)

                Select Case enmElemIDValidation
                    Case genmElemIDValidation.elidNone
                        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, enmElemIDValidation.ToString & " -> Consider it a MATCH! -> Elem ID('" & strOrigElemID & "') -> Target Elem ID('" & strElemID & "')")
                        End If

                        blnCompleteMisMatch = False

                    ' Only the first ELEM_ID_LEADING_CHARS characters of both IDs are kept, so the
                    ' comparison below ignores the rest. Example with 4: 'btnSave_12' and
                    ' 'BTNSAVE_99' become 'btnS' and 'BTNS', which match once upper-cased.
                    Case genmElemIDValidation.elidLeadingCharMatch

                        strOrigElemID = strElemID
                        strOrigTargetElemID = strTargetElemID
                        ' Left returns the whole string when the count exceeds its length, so an
                        ' ID shorter than the count is compared in full; a negative count raises
                        ' an error and the method returns False.
                        strElemID = Left(strElemID, objAction.ExtProp.Value("ELEM_ID_LEADING_CHARS"))
                        strTargetElemID = Left(strTargetElemID, objAction.ExtProp.Value("ELEM_ID_LEADING_CHARS"))

                        blnCompleteMisMatch = True

                    ' Only the last ELEM_ID_TRAILING_CHARS characters are compared. Example with
                    ' 2: 'row_12' and 'item_12' both become '12' and match, while 'row_12' and
                    ' 'row_13' give '12' and '13' and fail.
                    Case genmElemIDValidation.elidTrailingCharMatch

                        strOrigElemID = strElemID
                        strOrigTargetElemID = strTargetElemID
                        strElemID = Right(strElemID, objAction.ExtProp.Value("ELEM_ID_TRAILING_CHARS"))
                        strTargetElemID = Right(strTargetElemID, objAction.ExtProp.Value("ELEM_ID_TRAILING_CHARS"))

                        blnCompleteMisMatch = True

                    ' The untrimmed IDs go to the comparison below as they are.
                    Case genmElemIDValidation.elidCompleteMatch

                        blnCompleteMisMatch = True

                    ' elidDoNotValidate and elidNone both leave the comparison off and treat the
                    ' ID as matching.
                    Case genmElemIDValidation.elidDoNotValidate

                        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, enmElemIDValidation.ToString & " -> Considered a MATCH! -> Elem ID('" & objHTMLElem.id & "' -> Target Elem ID('" & objAction.ElemID & "')")
                        End If

                        blnCompleteMisMatch = False

                End Select
            Else
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "gstrEP_ELEM_ID_VALIDATION does NOT exist -> Apply Complete Match for Elem ID")
                End If

                blnCompleteMisMatch = True

            End If

            'At this point we need to either compare the complete Elem ID strings to see if they match OR,
            'if there is a mismatch of either Leading or Trailing characters to see if IGNORING those non-matching 
            'characters they are identical
            If blnCompleteMisMatch Then

                ' Compares the possibly shortened IDs without regard to case; a mismatch ends the
                ' method with False after the optional trace.
                If UCase(strTargetElemID) <> UCase(strElemID) Then
                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                        ' The trace message depends on the mode, and the missing-property case is
                        ' logged as a complete match because that is the rule applied to it.
                        If objAction.ExtProp.PropertyExists("ELEM_ID_VALIDATION") Then
                            Select Case enmElemIDValidation
                                Case genmElemIDValidation.elidCompleteMatch
                                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, enmElemIDValidation.ToString & " -> ID does NOT match -> Elem ID('" & strElemID & "') -> Target ID('" & _
                                                                                                strTargetElemID & "') -> Return False")

                                Case genmElemIDValidation.elidLeadingCharMatch
                                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, enmElemIDValidation.ToString & " -> ID does NOT match -> Elem ID('" & strElemID & "') -> Target ID('" & _
                                                                                                strTargetElemID & "') -> Orig Elem ID ('" & strOrigElemID & "') -> Orig Target ID ('" & strOrigTargetElemID & "')" & _
                                                                                                " -> Return False")

                                Case genmElemIDValidation.elidTrailingCharMatch
                                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, enmElemIDValidation.ToString & " -> ID does NOT match -> Elem ID('" & strElemID & "') -> Target ID('" & _
                                                                                                strTargetElemID & "') -> Orig Elem ID ('" & strOrigElemID & "') -> Orig Target ID ('" & strOrigTargetElemID & "')" & _
                                                                                                " -> Return False")
                            End Select
                        Else
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "CompleteMatch -> ID does NOT match -> Elem ID('" & strElemID & "') -> Target ID('" & _
                                strTargetElemID & "') -> Return False")
                        End If

                    End If

                    GoTo BlockExit
                Else
                    ' On a match control falls through to the caption checks; only the trace text
                    ' differs by mode here.
                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                        If objAction.ExtProp.PropertyExists("ELEM_ID_VALIDATION") Then
                            Select Case enmElemIDValidation
                                Case genmElemIDValidation.elidCompleteMatch
                                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, enmElemIDValidation.ToString & " -> ID MATCHES -> Elem ID('" & strElemID & "') -> Target ID('" & _
                                                                                                strTargetElemID & "')")

                                Case genmElemIDValidation.elidLeadingCharMatch
                                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, enmElemIDValidation.ToString & " -> ID MATCHES -> Elem ID('" & strElemID & "') -> Target ID('" & _
                                                                                                strTargetElemID & "')" & " -> Orig Elem ID ('" & strOrigElemID & "') -> Orig Target ID ('" & strOrigTargetElemID & "')")

                                Case genmElemIDValidation.elidTrailingCharMatch
                                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, enmElemIDValidation.ToString & " -> ID MATCHES -> Elem ID('" & strElemID & "') -> Target ID('" & _
                                                                                                strTargetElemID & "')" & " -> Orig Elem ID ('" & strOrigElemID & "') -> Orig Target ID ('" & strOrigTargetElemID & "')")

                            End Select
                        Else
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "CompleteMatch -> ID MATCHES -> Elem ID('" & strElemID & "') -> Target ID('" & _
                                strTargetElemID & "')")

                        End If
                    End If
                End If

            End If

        Else
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Do NOT validate Elem ID" & " -> Considered a MATCH -> Elem ID('" & objHTMLElem.id & "') -> Target Elem ID('" & objAction.ElemID & "')")
            End If
        End If


        '---Compare the caption(s)---
        blnValidateCaption = False
        ' The caption check runs for every call; nothing earlier can skip it.
        strElemCaption = mobjTargetBrowserHelper.GetElemCaption(objHTMLElem)
        ' The recorded caption is passed through mobjEngine_Tokens.TranslateEntireString first, so
        ' the element's caption is compared with the translated form, not the raw stored text.
        strTargetElemCaption = mobjEngine_Tokens.TranslateEntireString(objAction.Caption, False)

        ' Unlike ELEM_ID_VALIDATION, this property is read without a PropertyExists check; any
        ' error raised here ends the method with False through ErrHandler.
        enmElemCaptionValidation = DirectCast(objAction.ExtProp.Value("ELEM_CAPTION_VALIDATION"), genmElemCaptionValidation)

        Select Case enmElemCaptionValidation

            ' celcNone and celcDoNotValidate both leave blnValidateCaption False, as does any
            ' value not listed, so the caption counts as matching.
            Case genmElemCaptionValidation.celcNone
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, enmElemCaptionValidation.ToString & " -> Considered a MATCH! -> Elem Caption('" & strElemCaption & "' -> Target Elem Caption('" & strTargetElemCaption & "')")
                End If

                blnValidateCaption = False

            Case genmElemCaptionValidation.celcDoNotValidate
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, enmElemCaptionValidation.ToString & " -> Consider it a MATCH! -> Elem Caption('" & strElemCaption & "') -> Target Elem Caption('" & strTargetElemCaption & "')")
                End If

                blnValidateCaption = False

            Case genmElemCaptionValidation.celcCompleteMatch
                blnValidateCaption = True

            ' Works like the ID leading-character mode. Example with 3: 'Submit order' and
            ' 'SUBMIT' become 'Sub' and 'SUB' and match.
            Case genmElemCaptionValidation.celcLeadingCharMatch

                strOrigElemCaption = strElemCaption
                strOrigTargetElemCaption = strTargetElemCaption
                strElemCaption = Left(strElemCaption, objAction.ExtProp.Value("ELEM_CAPTION_LEADING_CHARS"))
                strTargetElemCaption = Left(strTargetElemCaption, objAction.ExtProp.Value("ELEM_CAPTION_LEADING_CHARS"))

                blnValidateCaption = True

            ' Keeps only the last ELEM_CAPTION_TRAILING_CHARS characters. Example with 5: 'Save
            ' Changes' and 'Discard Changes' both end in 'anges' and match.
            Case genmElemCaptionValidation.celcTrailingCharMatch

                strOrigElemCaption = strElemCaption
                strOrigTargetElemCaption = strTargetElemCaption
                strElemCaption = Right(strElemCaption, objAction.ExtProp.Value("ELEM_CAPTION_TRAILING_CHARS"))
                strTargetElemCaption = Right(strTargetElemCaption, objAction.ExtProp.Value("ELEM_CAPTION_TRAILING_CHARS"))

                blnValidateCaption = True

        End Select

        If blnValidateCaption Then
            ' A case-insensitive mismatch of the possibly shortened captions ends the method with
            ' False; the trace only reports which mode failed.
            If UCase(strTargetElemCaption) <> UCase(strElemCaption) Then
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    Select Case enmElemCaptionValidation
                        Case genmElemCaptionValidation.celcCompleteMatch
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, enmElemCaptionValidation.ToString & " -> Caption does NOT match -> Elem Caption('" & strElemCaption & "') -> Target Caption('" & _
                                                                                        strTargetElemCaption & "') -> Return False")

                        Case genmElemCaptionValidation.celcLeadingCharMatch
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, enmElemCaptionValidation.ToString & " -> Caption does NOT match -> Elem Caption('" & strElemCaption & "') -> Target Caption('" & _
                                                                                        strTargetElemCaption & "') -> Orig Elem Caption ('" & strOrigElemCaption & "') -> Orig Target Caption ('" & strOrigTargetElemCaption & "')" & _
                                                                                        " -> Return False")

                        Case genmElemCaptionValidation.celcTrailingCharMatch
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, enmElemCaptionValidation.ToString & " -> Caption does NOT match -> Elem Caption('" & strElemCaption & "') -> Target Caption('" & _
                                                                                        strTargetElemCaption & "') -> Orig Elem Caption ('" & strOrigElemCaption & "') -> Orig Target Caption ('" & strOrigTargetElemCaption & "')" & _
                                                                                        " -> Return False")

                    End Select

                End If

                GoTo BlockExit
            Else
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    Select Case enmElemCaptionValidation
                        Case genmElemCaptionValidation.celcCompleteMatch
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "CompleteMatch -> Caption MATCHES -> Elem Caption('" & strElemCaption & "') -> Target Caption('" & _
                                                        strTargetElemCaption & "')")

                        Case genmElemCaptionValidation.celcLeadingCharMatch
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "LeadingCharMatch -> Caption MATCHES -> Elem Caption('" & strElemCaption & "') -> Target Caption('" & _
                                                        strTargetElemCaption & "') -> Orig Elem Caption ('" & strOrigElemCaption & "') -> Orig Target Caption ('" & strOrigTargetElemCaption & "')")

                        Case genmElemCaptionValidation.celcTrailingCharMatch
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "TrailingCharMatch -> Caption MATCHES -> Elem Caption('" & strElemCaption & "') -> Target Caption('" & _
                                                        strTargetElemCaption & "') -> Orig Elem Caption ('" & strOrigElemCaption & "') -> Orig Target Caption ('" & strOrigTargetElemCaption & "')")

                    End Select
                End If
            End If
        End If
        '---End Capion Validation Checks---

		'Element Type 
		If objAction.ElemType = "" Then
			' A blank target type turns the type check off, so only the tag, ID and caption checks
			' decide the result.
			If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
				mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Target Elem TYPE is BLANK -> Considered a MATCH")
			End If
		Else
			'Get HTML Element's Type
			mobjTargetBrowserHelper.GetElemAttribute(objHTMLElem, genmElemAttribute.geaType, strElemType)

			' The comparison ignores case, so 'Text' matches 'text'; a mismatch returns False.
			If UCase(objAction.ElemType) <> UCase(strElemType) Then
				If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
					mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Elem TYPE does NOT match -> Elem TYPE('" & strElemType & "') -> Target TYPE('" & _
											objAction.ElemType & "') -> Return False")
				End If

				GoTo BlockExit
			Else
				If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
					mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Elem TYPE MATCHES -> Elem TYPE('" & strElemType & "') -> Target TYPE('" & objAction.ElemType & "')!!")
				End If
			End If

		End If

		' This point is reached only after every enabled check has passed.
		If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
			mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Elem MATCHES All required properties of the Target Elem -> Return True")
		End If

		' This is the only place the result becomes True.
		IsHTMLElem = True

	' The shared exit for both success and failure; On Error Resume Next keeps any error raised
	' while leaving from re-entering ErrHandler.
	BlockExit:
		On Error Resume Next
		Exit Function

	' Reached through On Error GoTo when a runtime error occurs anywhere after the handler is
	' installed.
	ErrHandler:
		Dim lngErrNumber As Integer
		Dim strErrDescription As String

		' Err is copied into locals first so the values passed to AddTraceErr stay intact even if
		' the diagnostics code changes the Err object.
		lngErrNumber = Err.Number
		strErrDescription = Err.Description

		' The error is only recorded when tracing is on; otherwise it is dropped and the caller
		' just sees False.
		If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
			mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription)
		End If
		' Resume BlockExit skips the remaining checks after an error, so the result stays False.
		Resume BlockExit
	End Function

#End Region

End Class
