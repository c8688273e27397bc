' Builds a readable, one-line description of a single extended property of this action for
' display, reading its values from mobjExtendedProperties. The caller passes a property key
' (ROWTYPE, COLTYPE, SEARCHSTRING, TYPE, DATA or ROWPOS), and the method maps the stored enum
' codes and values to text. Some keys read companion properties, such as ROWNUM, COLNUM, BEHAVIOR,
' KEYBOARD or COLPOS. Errors are traced and skipped rather than raised, so the caller always gets
' a string back.
Option Strict Off
Option Explicit On

Imports FTCollection
Imports MiraRex
Imports JalriRel
Imports EvlaRo
Imports FTEncryption
Imports GalvoTra
Imports CyleNo
Imports ZenveRel
Imports ZenviZa
Imports FTTimer
Imports FTWin32
Imports System.Drawing
Imports System.Windows.Forms
Imports ZallaVel

Partial Public Class CAction

#Region "Properties"
#End Region

#Region "Events"


#End Region

#Region "Methods"

	''' <summary>
	''' An unknown key, or an enum value that no inner Case matches, leaves the result at the empty
	''' string set below. For example, ROWTYPE = genmMoveHighlightUp with ROWNUM 3 gives "Move Up:
	''' 3".
	''' </summary>
	Public Function FriendlyPropertyStr(ByVal strExtProp As String) As String
		On Error GoTo ErrorHandler

		FriendlyPropertyStr = ""

		With mobjExtendedProperties
			Select Case strExtProp
				Case "ROWTYPE"
					' ROWTYPE and COLTYPE share the genmMoveHighlight enum, but each branch
					' handles only its own members, so a column value stored under ROWTYPE yields
					' "".
					Select Case CType(.Value("ROWTYPE"), genmMoveHighlight)
						Case genmMoveHighlight.genmMoveHighlightSame
							FriendlyPropertyStr = "Same Row"
						Case genmMoveHighlight.genmMoveHighlightFirstRow
							FriendlyPropertyStr = "Move to First Row"
						Case genmMoveHighlight.genmMoveHighlightLastRow
							FriendlyPropertyStr = "Move to Last Row"
						Case genmMoveHighlight.genmMoveHighlightUp
							FriendlyPropertyStr = "Move Up: " & CStr(.Value("ROWNUM"))
						Case genmMoveHighlight.genmMoveHighlightDown
							FriendlyPropertyStr = "Move Down: " & CStr(.Value("ROWNUM"))
					End Select
				Case "COLTYPE"
					Select Case CType(.Value("COLTYPE"), genmMoveHighlight)
						Case genmMoveHighlight.genmMoveHighlightSame
							FriendlyPropertyStr = "Same Column"
						Case genmMoveHighlight.genmMoveHighlightFirstCol
							FriendlyPropertyStr = "Move to First Column"
						Case genmMoveHighlight.genmMoveHighlightLastCol
							FriendlyPropertyStr = "Move to Last Column"
						Case genmMoveHighlight.genmMoveHighlightLeft
							FriendlyPropertyStr = "Move Left: " & CStr(.Value("COLNUM"))
						Case genmMoveHighlight.genmMoveHighlightRight
							FriendlyPropertyStr = "Move Right: " & CStr(.Value("COLNUM"))
					End Select
				Case "SEARCHSTRING"
					FriendlyPropertyStr = "Search for:  " & CStr(.Value("SEARCHSTRING"))
				Case "TYPE"
					Dim strBehavior As String = ""
					' Only the presence of MULTISELECT is checked, not its value. Without it,
					' BEHAVIOR is ignored and the wording is always "Select".
					If Not .PropertyExists("MULTISELECT") Then
						strBehavior = "Select"
					Else
						Select Case CType(.Value("BEHAVIOR"), genmSelectItemBehavior)
							Case genmSelectItemBehavior.genmSelectItemBehaviorSelect : strBehavior = "Select" 'multi-select only
							Case genmSelectItemBehavior.genmSelectItemBehaviorDeselect : strBehavior = "Deselect" 'multi-select only
							Case genmSelectItemBehavior.genmSelectItemBehaviorToggleSelection : strBehavior = "Toggle selection of" 'multi-select only
							Case genmSelectItemBehavior.genmSelectItemBehaviorGoTo : strBehavior = "Go to"
						End Select
					End If

					' Example: with no MULTISELECT and TYPE = genmSelectItemNext, the result is
					' "Select the next item.". Any TYPE value not listed falls to "the target
					' item."
					Select Case CType(.Value("TYPE"), genmSelectItem)
						Case genmSelectItem.genmSelectItemFirst : FriendlyPropertyStr = strBehavior & " the first item."
						Case genmSelectItem.genmSelectItemLast : FriendlyPropertyStr = strBehavior & " the last item."
						Case genmSelectItem.genmSelectItemNext : FriendlyPropertyStr = strBehavior & " the next item."
						Case genmSelectItem.genmSelectItemPrevious : FriendlyPropertyStr = strBehavior & " the previous item."
						Case genmSelectItem.genmSelectItemSpecific : FriendlyPropertyStr = strBehavior & " a specific item:  " & mobjFTWin32.QuoteWrap(CStr(.Value("SPECIFICITEM")), True)
						Case Else : FriendlyPropertyStr = strBehavior & " the target item."
					End Select
				' Assembles "Data (<behavior>, <speed>):  <text>". For example, Append with
				' override Default, keyboard Fast, ENCRYPTED false and DATA "abc" gives "Data
				' (Append, Fast):  abc".
				Case "DATA"
					FriendlyPropertyStr = "Data ("
					Select Case CType(.Value("BEHAVIOR"), genmSendBehavior)
						Case genmSendBehavior.genmSendBehaviorReplace : FriendlyPropertyStr &= "Overwrite"
						Case genmSendBehavior.genmSendBehaviorAppend : FriendlyPropertyStr &= "Append"
						Case genmSendBehavior.genmSendBehaviorPrepend : FriendlyPropertyStr &= "Insert At Beginning"
						Case genmSendBehavior.genmSendBehaviorRowInsert : FriendlyPropertyStr &= "None" 'SEND to Rows
					End Select

					' The KEYBOARD speed is read only when the override is Default. Auto and
					' Slowest replace it with their own label.
					Select Case CType(.Value("KEYBOARDOVERRIDE"), genmSendKeyboardOverride)
						Case genmSendKeyboardOverride.genmSendKeyboardOverrideDefault
							Select Case CType(.Value("KEYBOARD"), genmSendKeyboard)
								Case genmSendKeyboard.genmSendKeyboardBypass : FriendlyPropertyStr &= ", Bypass Keyboard"
								Case genmSendKeyboard.genmSendKeyboardVeryFast : FriendlyPropertyStr &= ", Very Fast"
								Case genmSendKeyboard.genmSendKeyboardFast : FriendlyPropertyStr &= ", Fast"
								Case genmSendKeyboard.genmSendKeyboardMedium : FriendlyPropertyStr &= ", Medium"
								Case genmSendKeyboard.genmSendKeyboardSlow : FriendlyPropertyStr &= ", Slow"
								Case genmSendKeyboard.genmSendKeyboardVerySlow : FriendlyPropertyStr &= ", Very Slow"
							End Select
						Case genmSendKeyboardOverride.genmSendKeyboardOverrideAuto : FriendlyPropertyStr &= ", Auto"
						Case genmSendKeyboardOverride.genmSendKeyboardOverrideSlowest : FriendlyPropertyStr &= ", Slowest"
					End Select

					FriendlyPropertyStr &= "):  "
					' Encrypted data is masked, so the stored DATA value never reaches the
					' description.
					If CBool(.Value("ENCRYPTED")) Then
						FriendlyPropertyStr &= "*** Encrypted ***"
					Else
						FriendlyPropertyStr &= CStr(.Value("DATA"))
					End If
				Case "ROWPOS"
					' The ROWPOS key also reads COLPOS, since the position is shown as a row and
					' column pair.
					FriendlyPropertyStr = "Row " & CStr(.Value("ROWPOS")) & ", Column " & CStr(.Value("COLPOS"))
			End Select
		End With

		Exit Function

' Errors are logged only when a diagnostics object exists and tracing is on. Otherwise they are
' silently ignored.
ErrorHandler:
		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'", 0, 0, False, genmTraceLineColor.genmTraceLineColorDefault, True, False)
		End If
		' Resume Next carries on after the statement that failed, so the function can return a
		' partly built string, such as "Data (" with no closing text.
		Resume Next
	End Function

#End Region

End Class
