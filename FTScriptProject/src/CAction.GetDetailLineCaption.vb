' Builds the readable text for one numbered detail line of a script action, the text shown under
' the action when a script is listed. GetDetailLineCaption first looks for a CTRLKEYTYPE extended
' property and, when it is present, answers with a control-key description taken from a freshly
' built CHllapiCtrlKeyDefs table. Otherwise it branches on mvenmActionType and then on
' intDetailLineNo, reading settings from mobjExtendedProperties and from class fields such as
' mstrCaption, mvenmTargetTechnology, mstrNotes and the caption-check fields. Each branch builds
' its sentence in strTemp by appending fixed phrases to stored values, and a line number or action
' type with no branch returns an empty string. Tracing through mobjDiagnostics wraps the work, a
' runtime error in any conversion jumps to PROC_ERR, and Option Strict Off is what lets the Object
' values read from the properties be compared with enum members and converted implicitly
' throughout.
Option Strict Off
Option Explicit On

Imports System.Text
Imports VB = Microsoft.VisualBasic
Imports JalriRel
Imports EvlaRo
Imports MiraRex
Imports GalvoTra
Imports LansaVik
Imports FTWin32.modWin32
Imports FTWin32
Imports FTWin32.StringExtensions


Partial Public Class CAction

    Public Function GetDetailLineCaption(ByVal intDetailLineNo As Integer) As String

        ' Numeric form of CTRLKEYTYPE, used only to choose between the two key tables; it stays 0
        ' when the stored value is not numeric, which routes the lookup to the standard table.
        Dim lngPropStringValue As Integer

        ' Accumulates the caption. Because it starts as an empty string, every unhandled action
        ' type or line number returns an empty string rather than Nothing.
        Dim strTemp As String = ""

        ' Key-definition table, built only on the CTRLKEYTYPE path; PROC_EXIT drops the reference,
        ' so the table lives for one call only.
        Dim objTempCtrlKeyDefs As CHllapiCtrlKeyDefs

        ' Single definition returned by the table lookup; the code treats a Nothing result as no
        ' match and leaves the caption empty.
        Dim objTempCtrlKeyDef As CHllapiCtrlKeyDef

        ' The CBool, CInt, CDbl and CLng calls below convert stored property values, and a value
        ' that cannot be converted raises a runtime error; this handler sends every such error to
        ' PROC_ERR instead of letting it reach the caller.
        On Error GoTo PROC_ERR

        ' Tracing is optional: mobjDiagnostics may be Nothing, and even when it is present the
        ' entry and parameter items are recorded only while IsTraceOn is true, so the trace
        ' strings are built only then.
        If Not mobjDiagnostics Is Nothing Then
            With mobjDiagnostics
                If .IsTraceOn Then
                    .AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Inbound Params -> (intDetailLineNo=" & intDetailLineNo.ToString & ")")
                    ' The action type is logged too, because it decides which branch below builds
                    ' the caption.
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Action Type -> (mvenmActionType=" & mvenmActionType.ToString & ")")
                End If
            End With
        End If

        ' A CTRLKEYTYPE property takes precedence over the action type. Any action carrying it is
        ' described as a key press, and intDetailLineNo is not consulted on this path, so every
        ' line number gets the same text.
        If mobjExtendedProperties.PropertyExists("CTRLKEYTYPE") Then
            Dim strPropStringValue As String = CStr(mobjExtendedProperties.Value("CTRLKEYTYPE"))
            ' IsNumeric guards this CInt so that a non-numeric value does not fail here. Such a
            ' value leaves lngPropStringValue at 0 and falls into the standard-table branch, where
            ' the direct CInt of the same property raises an error that ends at PROC_ERR.
            If IsNumeric(strPropStringValue) Then
                lngPropStringValue = CInt(strPropStringValue)
            End If
            ' Values above 4000 are looked up as genmTandemCtrlKeyType members in the Tandem
            ' table, and all others as genmCtrlKeyType members in the standard table. For example,
            ' a stored 4012 takes this branch, while 13 or a non-numeric value takes the Else
            ' branch.
            If lngPropStringValue > 4000 Then
                objTempCtrlKeyDefs = New CHllapiCtrlKeyDefs
                ' The table is set up on this new instance before the lookup on the next step
                ' reads from it, so the two calls must stay in this order; genmEmulatorType_ALL is
                ' passed instead of a single emulator type.
                objTempCtrlKeyDefs.SetUpTandemHllapiCtrlKeyDefs(genmEmulatorType.genmEmulatorType_ALL)
                ' The enum value is converted again from the raw property, not taken from
                ' lngPropStringValue, and is then cast to genmTandemCtrlKeyType for the lookup.
                objTempCtrlKeyDef = objTempCtrlKeyDefs.GetTandemCtrlKeyDefFromEnum(CType(CInt(mobjExtendedProperties.Value("CTRLKEYTYPE")), genmTandemCtrlKeyType))
                ' A Nothing result skips the description entirely, so the caption stays empty.
                If Not objTempCtrlKeyDef Is Nothing Then
                    strTemp = objTempCtrlKeyDef.CtrlKeyDescription
                    ' An empty CtrlKeyDescription falls back to a sentence built from CtrlKeyName.
                    ' For a definition named Reset that has no description, the caption becomes
                    ' 'Send the Reset key to the emulator session.'
                    If strTemp = "" Then
                        strTemp = "Send the " & objTempCtrlKeyDef.CtrlKeyName & " key to the emulator session."
                    End If
                End If
            Else
                ' Standard path: the same build, set-up and lookup sequence as the branch above,
                ' but using SetupHllapiCtrlKeyDefs and GetCtrlKeyDefFromEnum with a
                ' genmCtrlKeyType cast.
                objTempCtrlKeyDefs = New CHllapiCtrlKeyDefs
                objTempCtrlKeyDefs.SetupHllapiCtrlKeyDefs(genmEmulatorType.genmEmulatorType_ALL)
                ' Unlike the guarded check earlier, this CInt is applied to the raw property, so a
                ' non-numeric CTRLKEYTYPE raises an error here and the function ends through
                ' PROC_ERR.
                objTempCtrlKeyDef = objTempCtrlKeyDefs.GetCtrlKeyDefFromEnum(CType(CInt(mobjExtendedProperties.Value("CTRLKEYTYPE")), genmCtrlKeyType))
                If Not objTempCtrlKeyDef Is Nothing Then
                    strTemp = objTempCtrlKeyDef.CtrlKeyDescription
                    ' Same fallback as for the other table: a blank description becomes 'Send the
                    ' <name> key to the emulator session.'
                    If strTemp = "" Then
                        strTemp = "Send the " & objTempCtrlKeyDef.CtrlKeyName & " key to the emulator session."
                    End If
                End If
            End If
        Else

            ' Each Case below formats one action type, and a type with no Case leaves strTemp
            ' empty. Within a Case, the nested Select on intDetailLineNo decides which numbered
            ' line is being described.
            Select Case mvenmActionType

                ' Example: SHEETPOSITION set to genmExcelSheetPosition_END_OF_WORKBOOK with
                ' SHEETNAME Totals gives 'Add a sheet as the last sheet:  Totals'. A position that
                ' matches none of the five members adds no phrase, which gives 'Add a sheet:
                ' Totals'.
                Case genmAction.genmActionExcelAddSheets
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Add a sheet"
                            With mobjExtendedProperties
                                ' The stored Object is compared directly with enum members, which
                                ' relies on Option Strict Off for the implicit conversion.
                                Select Case .Value("SHEETPOSITION")
                                    Case genmExcelSheetPosition.genmExcelSheetPosition_END_OF_WORKBOOK
                                        strTemp = strTemp & " as the last sheet"
                                    Case genmExcelSheetPosition.genmExcelSheetPosition_BEGINNING_OF_WORKBOOK
                                        strTemp = strTemp & " as the first sheet"
                                    Case genmExcelSheetPosition.genmExcelSheetPosition_AFTER_ACTIVE_SHEET
                                        strTemp = strTemp & " after the active sheet"
                                    Case genmExcelSheetPosition.genmExcelSheetPosition_BEFORE_ACTIVE_SHEET
                                        strTemp = strTemp & " before the active sheet"
                                    Case genmExcelSheetPosition.genmExcelSheetPosition_AT_CHOOSEN_SHEET
                                        strTemp = strTemp & " at a specific position"
                                End Select
                                ' SHEETNAME is appended after the position phrase in every case,
                                ' including when no position phrase matched.
                                strTemp = strTemp & ":  " & CStr(.Value("SHEETNAME"))
                            End With
                    End Select

                Case genmAction.genmActionExcelArrangeWorkbookWindows
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                Select Case .Value("ARRANGESTYLE")
                                    Case genmArrangeWorkbookStyle.genmArrangeWorkbookStyle_VERTICAL
                                        strTemp = "Arrange the workbook windows vertically."
                                    Case genmArrangeWorkbookStyle.genmArrangeWorkbookStyle_HORIZONTAL
                                        strTemp = "Arrange the workbook windows horizontally."
                                    Case genmArrangeWorkbookStyle.genmArrangeWorkbookStyle_TILED
                                        strTemp = "Tile the workbook windows."
                                    Case genmArrangeWorkbookStyle.genmArrangeWorkbookStyle_CASCADE
                                        strTemp = "Cascade the workbook windows."
                                    Case Else
                                        strTemp = "Arrange the workbook windows."
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionClearAsciiField
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' The code is shown exactly as stored, with no check that it is
                                ' numeric.
                                strTemp = "Ascii Code:  " & CStr(.Value("ASCIICODE"))
                            End With
                    End Select

                Case genmAction.genmActionClearBoxData
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' BORDERSIZE is inserted as stored, so a value of 5 gives 'Add a 5
                                ' pixel border around the image.'
                                strTemp = "Add a " & CStr(.Value("BORDERSIZE")) & " pixel border around the image."
                            End With
                    End Select

                Case genmAction.genmActionDisplayBox
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' The prefix ends with a space so that a colour phrase can be
                                ' appended directly, as in 'Display a red colored'.
                                strTemp = "Display a "
                                Select Case .Value("BOXCOLOR")
                                    Case genmBoxColor.genmBoxColor_MAROON
                                        strTemp = strTemp & "maroon colored"
                                    Case genmBoxColor.genmBoxColor_RED
                                        strTemp = strTemp & "red colored"
                                    Case genmBoxColor.genmBoxColor_ORANGE
                                        strTemp = strTemp & "orange colored"
                                    Case genmBoxColor.genmBoxColor_GOLD
                                        strTemp = strTemp & "gold colored"
                                    Case genmBoxColor.genmBoxColor_YELLOW
                                        strTemp = strTemp & "yellow colored"
                                    Case genmBoxColor.genmBoxColor_LIME
                                        strTemp = strTemp & "lime colored"
                                    Case genmBoxColor.genmBoxColor_GREEN
                                        strTemp = strTemp & "green colored"
                                    Case genmBoxColor.genmBoxColor_AQUA
                                        strTemp = strTemp & "aqua colored"
                                    Case genmBoxColor.genmBoxColor_BLUE
                                        strTemp = strTemp & "blue colored"
                                    Case genmBoxColor.genmBoxColor_NAVY
                                        strTemp = strTemp & "navy colored"
                                    Case genmBoxColor.genmBoxColor_PURPLE
                                        strTemp = strTemp & "purple colored"
                                    Case genmBoxColor.genmBoxColor_VIOLET
                                        strTemp = strTemp & "violet colored"
                                    Case genmBoxColor.genmBoxColor_PINK
                                        strTemp = strTemp & "pink colored"
                                    Case genmBoxColor.genmBoxColor_SILVER
                                        strTemp = strTemp & "silver colored"
                                    Case genmBoxColor.genmBoxColor_GRAY
                                        strTemp = strTemp & "gray colored"
                                    Case genmBoxColor.genmBoxColor_BLACK
                                        strTemp = strTemp & "black colored"
                                    ' When no colour is recognised, the trailing space is trimmed,
                                    ' so the next append gives 'Display a box around the screen
                                    ' ...' without a double space.
                                    Case Else
                                        strTemp = strTemp.Trim
                                End Select
                                ' BOXDISPLAYTIME is inserted as stored; the unit word that follows
                                ' depends on BOXDISPLAYTIMETYPE.
                                strTemp = strTemp & " box around the screen for " & CStr(.Value("BOXDISPLAYTIME")) & " "
                                ' Only genmBoxDisplayTimeUnit_SECONDS gets singular or plural
                                ' handling; every other unit value is written as 'milliseconds'
                                ' whatever the number.
                                If CInt(.Value("BOXDISPLAYTIMETYPE")) = genmBoxDisplayTimeUnit.genmBoxDisplayTimeUnit_SECONDS Then
                                    strTemp = strTemp & "second"
                                    ' CDbl makes the singular test numeric, so 1 and 1.0 both give
                                    ' 'second' while 2.5 gives 'seconds'; a value that CDbl cannot
                                    ' convert raises an error that ends at PROC_ERR. Example: red,
                                    ' 3, seconds gives 'Display a red colored box around the
                                    ' screen for 3 seconds.'
                                    If CDbl(.Value("BOXDISPLAYTIME")) <> 1 Then
                                        strTemp = strTemp & "s"
                                    End If
                                Else
                                    strTemp = strTemp & "milliseconds"
                                End If
                                strTemp = strTemp & "."
                            End With
                    End Select

                Case genmAction.genmActionEquation
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' The equation text is shown as stored, after the label.
                                strTemp = "Equation:  " & CStr(.Value("EQUATION"))
                            End With
                    End Select

                Case genmAction.genmActionExcelSetSpeed
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' The speed is normalised before it is tested: it is trimmed and
                                ' upper-cased, so the letter test below ignores case.
                                strTemp = Trim(UCase(CStr(.Value("SPEED"))))
                                ' Any value that begins with F is shown as Max, so ' fast ' and
                                ' 'FULL' both give 'Speed:  Max'. An empty value has no first
                                ' character and goes on to the numeric test.
                                If UCase(Left(Trim(strTemp), 1)) = "F" Then
                                    strTemp = "Max"
                                Else
                                    ' Numeric values are clamped to the range 0 to 10, so -3 shows
                                    ' 0 and 15 shows 10. The clamp compares CInt of the text,
                                    ' which rounds, but a value already inside the range is shown
                                    ' as typed, so 3.6 stays 3.6.
                                    If IsNumeric(strTemp) Then
                                        If CInt(strTemp) < 0 Then
                                            strTemp = "0"
                                        ElseIf CInt(strTemp) > 10 Then
                                            strTemp = "10"
                                        End If
                                    Else
                                        ' Anything that is neither an F word nor numeric,
                                        ' including an empty value, is shown as 0.
                                        strTemp = "0"
                                    End If
                                End If
                                strTemp = "Speed:  " & strTemp
                            End With
                    End Select

                ' Three clear actions share one sentence builder; only the final noun differs, and
                ' it is chosen from mvenmActionType further down.
                Case genmAction.genmActionClearRange,
                     genmAction.genmActionClearRangeOfColumns,
                     genmAction.genmActionExcelClearRowOrRangeOfRows
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' All three flags are read up front, so each one must convert with
                                ' CBool even when the sentence would not use it.
                                Dim blnClearContent As Boolean = CBool(.Value("CLEARCONTENT"))
                                Dim blnClearFormatting As Boolean = CBool(.Value("CLEARFORMATTING"))
                                Dim blnClearComments As Boolean = CBool(.Value("CLEARCOMMENTS"))
                                ' The joining rules below give a serial-comma list. All three
                                ' flags give 'Clear the content, formatting, and comments of the
                                ' target cells.'; content and comments give 'Clear the content and
                                ' comments of the target rows.'; formatting alone gives 'Clear the
                                ' formatting of the target columns.'
                                strTemp = "Clear the"
                                If blnClearContent Then
                                    strTemp = strTemp & " content"
                                End If
                                ' Formatting is preceded by a comma when comments will follow it
                                ' and by 'and' when content is the only other item; with no
                                ' content before it, it needs no joiner.
                                If blnClearFormatting Then
                                    If blnClearContent Then
                                        If blnClearComments Then
                                            strTemp = strTemp & ","
                                        Else
                                            strTemp = strTemp & " and"
                                        End If
                                    End If
                                    strTemp = strTemp & " formatting"
                                End If
                                ' Comments come last. A comma is added only when both earlier
                                ' items are present, and 'and' is added whenever at least one is,
                                ' so two items read 'X and comments' and three read 'X, Y, and
                                ' comments'.
                                If blnClearComments Then
                                    If blnClearContent And blnClearFormatting Then
                                        strTemp = strTemp & ","
                                    End If
                                    If blnClearContent Or blnClearFormatting Then
                                        strTemp = strTemp & " and"
                                    End If
                                    strTemp = strTemp & " comments"
                                End If
                                ' The noun matches the action: cells for genmActionClearRange,
                                ' columns for genmActionClearRangeOfColumns, and rows for
                                ' genmActionExcelClearRowOrRangeOfRows.
                                strTemp = strTemp & " of the target "
                                Select Case mvenmActionType
                                    Case genmAction.genmActionClearRange
                                        strTemp = strTemp & "cells"
                                    Case genmAction.genmActionClearRangeOfColumns
                                        strTemp = strTemp & "columns"
                                    Case genmAction.genmActionExcelClearRowOrRangeOfRows
                                        strTemp = strTemp & "rows"
                                    Case Else
                                        strTemp = strTemp & "cells"
                                End Select
                                strTemp = strTemp & "."
                            End With
                    End Select

                Case genmAction.genmActionClearWindowsClipboard
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Clear the value of the Windows clipboard."
                    End Select

                Case genmAction.genmActionCloseFileTemplate
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' TEMPLATENAMES holds one or more names joined by '||'. Any
                                ' separator makes the label plural, and each separator is shown as
                                ' ';  ', so 'a.txt||b.txt' becomes 'Files:  a.txt;  b.txt' while
                                ' 'a.txt' alone becomes 'File:  a.txt'.
                                strTemp = "File" & CStr(IIf(InStr(1, CStr(.Value("TEMPLATENAMES")), "||") > 0, "s", "")) & ":  " & Replace(CStr(.Value("TEMPLATENAMES")), "||", ";  ")
                            End With
                    End Select

                Case genmAction.genmActionClearError
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Clear and do not use an Error Task."
                    End Select
                Case genmAction.genmActionClearFieldValues
                    Select Case intDetailLineNo
                        Case 1
                            ' The field-clear caption is built in three parts: which fields, which
                            ' records, and, for the two list-based choices only, the field names.
                            strTemp = "Clear "
                            With mobjExtendedProperties
                                Select Case CType(.Value("FIELDTYPE"), genmClearFieldClearType)
                                    Case genmClearFieldClearType.genmClearFieldClearType_THESE_FIELDS
                                        strTemp = strTemp & "fields"
                                    Case genmClearFieldClearType.genmClearFieldClearType_ALL_BUT_THESE_FIELDS
                                        strTemp = strTemp & "all except these fields"
                                    Case genmClearFieldClearType.genmClearFieldClearType_ALL_FIELDS
                                        strTemp = strTemp & "all fields"
                                End Select
                                strTemp = strTemp & " on "
                                ' The record scope follows ' on '. For specific records the stored
                                ' start and end are shown as given, so 2 and 5 give 'specific
                                ' records (2 - 5)'.
                                Select Case CType(.Value("TARGETFIELD"), genmClearFieldTargetRecord)
                                    Case genmClearFieldTargetRecord.genmClearFieldTargetRecord_CURRENT_RECORD
                                        strTemp = strTemp & "the current record"
                                    Case genmClearFieldTargetRecord.genmClearFieldTargetRecord_ALL
                                        strTemp = strTemp & "all records"
                                    Case genmClearFieldTargetRecord.genmClearFieldTargetRecord_SPECIFIC_RECORDS
                                        strTemp = strTemp & "specific records" _
                                                & " (" & CStr(.Value("STARTRECORD")) _
                                                & " - " & CStr(.Value("ENDRECORD")) _
                                                & ")"
                                    Case Else
                                        strTemp = strTemp & "unknown record"
                                End Select
                                ' FIELDTYPE is examined a second time because only THESE_FIELDS
                                ' and ALL_BUT_THESE_FIELDS have a name list; ALL_FIELDS and any
                                ' unmatched value close the sentence with a period instead.
                                Select Case CType(.Value("FIELDTYPE"), genmClearFieldClearType)
                                    Case genmClearFieldClearType.genmClearFieldClearType_THESE_FIELDS _
                                            , genmClearFieldClearType.genmClearFieldClearType_ALL_BUT_THESE_FIELDS
                                        strTemp = strTemp & ":  "
                                        Dim intCount As Integer = 0
                                        ' The names are stored as FIELD_1, FIELD_2 and so on. The
                                        ' loop walks them in order and stops at the first missing
                                        ' index, so the numbering must run without gaps from 1 for
                                        ' later names to be seen.
                                        Do While True
                                            intCount = intCount + 1
                                            If .PropertyExists("FIELD_" & CStr(intCount)) Then
                                                ' A comma is added only before the second and third
                                                ' names, the only positions where a written name
                                                ' follows another.
                                                If intCount > 1 And intCount < 4 Then
                                                    strTemp = strTemp & ", "
                                                End If
                                                ' At most three names are written out. On reaching
                                                ' FIELD_4, the inner loop counts it and each
                                                ' following entry without a gap, reports them as a
                                                ' count, and then leaves both loops.
                                                If intCount <= 3 Then
                                                    strTemp = strTemp & CStr(.Value("FIELD_" & CStr(intCount)))
                                                Else
                                                    Dim intFieldCount As Integer = 0
                                                    Do While .PropertyExists("FIELD_" & CStr(intCount))
                                                        intFieldCount = intFieldCount + 1
                                                        intCount = intCount + 1
                                                    Loop
                                                    ' Worked example: THESE_FIELDS on specific records 2
                                                    ' to 5, with FIELD_1 to FIELD_5 set to A to E, gives
                                                    ' 'Clear fields on specific records (2 - 5):  A, B,
                                                    ' C (and 2 more fields)'. With exactly four names
                                                    ' the suffix is singular, '(and 1 more field)'.
                                                    strTemp = strTemp _
                                                            & " (and " _
                                                            & CStr(intFieldCount) _
                                                            & " more field" _
                                                            & IIf(intFieldCount = 1, "", "s").ToString _
                                                            & ")"
                                                    Exit Do
                                                End If
                                            Else
                                                Exit Do
                                            End If
                                        Loop
                                    ' Example: ALL_FIELDS on all records gives 'Clear all fields
                                    ' on all records.'
                                    Case Else
                                        strTemp = strTemp & "."
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionClearPrintArea
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Clear the print area."
                    End Select

                Case genmAction.genmActionClearVariables
                    Select Case intDetailLineNo
                        Case 1
                            ' Clearing variables uses the same three-names-then-count scheme as
                            ' clearing fields, but with VARIABLE_n keys and no record scope.
                            strTemp = "Clear "
                            With mobjExtendedProperties
                                Select Case CType(.Value("CLEARVARIABLETYPE"), genmClearVariableClearType)
                                    Case genmClearVariableClearType.genmClearVariableClearType_THESE_VARIABLES
                                        strTemp = strTemp & "variables"
                                    Case genmClearVariableClearType.genmClearVariableClearType_ALL_BUT_THESE_VARIABLES
                                        strTemp = strTemp & "all except these variables"
                                    Case genmClearVariableClearType.genmClearVariableClearType_ALL_VARIABLES
                                        strTemp = strTemp & "all variables"
                                End Select
                                ' Only the two list-based choices get a name list; ALL_VARIABLES
                                ' ends with a period instead.
                                Select Case CType(.Value("CLEARVARIABLETYPE"), genmClearVariableClearType)
                                    Case genmClearVariableClearType.genmClearVariableClearType_THESE_VARIABLES _
                                            , genmClearVariableClearType.genmClearVariableClearType_ALL_BUT_THESE_VARIABLES
                                        strTemp = strTemp & ":  "
                                        Dim intCount As Integer = 0
                                        Do While True
                                            intCount = intCount + 1
                                            ' The walk stops at the first missing VARIABLE_n
                                            ' index, so a gap hides every later name from the
                                            ' caption.
                                            If .PropertyExists("VARIABLE_" & CStr(intCount)) Then
                                                If intCount > 1 And intCount < 4 Then
                                                    strTemp = strTemp & ", "
                                                End If
                                                If intCount <= 3 Then
                                                    strTemp = strTemp & CStr(.Value("VARIABLE_" & CStr(intCount)))
                                                Else
                                                    ' Counts the fourth and later variables. Example:
                                                    ' ALL_BUT_THESE_VARIABLES with VARIABLE_1 to
                                                    ' VARIABLE_4 set to a, b, c, d gives 'Clear all
                                                    ' except these variables:  a, b, c (and 1 more
                                                    ' variable)'.
                                                    Dim intVariableCount As Integer = 0
                                                    Do While .PropertyExists("VARIABLE_" & CStr(intCount))
                                                        intVariableCount = intVariableCount + 1
                                                        intCount = intCount + 1
                                                    Loop
                                                    strTemp = strTemp _
                                                            & " (and " _
                                                            & CStr(intVariableCount) _
                                                            & " more variable" _
                                                            & IIf(intVariableCount = 1, "", "s").ToString _
                                                            & ")"
                                                    Exit Do
                                                End If
                                            Else
                                                Exit Do
                                            End If
                                        Loop
                                    ' Example: ALL_VARIABLES gives 'Clear all variables.'
                                    Case Else
                                        strTemp = strTemp & "."
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionClickTarget
                    Select Case intDetailLineNo
                        Case 1
                            ' Emulator targets are described by screen position. Every other
                            ' technology is described by the recorded caption in mstrCaption,
                            ' wrapped in single quotes.
                            If mvenmTargetTechnology = enmTechnology.enmTechnologyEmulator Then
                                With mobjExtendedProperties
                                    ' HLLAPI_ADDRESS_TYPE may be absent. In that case, as for any
                                    ' address type other than CursorPos, the row and column are
                                    ' shown, so row 5 and column 10 give 'Click on Row 5, Column
                                    ' 10.'
                                    If .PropertyExists("HLLAPI_ADDRESS_TYPE") Then
                                        Select Case CInt(.Value("HLLAPI_ADDRESS_TYPE"))
                                            Case genmHllapiClickTargetAddressType.genmHllapiClickTargetAddressType_RowCol
                                                strTemp = "Click on Row " & CStr(.Value("HLLAPI_ROW")) & ", Column " & CStr(.Value("HLLAPI_COL")) & "."
                                            Case genmHllapiClickTargetAddressType.genmHllapiClickTargetAddressType_CursorPos
                                                strTemp = "Click on the current cursor position."
                                            Case Else
                                                strTemp = "Click on Row " & CStr(.Value("HLLAPI_ROW")) & ", Column " & CStr(.Value("HLLAPI_COL")) & "."
                                        End Select
                                    Else
                                        strTemp = "Click on Row " & CStr(.Value("HLLAPI_ROW")) & ", Column " & CStr(.Value("HLLAPI_COL")) & "."
                                    End If
                                End With
                            Else
                                strTemp = "Click the target with caption:  '" & mstrCaption & "'"
                            End If
                    End Select

                Case genmAction.genmActionCloseApplication,
                     genmAction.genmActionCloseTerminal,
                     genmAction.genmActionCloseWindow,
                     genmAction.genmActionQuitBrowser
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' SAVEOPTION selects the text for the close behaviour; any value
                                ' outside the three members reads the same as genmCloseApp_SAVE.
                                Select Case CType(.Value("SAVEOPTION"), genmCloseAppSaveOptions)
                                    Case genmCloseAppSaveOptions.genmCloseApp_SAVE
                                        strTemp = "Save changes automatically"
                                    Case genmCloseAppSaveOptions.genmCloseApp_DISCARD
                                        strTemp = "Discard changes automatically"
                                    Case genmCloseAppSaveOptions.genmCloseApp_PROMPT
                                        strTemp = "Prompt to save changes"
                                    Case Else
                                        strTemp = "Save changes automatically"
                                End Select
                                strTemp = strTemp & "."
                            End With
                    End Select

                Case genmAction.genmActionCloseDataFile
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' The four branches cover every combination of MARKCURRENTRECORD
                                ' and DELETEFILE, so one of them matches once both values convert;
                                ' marking is always described before closing.
                                If CBool(.Value("MARKCURRENTRECORD")) And Not CBool(.Value("DELETEFILE")) Then
                                    strTemp = "Mark the current record then close the data file."

                                ElseIf CBool(.Value("MARKCURRENTRECORD")) And CBool(.Value("DELETEFILE")) Then
                                    strTemp = "Mark the current record then close and delete the data file."

                                ElseIf Not CBool(.Value("MARKCURRENTRECORD")) And CBool(.Value("DELETEFILE")) Then
                                    strTemp = "Close and delete the data file."

                                ElseIf Not CBool(.Value("MARKCURRENTRECORD")) And Not CBool(.Value("DELETEFILE")) Then
                                    strTemp = "Close the data file."
                                End If
                            End With
                    End Select

                Case genmAction.genmActionCloseImage
                    Select Case intDetailLineNo
                        Case 1
                            ' The text starts with the close phrase and ends with what happens to
                            ' unsaved changes.
                            strTemp = "Close the open image and "
                            With mobjExtendedProperties
                                ' Changes are discarded unless SAVEIMAGEBEFORECLOSING is true.
                                ' When saving to a file, the path is shown, so saving to out.png
                                ' gives 'Close the open image and save the changes as:  out.png'.
                                If CBool(.Value("SAVEIMAGEBEFORECLOSING")) Then
                                    Select Case CType(.Value("SAVEIMAGETOTYPE"), genmTargetImageType)
                                        Case genmTargetImageType.genmTargetImageType_CURRENT
                                            strTemp = strTemp & "save the changes."
                                        Case genmTargetImageType.genmTargetImageType_FILE
                                            strTemp = strTemp & "save the changes as:  " & CObj(.Value("SAVETOFILEPATH")).ToString
                                        Case Else
                                            strTemp = strTemp & "save the changes."
                                    End Select
                                Else
                                    strTemp = strTemp & "discard the changes."
                                End If
                            End With
                    End Select

                Case genmAction.genmActionClosePDF
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Close the target PDF and "
                            With mobjExtendedProperties
                                ' SAVECHANGES alone chooses between 'save' and 'discard'; this
                                ' action has no save-as variant.
                                If CBool(.Value("SAVECHANGES")) Then
                                    strTemp = strTemp & "save"
                                Else
                                    strTemp = strTemp & "discard"
                                End If
                                strTemp = strTemp & " the changes."
                            End With
                    End Select

                Case genmAction.genmActionCloseWorkbook
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Close the target workbook and "
                            With mobjExtendedProperties
                                If CBool(.Value("SAVECHANGES")) Then
                                    ' SAVEAS is read only when changes are saved, and in that case
                                    ' it adds NEWFILEPATH; with SAVECHANGES false, the file path
                                    ' is never read.
                                    If CBool(.Value("SAVEAS")) Then
                                        strTemp = strTemp & "save the changes as:  " & CStr(.Value("NEWFILEPATH"))
                                    Else
                                        strTemp = strTemp & "save the changes."
                                    End If
                                Else
                                    strTemp = strTemp & "discard the changes."
                                End If

                            End With
                    End Select

                Case genmAction.genmActionConnectHLLAPI
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Establish a host connect for the current terminal session."
                    End Select

                Case genmAction.genmActionExcelCopyCell
                    Select Case intDetailLineNo
                        Case 1
                            ' Cell, range and row-or-column actions hand the whole caption to
                            ' GetExcelAddressText. The control type passed tells it which kind of
                            ' address to describe, and the same pattern repeats for the copy,
                            ' delete, double-click, paste, select and insert actions further down.
                            strTemp = Me.GetExcelAddressText(genmControlType.genmControlType_ExcelTargetCell)
                    End Select

                Case genmAction.genmActionExcelCopyRange
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = Me.GetExcelAddressText(genmControlType.genmControlType_ExcelTargetRange)
                    End Select

                Case genmAction.genmActionCopyText
                    Select Case intDetailLineNo
                        Case 1
                            ' ITEMTOCOPY is a key string that is matched exactly against the
                            ' listed values and turned into a display phrase. For example,
                            ' SELECTED_ITEM_TEXT with DESTINATION total gives 'Copy the Selected
                            ' Item Text into total'.
                            strTemp = "Copy the "
                            With mobjExtendedProperties
                                Select Case CStr(.Value("ITEMTOCOPY"))
                                    Case "CAPTION"
                                        strTemp = strTemp & "Caption"
                                    Case "SELECTED_ITEM_CAPTION"
                                        strTemp = strTemp & "Selected Item Caption"
                                    Case "SELECTED_ITEM_TEXT"
                                        strTemp = strTemp & "Selected Item Text"
                                    Case "SELECTED_ITEM_NUMBER"
                                        strTemp = strTemp & "Selected Item Number"
                                    Case "TEXT"
                                        strTemp = strTemp & "Text"
                                    Case "TOTAL_CHILD_COUNT"
                                        strTemp = strTemp & "Total Child Count"
                                    Case "TOTAL_COUNT"
                                        strTemp = strTemp & "Total Count"
                                    Case "VALUE"
                                        strTemp = strTemp & "Value"
                                End Select
                                strTemp = strTemp & " into " & CStr(.Value("DESTINATION"))
                            End With
                    End Select

                Case genmAction.genmActionExcelCopyDirectoryRowOrColOrCell
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = Me.GetExcelAddressText(genmControlType.genmControlType_ExcelTargetRowCol)
                    End Select

                Case genmAction.genmActionCreateList
                    Select Case intDetailLineNo
                        Case 1
                            ' strTemp is still empty here, so each list-type phrase becomes the
                            ' start of the caption; LISTTYPE CSV with LISTNAME Orders gives 'CSV
                            ' File List:  Orders'.
                            With mobjExtendedProperties
                                Select Case CType(.Value("LISTTYPE"), genmListType)
                                    Case genmListType.genmListType_FileFolder
                                        ' For file-and-folder lists, ITEMSTORETRIEVE narrows the
                                        ' label to files or folders; any other value is shown as
                                        ' the combined 'File & Folder List'.
                                        Select Case CType(.Value("ITEMSTORETRIEVE"), genmFileFolderItemListType)
                                            Case genmFileFolderItemListType.genmFileFolderItemListType_Files
                                                strTemp = strTemp & "File List"
                                            Case genmFileFolderItemListType.genmFileFolderItemListType_Folders
                                                strTemp = strTemp & "Folder List"
                                            Case Else
                                                strTemp = strTemp & "File & Folder List"
                                        End Select
                                    Case genmListType.genmListType_CSV
                                        strTemp = strTemp & "CSV File List"
                                    Case genmListType.genmListType_FixedWidth
                                        strTemp = strTemp & "Fixed-Width File List"
                                    Case genmListType.genmListType_Text
                                        strTemp = strTemp & "Text File List"
                                End Select
                                strTemp = strTemp & ":  " & CStr(.Value("LISTNAME"))
                            End With
                    End Select

                Case genmAction.genmActionCreateVariable
                    Select Case intDetailLineNo
                        Case 1
                            ' The doubled quote characters in the literal put one quote mark on
                            ' each side of the name, so REPLACEVARIABLE true with VARIABLENAME
                            ' Total gives: Create (or replace) a variable named "Total".
                            strTemp = "Create"
                            With mobjExtendedProperties
                                If CBool(.Value("REPLACEVARIABLE")) Then
                                    strTemp = strTemp & " (or replace)"
                                End If
                                strTemp = strTemp & " a variable named """ & CStr(.Value("VARIABLENAME")) & """."
                            End With
                    End Select

                Case genmAction.genmActionCreateWorkbook
                    Select Case intDetailLineNo
                        Case 1
                            ' The connection letter is shown as stored, after the fixed sentence.
                            strTemp = "Create a new workbook and assign letter:  " & CStr(mobjExtendedProperties.Value("LETTERTOASSIGN"))
                    End Select

                Case genmAction.genmActionCropImage
                    Select Case intDetailLineNo
                        Case 1
                            ' Sides are read in the order bottom, left, right, top. A side counts
                            ' as chosen when its pixel property converts to a non-empty string.
                            strTemp = "Crop the image on"
                            Dim intCommaPos As Integer = 0
                            Dim blnSideAdded As Boolean = False
                            Dim intSideCount As Integer = 0
                            Dim strAfterComma As String = ""
                            Dim strBeforeComma As String = ""
                            With mobjExtendedProperties
                                ' A non-empty all-sides value overrides the individual sides,
                                ' which are then not read at all.
                                If CStr(.Value("CROPPIXELSFROMALLSIDES")) <> "" Then
                                    strTemp = strTemp & " all sides"
                                Else
                                    If CStr(.Value("CROPPIXELSFROMBOTTOM")) <> "" Then
                                        ' The first chosen side is written with 'the' and later
                                        ' sides are appended after a comma; blnSideAdded records
                                        ' that the first side has been written.
                                        blnSideAdded = True
                                        intSideCount = intSideCount + 1
                                        strTemp = strTemp & " the bottom"
                                    End If
                                    If CStr(.Value("CROPPIXELSFROMLEFT")) <> "" Then
                                        intSideCount = intSideCount + 1
                                        If blnSideAdded Then
                                            strTemp = strTemp & ", left"
                                        Else
                                            blnSideAdded = True
                                            strTemp = strTemp & " the left"
                                        End If
                                    End If
                                    If CStr(.Value("CROPPIXELSFROMRIGHT")) <> "" Then
                                        intSideCount = intSideCount + 1
                                        If blnSideAdded Then
                                            strTemp = strTemp & ", right"
                                        Else
                                            blnSideAdded = True
                                            strTemp = strTemp & " the right"
                                        End If
                                    End If
                                    ' Top is the last side checked, so it does not need to set
                                    ' blnSideAdded.
                                    If CStr(.Value("CROPPIXELSFROMTOP")) <> "" Then
                                        intSideCount = intSideCount + 1
                                        If blnSideAdded Then
                                            strTemp = strTemp & ", top"
                                        Else
                                            strTemp = strTemp & " the top"
                                        End If
                                    End If
                                    ' With two or more sides, the last comma becomes ' and'.
                                    ' Example: left and top build 'Crop the image on the left,
                                    ' top'; InStrRev finds that comma, the text before it is kept,
                                    ' and the text after it is reattached after ' and', which
                                    ' gives 'Crop the image on the left and top.' Three sides give
                                    ' 'the bottom, left and right.'
                                    If intSideCount > 1 Then
                                        intCommaPos = InStrRev(strTemp, ",")
                                        strBeforeComma = Left(strTemp, intCommaPos - 1)
                                        ' Right takes everything after the comma, and that text
                                        ' begins with the space written after the comma, so ' and'
                                        ' plus ' top' reads correctly.
                                        strAfterComma = Right(strTemp, Len(strTemp) - intCommaPos)
                                        strTemp = strBeforeComma & " and" & strAfterComma
                                    End If
                                End If
                            End With
                            strTemp = strTemp & "."
                    End Select

                Case genmAction.genmActionDdeCommand
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Command:  " & CStr(mobjExtendedProperties.Value("COMMAND"))
                        Case 2
                            strTemp = "Channel:  " & CStr(mobjExtendedProperties.Value("CHANNEL"))
                    End Select

                Case genmAction.genmActionDelay
                    With mobjExtendedProperties
                        ' UNIT selects which duration property is read: 0 reads SECONDS, 1 reads
                        ' MILLISECONDS and 2 reads MINUTES. Without UNIT, SECONDS is used
                        ' directly.
                        If .PropertyExists("UNIT") Then
                            Dim strUnit As String = String.Empty
                            Dim dblDuration As Double = 0
                            If CInt(.Value("UNIT")) = 1 Then
                                strUnit = "millisecond"
                                dblDuration = CDbl(.Value("MILLISECONDS"))
                            ElseIf CInt(.Value("UNIT")) = 0 Then
                                strUnit = "second"
                                dblDuration = CDbl(.Value("SECONDS"))
                            ElseIf CInt(.Value("UNIT")) = 2 Then
                                strUnit = "minute"
                                dblDuration = CDbl(.Value("MINUTES"))
                            Else
                                ' Exit Select here leaves the enclosing Select on mvenmActionType,
                                ' because the line-number Select has not been entered yet, so an
                                ' unrecognised unit returns an empty caption.
                                Exit Select
                            End If
                            Select Case intDetailLineNo
                                Case 1
                                    ' The unit is made plural unless the duration equals 1: 1
                                    ' gives 'Duration:  1 second', 1.5 gives 'Duration:  1.5
                                    ' seconds' and 250 milliseconds gives 'Duration:  250
                                    ' milliseconds'. CStr of the Double follows the current
                                    ' culture's number format.
                                    strTemp = "Duration:  " & CStr(dblDuration) & " " & strUnit & CStr(IIf(dblDuration <> 1, "s", ""))
                            End Select
                        Else
                            Select Case intDetailLineNo
                                Case 1
                                    ' The no-UNIT case uses the same plural rule, comparing CDbl
                                    ' of SECONDS with 1.
                                    strTemp = "Duration:  " & CStr(.Value("SECONDS")) & " second" & CStr(IIf(CDbl(.Value("SECONDS")) <> 1, "s", ""))
                            End Select
                        End If
                    End With

                Case genmAction.genmActionDeleteBackgroundImage
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Remove the background image."
                    End Select

                Case genmAction.genmActionExcelDeleteCell
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = Me.GetExcelAddressText(genmControlType.genmControlType_ExcelTargetCell)
                    End Select

                Case genmAction.genmActionExcelDeleteRange
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = Me.GetExcelAddressText(genmControlType.genmControlType_ExcelTargetRange)
                    End Select

                Case genmAction.genmActionDeleteLetterConnection
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' enmTechnologyPDF and enmTechnologyAcrobat targets are worded as
                                ' PDF connections and enmTechnologyExcel as a workbook connection;
                                ' any other technology leaves the caption empty.
                                If mvenmTargetTechnology = enmTechnology.enmTechnologyPDF Or mvenmTargetTechnology = enmTechnology.enmTechnologyAcrobat Then
                                    strTemp = "Delete PDF connection:  " & CStr(.Value("LETTERTODELETE"))
                                ElseIf mvenmTargetTechnology = enmTechnology.enmTechnologyExcel Then
                                    strTemp = "Delete workbook connection:  " & CStr(.Value("LETTERTODELETE"))
                                End If
                            End With
                    End Select

                Case genmAction.genmActionDeleteList
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "List Name:  " & CStr(mobjExtendedProperties.Value("LISTNAME"))
                    End Select

                Case genmAction.genmActionExcelDeleteRowOrColumn
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = Me.GetExcelAddressText(genmControlType.genmControlType_ExcelTargetRowCol)
                    End Select

                Case genmAction.genmActionCopyWorksheet
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' Describes which sheet is targeted; a TARGETSHEETTYPE outside the
                                ' four listed members leaves the caption empty.
                                Select Case CType(.Value("TARGETSHEETTYPE"), genmExcelTargetSheetType)
                                    Case genmExcelTargetSheetType.genmExcelTargetSheetType_ACTIVE_SHEET
                                        strTemp = "Active Sheet"

                                    Case genmExcelTargetSheetType.genmExcelTargetSheetType_SHEET_NAME
                                        strTemp = "Sheet Name:  " & CStr(.Value("SHEETNAME"))

                                    Case genmExcelTargetSheetType.genmExcelTargetSheetType_SHEET_NUMBER
                                        strTemp = "Sheet Number:  " & CStr(.Value("SHEETNUMBER"))

                                    Case genmExcelTargetSheetType.genmExcelTargetSheetType_SHEET_NAME_CONTAINING
                                        strTemp = "Sheet Names Containing:  " & CStr(.Value("CONTAINS"))

                                End Select
                            End With
                    End Select

                Case genmAction.genmActionDeleteVariables
                    Select Case intDetailLineNo
                        Case 1
                            ' Deleting variables uses the same list builder as clearing them,
                            ' keyed by DELETEVARIABLETYPE.
                            strTemp = "Delete "
                            With mobjExtendedProperties
                                Select Case CType(.Value("DELETEVARIABLETYPE"), genmDeleteVariableDeleteType)
                                    Case genmDeleteVariableDeleteType.genmDeleteVariableDeleteType_THESE_VARIABLES
                                        strTemp = strTemp & "variables"
                                    Case genmDeleteVariableDeleteType.genmDeleteVariableDeleteType_ALL_BUT_THESE_VARIABLES
                                        strTemp = strTemp & "all except these variables"
                                    Case genmDeleteVariableDeleteType.genmDeleteVariableDeleteType_ALL_VARIABLES
                                        strTemp = strTemp & "all variables"
                                End Select
                                Select Case CType(.Value("DELETEVARIABLETYPE"), genmDeleteVariableDeleteType)
                                    Case genmDeleteVariableDeleteType.genmDeleteVariableDeleteType_THESE_VARIABLES _
                                            , genmDeleteVariableDeleteType.genmDeleteVariableDeleteType_ALL_BUT_THESE_VARIABLES
                                        strTemp = strTemp & ":  "
                                        Dim intCount As Integer = 0
                                        Do While True
                                            intCount = intCount + 1
                                            If .PropertyExists("VARIABLE_" & CStr(intCount)) Then
                                                If intCount > 1 And intCount < 4 Then
                                                    strTemp = strTemp & ", "
                                                End If
                                                If intCount <= 3 Then
                                                    strTemp = strTemp & CStr(.Value("VARIABLE_" & CStr(intCount)))
                                                Else
                                                    Dim intVariableCount As Integer = 0
                                                    ' As with the other lists, only the first three
                                                    ' VARIABLE_n names are shown and the rest are
                                                    ' counted, so six names give 'a, b, c (and 3 more
                                                    ' variables)'.
                                                    Do While .PropertyExists("VARIABLE_" & CStr(intCount))
                                                        intVariableCount = intVariableCount + 1
                                                        intCount = intCount + 1
                                                    Loop
                                                    strTemp = strTemp _
                                                    & " (and " _
                                                    & CStr(intVariableCount) _
                                                    & " more variable" _
                                                    & IIf(intVariableCount = 1, "", "s").ToString _
                                                    & ")"
                                                    Exit Do
                                                End If
                                            Else
                                                Exit Do
                                            End If
                                        Loop
                                    ' Example: ALL_VARIABLES gives 'Delete all variables.'
                                    Case Else
                                        strTemp = strTemp & "."
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionExcelDoubleClickCell
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = Me.GetExcelAddressText(genmControlType.genmControlType_ExcelTargetCell)
                    End Select

                Case genmAction.genmActionExcelDoubleClickRange
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = Me.GetExcelAddressText(genmControlType.genmControlType_ExcelTargetRange)
                    End Select

                Case genmAction.genmActionExcelDoubleClickDirectoryRowOrColOrCell
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = Me.GetExcelAddressText(genmControlType.genmControlType_ExcelTargetRowCol)
                    End Select

                Case genmAction.genmActionDetectBrowsers
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Force detect the running browsers."
                    End Select

                Case genmAction.genmActionDetectEmulators
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Force detect the running emulators."
                    End Select

                Case genmAction.genmActionDetectWorkbooks
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Force detect the running Excel workbooks."
                    End Select

                Case genmAction.genmActionDetectPdfs
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Force detect the open PDFs."
                    End Select

                Case genmAction.genmActionDisconnectHLLAPI
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Disconnect the current terminal session."
                    End Select

                Case genmAction.genmActionDiagnosticLine
                    Select Case intDetailLineNo
                        Case 1
                            ' The diagnostic text is shown as stored, after a label followed by a
                            ' single space.
                            strTemp = "Text: " & CStr(mobjExtendedProperties.Value("DIAGNOSTICLINETEXT"))
                    End Select

                Case genmAction.genmActionDoubleClickTarget
                    Select Case intDetailLineNo
                        Case 1
                            ' Double clicks follow the same emulator-position or caption rule as
                            ' single clicks, including the row-and-column default when
                            ' HLLAPI_ADDRESS_TYPE is missing.
                            If mvenmTargetTechnology = enmTechnology.enmTechnologyEmulator Then
                                With mobjExtendedProperties
                                    If .PropertyExists("HLLAPI_ADDRESS_TYPE") Then
                                        Select Case CInt(.Value("HLLAPI_ADDRESS_TYPE"))
                                            Case genmHllapiClickTargetAddressType.genmHllapiClickTargetAddressType_RowCol
                                                strTemp = "Double click on Row " & CStr(.Value("HLLAPI_ROW")) & ", Column " & CStr(.Value("HLLAPI_COL")) & "."
                                            Case genmHllapiClickTargetAddressType.genmHllapiClickTargetAddressType_CursorPos
                                                strTemp = "Double click on the current cursor position."
                                            Case Else
                                                strTemp = "Double click on Row " & CStr(.Value("HLLAPI_ROW")) & ", Column " & CStr(.Value("HLLAPI_COL")) & "."
                                        End Select
                                    Else
                                        strTemp = "Double click on Row " & CStr(.Value("HLLAPI_ROW")) & ", Column " & CStr(.Value("HLLAPI_COL")) & "."
                                    End If
                                End With
                            Else
                                strTemp = "Double click the target with caption:  '" & mstrCaption & "'"
                            End If
                    End Select

                Case genmAction.genmActionDownload
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                strTemp = "Download To:  " & CStr(.Value("DOWNLOADTO"))
                            End With
                    End Select

                Case genmAction.genmActionDriverFailure
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                strTemp = "Subject:  " & CStr(.Value("SUBJECT"))
                            End With
                    End Select

                Case genmAction.genmActionEmptyTheWindowsRecycleBin
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Empty all files from the Windows recycle bin."
                    End Select

                Case genmAction.genmActionExitLoops
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Jump out of all loops."
                    End Select

                Case genmAction.genmActionExitLoop
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Jump out of the loop."
                    End Select

                Case genmAction.genmActionExitMouseSequence
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Exit the Mouse Sequence."
                    End Select

                Case genmAction.genmActionExitTask
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Exit the current Task and return to the calling Task."
                    End Select

                Case genmAction.genmActionPromptForFile
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' A fixed sentence is shown unless instructions are turned on;
                                ' when they are on, the instruction text itself becomes the
                                ' caption.
                                If CBool(.Value("FILEFOLDERPROMPT_SHOWINSTRUCTIONS")) = False Then
                                    strTemp = "Prompt the user for a file path."
                                Else
                                    strTemp = "Instructions:  " & CStr(.Value("FILEFOLDERPROMPT_INSTRUCTIONS"))
                                End If
                            End With
                    End Select

                Case genmAction.genmActionExcelFillCells
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' Any unmatched value defaults to Down, so the caption always
                                ' names a direction.
                                Select Case CType(.Value("FILLTYPE"), genmExcelFillCellsType)
                                    Case genmExcelFillCellsType.genmExcelFillCellsType_DOWN
                                        strTemp = "Down"
                                    Case genmExcelFillCellsType.genmExcelFillCellsType_RIGHT
                                        strTemp = "Right"
                                    Case genmExcelFillCellsType.genmExcelFillCellsType_UP
                                        strTemp = "Up"
                                    Case genmExcelFillCellsType.genmExcelFillCellsType_LEFT
                                        strTemp = "Left"
                                    Case Else
                                        strTemp = "Down"
                                End Select
                                strTemp = "Fill type:  " & strTemp
                            End With
                    End Select

                Case genmAction.genmActionFlipImage
                    Select Case intDetailLineNo
                        Case 1
                            ' strTemp is still empty at this point, so the start is just 'Flip
                            ' the'. With the open image and genmFlipImageType_BOTH, the full
                            ' caption is 'Flip the open image horizontally and vertically.'
                            strTemp = "Flip the" & strTemp
                            With mobjExtendedProperties
                                Select Case CType(.Value("TARGETIMAGETYPE"), genmTargetImageType)
                                    Case genmTargetImageType.genmTargetImageType_CURRENT
                                        strTemp = strTemp & " open image"
                                    Case genmTargetImageType.genmTargetImageType_FILE
                                        strTemp = strTemp & " image file"
                                End Select
                                Select Case CType(.Value("FLIPIMAGETYPE"), genmFlipImageType)
                                    Case genmFlipImageType.genmFlipImageType_HORIZONTAL
                                        strTemp = strTemp & " horizontally"
                                    Case genmFlipImageType.genmFlipImageType_VERTICAL
                                        strTemp = strTemp & " vertically"
                                    Case genmFlipImageType.genmFlipImageType_BOTH
                                        strTemp = strTemp & " horizontally and vertically"
                                End Select
                                strTemp = strTemp & "."
                            End With
                    End Select

                Case genmAction.genmActionPromptForFolder
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                If CBool(.Value("FILEFOLDERPROMPT_SHOWINSTRUCTIONS")) = False Then
                                    strTemp = "Prompt the user for a folder path."
                                Else
                                    strTemp = "Instructions:  " & CStr(.Value("FILEFOLDERPROMPT_INSTRUCTIONS"))
                                End If
                            End With
                    End Select

                Case genmAction.genmActionCopyToFromChooseOrTypeALetter,
                     genmAction.genmActionCopyToFromChooseOrTypeANumber,
                     genmAction.genmActionCopyToFromWhereAreWhatAmI
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' Unlike the fixed calls elsewhere, the address kind comes from
                                ' the EXCELTARGETTYPE property and is cast to genmControlType
                                ' before it is passed on.
                                strTemp = GetExcelAddressText(CType(.Value("EXCELTARGETTYPE"), genmControlType))
                            End With
                    End Select

                Case genmAction.genmActionExcelSetFormula
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Formula:  " & CStr(mobjExtendedProperties.Value("FORMULA"))
                    End Select

                Case genmAction.genmActionExcelFreezeWindows
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' Only top row and first column are named; every other freeze type
                                ' reads as freezing at the current selection.
                                Select Case CType(.Value("EXCELFREEZETYPE"), genmExcelFreezeType)
                                    Case genmExcelFreezeType.genmExcelFreezeType_TopRow
                                        strTemp = "Freeze top row."
                                    Case genmExcelFreezeType.genmExcelFreezeType_FirstColumn
                                        strTemp = "Freeze first column."
                                    Case Else
                                        strTemp = "Freeze panes at current selection."
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionFtpCreateFolder
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' CObj(...).ToString calls ToString on the stored object, so a
                                ' Nothing value raises an error that ends at PROC_ERR, whereas in
                                ' the CStr form used elsewhere a Nothing value simply adds nothing
                                ' to the concatenation.
                                strTemp = "New folder:  " & CObj(.Value("NEWFOLDERNAME")).ToString
                            End With
                    End Select

                Case genmAction.genmActionFtpDeleteFile
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                strTemp = "File to delete:  " & CObj(.Value("FILETODELETE")).ToString
                            End With
                    End Select

                Case genmAction.genmActionFtpDownloadFile
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                strTemp = "File to download:  " & CObj(.Value("FILETODOWNLOAD")).ToString
                            End With
                    End Select

                Case genmAction.genmActionFtpGoToFolder
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' NAVTYPE selects one of four descriptions; full path and
                                ' subfolder both show FOLDERPATH and differ only in their label.
                                Select Case CType(.Value("NAVTYPE"), genmFtpGoToFolderNavType)
                                    Case genmFtpGoToFolderNavType.genmFtpGoToFolderNavType_FullPath
                                        strTemp = "Folder:  " & CObj(.Value("FOLDERPATH")).ToString
                                    Case genmFtpGoToFolderNavType.genmFtpGoToFolderNavType_SubFolder
                                        strTemp = "Sub folder:  " & CObj(.Value("FOLDERPATH")).ToString
                                    Case genmFtpGoToFolderNavType.genmFtpGoToFolderNavType_ParentByNumOfLevels
                                        ' Example: STOPATROOT true and PARENTLEVELS 2 give 'Parent
                                        ' folder levels (Stop at root):  2'.
                                        strTemp = "Parent folder levels"
                                        If CBool(.Value("STOPATROOT")) Then
                                            strTemp = strTemp & " (Stop at root)"
                                        End If
                                        strTemp = strTemp & ":  " & CObj(.Value("PARENTLEVELS")).ToString
                                    Case genmFtpGoToFolderNavType.genmFtpGoToFolderNavType_Root
                                        strTemp = "Go to the Root folder."
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionFtpLogoff
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Disconnect from the FTP host."
                    End Select

                Case genmAction.genmActionFtpLogon
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Log on to the FTP host."
                    End Select

                Case genmAction.genmActionFtpRenameFile
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' The old and new names share one line, separated by ' | '.
                                strTemp = "File to rename:  " & CObj(.Value("FILETORENAME")).ToString & " | New file name:  " & CObj(.Value("NEWFILENAME")).ToString
                            End With
                    End Select

                Case genmAction.genmActionFtpUploadFile
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                strTemp = "File to upload:  " & CObj(.Value("FILETOUPLOAD")).ToString
                            End With
                    End Select

                Case genmAction.genmActionFullScreenMode
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' FULLSCREENMODEON is shown as On or Off rather than as the raw
                                ' Boolean.
                                strTemp = "Turn full screen mode:  " & CStr(IIf(CBool(.Value("FULLSCREENMODEON")), "On", "Off"))
                            End With
                    End Select

                Case genmAction.genmActionGetTargetInfo
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' INFOITEM holds a key, not display text. RetrieveTypeFromKey
                                ' turns it into a type, and RetrieveNameFromType turns that type
                                ' into the name shown after 'Info:  '.
                                strTemp = CStr(.Value("INFOITEM"))
                                Dim objInfoDefs As New CTargetInfoDefs
                                ' A new CTargetInfoDefs is created on each call, and the reference
                                ' is dropped straight after the two lookups.
                                strTemp = objInfoDefs.RetrieveNameFromType(objInfoDefs.RetrieveTypeFromKey(strTemp))
                                If Not objInfoDefs Is Nothing Then
                                    objInfoDefs = Nothing
                                End If
                                strTemp = "Info:  " & strTemp
                            End With
                    End Select

                Case genmAction.genmActionGetLabel
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                strTemp = "Label Name:  " & CStr(.Value("LABELNAME"))
                            End With
                    End Select

                Case genmAction.genmActionGoToLoop
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' Fixed loop targets get fixed sentences, the ahead, back and
                                ' specific-loop choices append LOOPGOTOVALUE, and an unmatched
                                ' type shows 'Unknown'.
                                Select Case CType(.Value("LOOPGOTOTYPE"), genmLoopGoToType)
                                    Case genmLoopGoToType.genmLoopGoToType_GO_TO_FIRST_LOOP
                                        strTemp = "Go to the first loop."
                                    Case genmLoopGoToType.genmLoopGoToType_GO_TO_LAST_LOOP
                                        strTemp = "Go to the last loop."
                                    Case genmLoopGoToType.genmLoopGoToType_GO_TO_PREVIOUS_LOOP
                                        strTemp = "Go to the previous loop."
                                    Case genmLoopGoToType.genmLoopGoToType_GO_TO_NEXT_LOOP
                                        strTemp = "Go to the next loop."
                                    Case genmLoopGoToType.genmLoopGoToType_GO_AHEAD
                                        strTemp = "Go forward a specific number of loops:  " & CStr(.Value("LOOPGOTOVALUE"))
                                    Case genmLoopGoToType.genmLoopGoToType_GO_BACK
                                        strTemp = "Go backward a specific number of loops:  " & CStr(.Value("LOOPGOTOVALUE"))
                                    Case genmLoopGoToType.genmLoopGoToType_GO_TO_LOOP
                                        strTemp = "Go to a specific loop number:  " & CStr(.Value("LOOPGOTOVALUE"))
                                    Case Else
                                        strTemp = "Unknown"
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionGoToRecord
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' RECORD selects the movement. When MARKRECORD exists and is true,
                                ' the sentence is prefixed with 'Mark the current record then'; a
                                ' missing MARKRECORD reads the same as false.
                                Select Case CType(.Value("RECORD"), genmGoToRecRecord)
                                    Case genmGoToRecRecord.genmGoToRec_FIRST_RECORD
                                        If .PropertyExists("MARKRECORD") Then
                                            If CBool(.Value("MARKRECORD")) Then
                                                strTemp = "Mark the current record then go to the first record."
                                            Else
                                                strTemp = "Go to the first record."
                                            End If
                                        Else
                                            strTemp = "Go to the first record."
                                        End If

                                    ' Previous and next movements also check SKIPRECORD; when it
                                    ' is missing or false, the plain previous-record wording is
                                    ' used.
                                    Case genmGoToRecRecord.genmGoToRec_PREVIOUS_RECORD
                                        If .PropertyExists("SKIPRECORD") Then
                                            If CBool(.Value("SKIPRECORD")) Then
                                                ' With skipping on, SKIPRECORDMARKED chooses the
                                                ' wording: true reads 'unmarked record' and false
                                                ' reads 'marked record'. Example: SKIPRECORD true,
                                                ' SKIPRECORDMARKED true and MARKRECORD true give
                                                ' 'Mark the current record then go to the previous
                                                ' unmarked record.'
                                                If CBool(.Value("SKIPRECORDMARKED")) Then
                                                    If .PropertyExists("MARKRECORD") Then
                                                        If CBool(.Value("MARKRECORD")) Then
                                                            strTemp = "Mark the current record then go to the previous unmarked record."
                                                        Else
                                                            strTemp = "Go to the previous unmarked record."
                                                        End If
                                                    Else
                                                        strTemp = "Go to the previous unmarked record."
                                                    End If
                                                Else
                                                    If .PropertyExists("MARKRECORD") Then
                                                        If CBool(.Value("MARKRECORD")) Then
                                                            strTemp = "Mark the current record then go to the previous marked record."
                                                        Else
                                                            strTemp = "Go to the previous marked record."
                                                        End If
                                                    Else
                                                        strTemp = "Go to the previous marked record."
                                                    End If
                                                End If

                                            Else
                                                If .PropertyExists("MARKRECORD") Then
                                                    If CBool(.Value("MARKRECORD")) Then
                                                        strTemp = "Mark the current record then go to the previous record."
                                                    Else
                                                        strTemp = "Go to the previous record."
                                                    End If
                                                Else
                                                    strTemp = "Go to the previous record."
                                                End If
                                            End If
                                        Else
                                            If .PropertyExists("MARKRECORD") Then
                                                If CBool(.Value("MARKRECORD")) Then
                                                    strTemp = "Mark the current record then go to the previous record."
                                                Else
                                                    strTemp = "Go to the previous record."
                                                End If
                                            Else
                                                strTemp = "Go to the previous record."
                                            End If
                                        End If

                                    ' Mirrors the previous-record branch with 'next' wording, so
                                    ' SKIPRECORD true with SKIPRECORDMARKED false and no
                                    ' MARKRECORD gives 'Go to the next marked record.'
                                    Case genmGoToRecRecord.genmGoToRec_NEXT_RECORD
                                        If .PropertyExists("SKIPRECORD") Then
                                            If CBool(.Value("SKIPRECORD")) Then
                                                If CBool(.Value("SKIPRECORDMARKED")) Then
                                                    If .PropertyExists("MARKRECORD") Then
                                                        If CBool(.Value("MARKRECORD")) Then
                                                            strTemp = "Mark the current record then go to the next unmarked record."
                                                        Else
                                                            strTemp = "Go to the next unmarked record."
                                                        End If
                                                    Else
                                                        strTemp = "Go to the next unmarked record."
                                                    End If
                                                Else
                                                    If .PropertyExists("MARKRECORD") Then
                                                        If CBool(.Value("MARKRECORD")) Then
                                                            strTemp = "Mark the current record then go to the next marked record."
                                                        Else
                                                            strTemp = "Go to the next marked record."
                                                        End If
                                                    Else
                                                        strTemp = "Go to the next marked record."
                                                    End If
                                                End If

                                            Else
                                                If .PropertyExists("MARKRECORD") Then
                                                    If CBool(.Value("MARKRECORD")) Then
                                                        strTemp = "Mark the current record then go to the next record."
                                                    Else
                                                        strTemp = "Go to the next record."
                                                    End If
                                                Else
                                                    strTemp = "Go to the next record."
                                                End If
                                            End If
                                        Else
                                            If .PropertyExists("MARKRECORD") Then
                                                If CBool(.Value("MARKRECORD")) Then
                                                    strTemp = "Mark the current record then go to the next record."
                                                Else
                                                    strTemp = "Go to the next record."
                                                End If
                                            Else
                                                strTemp = "Go to the next record."
                                            End If
                                        End If

                                    Case genmGoToRecRecord.genmGoToRec_LAST_RECORD
                                        If .PropertyExists("MARKRECORD") Then
                                            If CBool(.Value("MARKRECORD")) Then
                                                strTemp = "Mark the current record then go to the last record."
                                            Else
                                                strTemp = "Go to the last record."
                                            End If
                                        Else
                                            strTemp = "Go to the last record."
                                        End If

                                    ' A specific record appends SPECIFICRECORD as stored, with or
                                    ' without the marking prefix.
                                    Case genmGoToRecRecord.genmGoToRec_SPECIFIC_RECORD
                                        If .PropertyExists("MARKRECORD") Then
                                            If CBool(.Value("MARKRECORD")) Then
                                                strTemp = "Mark the current record then go to a specific record: " & CStr(.Value("SPECIFICRECORD"))
                                            Else
                                                strTemp = "Go to a specific record:  " & CStr(.Value("SPECIFICRECORD"))
                                            End If
                                        Else
                                            strTemp = "Go to a specific record:  " & CStr(.Value("SPECIFICRECORD"))
                                        End If

                                    Case Else
                                        strTemp = "Unknown"
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionGoToStart
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' Only genmGoToStart_CURRENT_START names the current task; every
                                ' other stored value names the startup task.
                                Select Case CType(.Value("STARTLOCATION"), genmGoToStart_StartLocation)
                                    Case genmGoToStart_StartLocation.genmGoToStart_CURRENT_START
                                        strTemp = "Go to the start of the Current Task."
                                    Case Else
                                        strTemp = "Go to the start of the Startup Task."
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionGrayscale
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' Names either the open image or the file path; an unmatched
                                ' target type leaves the caption empty.
                                Select Case CType(.Value("TARGETIMAGETYPE"), genmTargetImageType)
                                    Case genmTargetImageType.genmTargetImageType_CURRENT
                                        strTemp = "Grayscale the open image."
                                    Case genmTargetImageType.genmTargetImageType_FILE
                                        strTemp = "Grayscale the image file: " & CStr(.Value("TARGETIMAGEFILEPATH"))
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionHideAllExcelComments
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Hide all comments in the workbook."
                    End Select

                Case genmAction.genmActionHoverMouseAtTarget
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Hover the mouse over the target a specific amount of time."
                            ' HOVERTIME is shown as stored, through ToString, after the label.
                            strTemp = "Number of seconds to hover the mouse:  " & CObj(mobjExtendedProperties.Value("HOVERTIME")).ToString
                    End Select

                Case genmAction.genmActionIf
                    Select Case intDetailLineNo
                        Case 1
                            ' The caption reads like a statement: 'If', the left item, the
                            ' lower-cased operator, the right item when the operator takes one,
                            ' and 'Then'. Example: COMPARISONTYPE AUTO, ITEMA 5, OPERATOR 'Is
                            ' Greater Than' and ITEMB 3 give 'If 5 is greater than 3 Then'.
                            strTemp = "If "
                            With mobjExtendedProperties
                                ' ITEMA is shown bare for numeric comparisons (NUMERIC, or AUTO
                                ' with both items numeric) and for the interactive target phrases
                                ' listed, which are compared in upper case; anything else goes
                                ' through QuoteWrap. VB And and Or evaluate both sides, so
                                ' CBool(INTERACTIVE) and both IsNumeric tests run in every case,
                                ' and an INTERACTIVE value that CBool cannot convert raises an
                                ' error even for a plain numeric comparison.
                                If .Value("COMPARISONTYPE").ToString.ToUpper = "NUMERIC" _
                                        Or (.Value("COMPARISONTYPE").ToString.ToUpper = "AUTO" _
                                            And IsNumeric(.Value("ITEMA")) And IsNumeric(.Value("ITEMB"))) _
                                        Or ((CBool(.Value("INTERACTIVE")) _
                                            And .Value("ITEMA").ToString.ToUpper = "THE TARGET") _
                                             Or (CBool(.Value("INTERACTIVE")) _
                                                 And .Value("ITEMA").ToString.ToUpper = "THE TARGET'S TEXT") _
                                             Or (CBool(.Value("INTERACTIVE")) _
                                                 And .Value("ITEMA").ToString.ToUpper = "THE TARGET'S CAPTION") _
                                             Or (CBool(.Value("INTERACTIVE")) _
                                                 And .Value("ITEMA").ToString.ToUpper = "THE TARGET'S VALUE") _
                                             Or (CBool(.Value("INTERACTIVE")) _
                                                 And .Value("ITEMA").ToString.ToUpper = "THE TARGET'S ITEM COUNT") _
                                             Or (CBool(.Value("INTERACTIVE")) _
                                                 And .Value("ITEMA").ToString.ToUpper = "THE HIGHLIGHT")) _
                                        Then
                                    strTemp = strTemp _
                                        & CStr(.Value("ITEMA"))
                                Else
                                    ' Any other left item goes through mobjFTWin32.QuoteWrap
                                    ' before it is appended.
                                    strTemp = strTemp _
                                        & mobjFTWin32.QuoteWrap(CStr(.Value("ITEMA")))
                                End If

                                ' Trimming removes any trailing space before a single space and
                                ' the lower-cased operator are appended, so 'Is Not Blank' appears
                                ' as 'is not blank'.
                                strTemp = (strTemp.Trim) & " " & CObj(.Value("OPERATOR")).ToString.ToLower
                                ' Unary operators take no right item: IS FOUND and IS NOT FOUND on
                                ' an interactive 'The Target', the row and column position tests
                                ' on an interactive 'The Highlight', and the blank and numeric
                                ' tests for any left item. Example: INTERACTIVE true, ITEMA 'The
                                ' Target' and OPERATOR 'Is Found' give 'If The Target is found
                                ' Then'. VB gives And priority over Or, which is how the three
                                ' groups combine.
                                If (CBool(.Value("INTERACTIVE")) And .Value("ITEMA").ToString.ToUpper = "THE TARGET") _
                                        And (.Value("OPERATOR").ToString.ToUpper = "IS FOUND" _
                                             Or .Value("OPERATOR").ToString.ToUpper = "IS NOT FOUND") _
                                    Or (CBool(.Value("INTERACTIVE")) And .Value("ITEMA").ToString.ToUpper = "THE HIGHLIGHT" _
                                        And (.Value("OPERATOR").ToString.ToUpper = "IS IN THE FIRST ROW" _
                                             Or .Value("OPERATOR").ToString.ToUpper = "IS IN THE LAST ROW" _
                                             Or .Value("OPERATOR").ToString.ToUpper = "IS IN THE FIRST COLUMN" _
                                             Or .Value("OPERATOR").ToString.ToUpper = "IS IN THE LAST COLUMN" _
                                             Or .Value("OPERATOR").ToString.ToUpper = "IS NOT IN THE FIRST ROW" _
                                             Or .Value("OPERATOR").ToString.ToUpper = "IS NOT IN THE LAST ROW" _
                                             Or .Value("OPERATOR").ToString.ToUpper = "IS NOT IN THE FIRST COLUMN" _
                                             Or .Value("OPERATOR").ToString.ToUpper = "IS NOT IN THE LAST COLUMN" _
                                             Or .Value("OPERATOR").ToString.ToUpper = "IS IN A SPECIFIC ROW" _
                                             Or .Value("OPERATOR").ToString.ToUpper = "IS IN A SPECIFIC COLUMN")) _
                                            Or (.Value("OPERATOR").ToString.ToUpper = "IS BLANK" _
                                            Or .Value("OPERATOR").ToString.ToUpper = "IS NOT BLANK" _
                                            Or .Value("OPERATOR").ToString.ToUpper = "IS NUMERIC" _
                                            Or .Value("OPERATOR").ToString.ToUpper = "IS NOT NUMERIC") Then
                                    ' Do nothing.

                                ElseIf .Value("COMPARISONTYPE").ToString.ToUpper = "NUMERIC" _
                                        Or (.Value("COMPARISONTYPE").ToString.ToUpper = "AUTO" _
                                            And IsNumeric(.Value("ITEMA")) And IsNumeric(.Value("ITEMB"))) Then
                                    ' Numeric comparisons show ITEMB bare, using the same
                                    ' NUMERIC-or-AUTO test as the left item, so in that case both
                                    ' items appear unquoted.
                                    strTemp = strTemp _
                           & " " _
                           & CStr(.Value("ITEMB"))

                                Else
                                    ' All other right items go through QuoteWrap.
                                    strTemp = strTemp _
                           & " " _
                           & mobjFTWin32.QuoteWrap(CStr(.Value("ITEMB")))
                                End If
                                ' Trimming before ' Then' keeps a single space even when no right
                                ' item was appended.
                                strTemp = (strTemp.Trim) & " Then"
                            End With
                    End Select

                Case genmAction.genmActionIfDetected
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Determines if a matching pixel is found."
                    End Select

                Case genmAction.genmActionJoinImages
                    Select Case intDetailLineNo
                        Case 1
                            ' The side comes first and then the image it is joined to, so BELOW
                            ' with the open image gives 'Join to bottom: The open image.'
                            strTemp = "Join to "
                            With mobjExtendedProperties
                                Select Case CType(.Value("JOINIMAGETYPE"), genmJoinImagesType)
                                    Case genmJoinImagesType.genmJoinImagesType_BELOW
                                        strTemp = strTemp & "bottom: "
                                    Case genmJoinImagesType.genmJoinImagesType_LEFT_SIDE
                                        strTemp = strTemp & "left side: "
                                    Case genmJoinImagesType.genmJoinImagesType_RIGHT_SIDE
                                        strTemp = strTemp & "Right side: "
                                    Case genmJoinImagesType.genmJoinImagesType_TOP
                                        strTemp = strTemp & "top: "
                                End Select
                                ' For a file target, the path is shown followed by a period; an
                                ' unmatched target type leaves the text ending after the side
                                ' phrase.
                                Select Case CType(.Value("TARGETIMAGETYPE"), genmTargetImageType)
                                    Case genmTargetImageType.genmTargetImageType_CURRENT
                                        strTemp = strTemp & "The open image."
                                    Case genmTargetImageType.genmTargetImageType_FILE
                                        strTemp = strTemp _
                                                & CStr(.Value("TARGETIMAGEFILEPATH")) _
                                                & "."
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionExcelShiftRowsOrColumns
                    Select Case intDetailLineNo
                        Case 1
                            ' SHIFTRIGHT chooses the direction word, and the address description
                            ' from GetExcelAddressText follows after ' - '.
                            If CBool(mobjExtendedProperties.Value("SHIFTRIGHT")) Then
                                strTemp = "Shift Right"
                            Else
                                strTemp = "Shift Down"
                            End If
                            strTemp = strTemp _
                                    & " - " _
                                    & Me.GetExcelAddressText(genmControlType.genmControlType_ExcelTargetCell)
                    End Select

                Case genmAction.genmActionExcelClearAllRowsOrColumns
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = Me.GetExcelAddressText(genmControlType.genmControlType_ExcelTargetRange)
                    End Select

                Case genmAction.genmActionExcelShiftRowsOrColumnsInChoosenCell
                    Select Case intDetailLineNo
                        Case 1
                            If CBool(mobjExtendedProperties.Value("SHIFTRIGHT")) Then
                                strTemp = "Shift Right"
                            Else
                                strTemp = "Shift Down"
                            End If
                            strTemp = strTemp _
                                    & " - " _
                                    & Me.GetExcelAddressText(genmControlType.genmControlType_ExcelTargetCell)
                    End Select

                Case genmAction.genmActionExcelClearChoosenRowOrColumn
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = Me.GetExcelAddressText(genmControlType.genmControlType_ExcelTargetRange)
                    End Select

                Case genmAction.genmActionExcelSelectChoosenRowOrColumn
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = Me.GetExcelAddressText(genmControlType.genmControlType_ExcelTargetRowCol)
                    End Select

                Case genmAction.genmActionExcelInsertChoosenRowOrColumn
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = Me.GetExcelAddressText(genmControlType.genmControlType_ExcelTargetRowCol)
                    End Select

                Case genmAction.genmActionExcelSelectWorksheet
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Toggle the selection state of the target cells."
                    End Select

                Case genmAction.genmActionKillProcess
                    Select Case intDetailLineNo
                        Case 1
                            ' The process is shown as stored, through ToString.
                            strTemp = "Process:  " & CObj(mobjExtendedProperties.Value("PROCESS")).ToString
                    End Select

                Case genmAction.genmActionLabel
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Label Name:  " & CStr(mobjExtendedProperties.Value("LABELNAME"))
                    End Select

                Case genmAction.genmActionLabelPosition
                    Select Case intDetailLineNo
                        Case 1
                            ' The label text itself is the caption, with no prefix.
                            strTemp = CStr(mobjExtendedProperties.Value("LABELTEXT"))
                    End Select

                Case genmAction.genmActionLaunchApplication
                    Select Case intDetailLineNo
                        Case 1
                            ' The trimmed APPNAME is used first; only when it is blank is the name
                            ' derived from EXEPATH.
                            strTemp = Trim(CStr(mobjExtendedProperties.Value("APPNAME")))
                            If strTemp = "" Then
                                Dim strTempDrive As String = ""
                                Dim strTempDirectory As String = ""
                                Dim strTempFileTitle As String = ""
                                Dim strTempExtension As String = ""
                                Dim blnTempFullPathDeterminable As Boolean = False
                                ' GetPathElements returns its parts through the ByRef variables
                                ' declared above. Only the directory and file-title parts are
                                ' used; the drive and extension parts are left out.
                                mobjFTWin32.GetPathElements(CStr(mobjExtendedProperties.Value("EXEPATH")),
                                                            strTempDrive,
                                                            strTempDirectory,
                                                            strTempFileTitle,
                                                            strTempExtension,
                                                            blnTempFullPathDeterminable)
                                strTemp = strTempDirectory & strTempFileTitle
                                ' If those two parts are both empty, the trimmed raw EXEPATH is
                                ' shown instead.
                                If strTemp = "" Then
                                    strTemp = Trim(CStr(mobjExtendedProperties.Value("EXEPATH")))
                                End If
                            End If
                            strTemp = "Application:  " & strTemp
                    End Select

                Case genmAction.genmActionLockWorkstation
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Lock the workstation"
                            With mobjExtendedProperties
                                ' LOCKTYPE decides whether the script is described as stopping or
                                ' continuing; any other value just closes the sentence.
                                Select Case CInt((.Value("LOCKTYPE")))
                                    Case genmLockType.genmLockType_STOP_TASK
                                        strTemp = strTemp & " and stop the script."
                                    Case genmLockType.genmLockType_CONTINUE_TASK
                                        strTemp = strTemp & " and continue running the script."
                                    Case Else
                                        strTemp = strTemp & "."
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionLoopQueue
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' A fixed count shows LOOPENDVALUE, a list loop shows
                                ' LOOPLISTNAME, forever needs no value, and any other type reads
                                ' 'Unknown'.
                                Select Case CType(.Value("LOOPTYPE"), genmLoopType)
                                    Case genmLoopType.genmLoopType_SPECIFICAMOUNT
                                        strTemp = "Run the loop a specific number of times:  " & CStr(.Value("LOOPENDVALUE"))
                                    Case genmLoopType.genmLoopType_FOREVER
                                        strTemp = "Run the loop forever."
                                    Case genmLoopType.genmLoopType_FILEFOLDERLIST
                                        strTemp = "Loop through a File & Folder List:  " & CStr(.Value("LOOPLISTNAME"))
                                    Case Else
                                        strTemp = "Unknown"
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionNavigate
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' The template selects the kind of new session described; an
                                ' unmatched TEMPLATE leaves the caption empty.
                                Select Case CType(.Value("TEMPLATE"), genmReflectionTemplate)
                                    Case genmReflectionTemplate.genmReflectionTemplate_NEW_3270
                                        strTemp = "Create a new 3270 terminal session."
                                    Case genmReflectionTemplate.genmReflectionTemplate_NEW_5250
                                        strTemp = "Create a new 5250 terminal session."
                                    Case genmReflectionTemplate.genmReflectionTemplate_NEW_VT
                                        strTemp = "Create a new VT terminal session."
                                    Case genmReflectionTemplate.genmReflectionTemplate_NEW_WEB_FORM
                                        strTemp = "Create a new Web page session."
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionNewRecord
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' Each branch describes marking records; a range shows its two
                                ' ends, so 3 and 9 give 'Mark a record range:  3 thru 9'.
                                Select Case CType(.Value("TARGETRECORD"), genmTargetRecord)
                                    Case genmTargetRecord.genmTargetRecord_CURRENT_RECORD
                                        strTemp = "Mark the current record."

                                    Case genmTargetRecord.genmTargetRecord_PREVIOUS_RECORD
                                        strTemp = "Mark the previous record."

                                    Case genmTargetRecord.genmTargetRecord_NEXT_RECORD
                                        strTemp = "Mark the next record."

                                    Case genmTargetRecord.genmTargetRecord_ALL_RECORDS
                                        strTemp = "Mark all records."

                                    Case genmTargetRecord.genmTargetRecord_SPECIFIC_RECORD
                                        strTemp = "Mark a specific record:  " & CObj(.Value("SPECIFICRECORD")).ToString

                                    Case genmTargetRecord.genmTargetRecord_RECORD_RANGE
                                        strTemp = "Mark a record range:  " & CObj(.Value("MARKRECORDSTARTRECORD")).ToString & " thru " & CObj(.Value("MARKRECORDENDRECORD")).ToString
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionSelectWindowsMenuItem
                    Select Case intDetailLineNo
                        Case 1
                            ' Builds a path of menu captions by adding each level in front of the
                            ' previous ones, so the highest index ends up first: captions A, B and
                            ' C at levels 1, 2 and 3 give 'Menu Item:  C - B - A'. A depth of 0
                            ' skips the loop and leaves just the label.
                            For intCount As Integer = 1 To mintMenuParentageDepth
                                If intCount > 1 Then
                                    strTemp = " - " & strTemp
                                End If
                                ' Adding each caption in front rather than behind is what reverses
                                ' the order of the levels; the ' - ' separator is added before
                                ' this step from the second level on.
                                strTemp = GetParentMenuCaption(intCount) & strTemp
                            Next
                            strTemp = "Menu Item:  " & strTemp
                    End Select

                Case genmAction.genmActionExcelMergeCells
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' Any unmatched merge type reads as Merge & Center, the same as
                                ' that member.
                                Select Case CType(.Value("MERGETYPE"), genmExcelMergeType)
                                    Case genmExcelMergeType.genmExcelMergeType_MergeAndCenter
                                        strTemp = "Merge & Center"

                                    Case genmExcelMergeType.genmExcelMergeType_MergeAcross
                                        strTemp = "Merge Across"

                                    Case genmExcelMergeType.genmExcelMergeType_MergeCells
                                        strTemp = "Merge Cells"

                                    Case Else
                                        strTemp = "Merge & Center"

                                End Select
                            End With
                            strTemp = "Merge type:  " & strTemp
                    End Select

                Case genmAction.genmActionMnemonic
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Mnemonic:  " & CStr(mobjExtendedProperties.Value("MNEMONIC"))
                    End Select

                Case genmAction.genmActionMouseDown
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Press and hold"
                            With mobjExtendedProperties
                                ' An unrecognised button reads as 'a mouse button', giving 'Press
                                ' and hold a mouse button.'
                                Select Case CType(.Value("MOUSEBUTTON"), genmMouseButton)
                                    Case genmMouseButton.genmMouseButton_LEFT
                                        strTemp = strTemp & " the left"
                                    Case genmMouseButton.genmMouseButton_RIGHT
                                        strTemp = strTemp & " the right"
                                    Case Else
                                        strTemp = strTemp & " a"
                                End Select
                                strTemp = strTemp & " mouse button."
                            End With
                    End Select

                Case genmAction.genmActionMouseProgramming
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Performs a series of continuous, uninterrupted Mouse Actions."
                    End Select

                Case genmAction.genmActionMouseUp
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Release"
                            With mobjExtendedProperties
                                Select Case CType(.Value("MOUSEBUTTON"), genmMouseButton)
                                    Case genmMouseButton.genmMouseButton_LEFT
                                        strTemp = strTemp & " the left"
                                    Case genmMouseButton.genmMouseButton_RIGHT
                                        strTemp = strTemp & " the right"
                                    Case Else
                                        strTemp = strTemp & " a"
                                End Select
                                strTemp = strTemp & " mouse button."
                            End With
                    End Select

                Case genmAction.genmActionMoveCursor
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' Exact moves show the stored row and column. Relative moves build
                                ' a description in parentheses from a vertical part and a
                                ' horizontal part.
                                Select Case CType(.Value("MOVETYPE"), genmMoveCursorMoveType)
                                    Case genmMoveCursorMoveType.genmMoveCursorMoveType_EXACT_POS
                                        strTemp = "Move the cursor to Row: " & CStr(.Value("HLLAPI_ROW")) & ", Col: " & CStr(.Value("HLLAPI_COL")) & "."
                                        strTemp = "Move to Row " & CStr(.Value("HLLAPI_ROW")) & ",  Column " & CStr(.Value("HLLAPI_COL")) & "."

                                    Case genmMoveCursorMoveType.genmMoveCursorMoveType_RELATIVE_POS
                                        ' The double space at the end of this prefix is removed by
                                        ' the final Trim when neither direction applies, leaving
                                        ' 'Move relative to target'.
                                        strTemp = "Move relative to target  "
                                        ' blnIsVerticalValid starts true and is cleared only when
                                        ' VERTICALCHANGE matches none of the four vertical
                                        ' choices; the horizontal flag is decided separately
                                        ' below.
                                        Dim blnIsVerticalValid As Boolean = True
                                        Dim blnIsHorizontalValid As Boolean
                                        Select Case CType(.Value("VERTICALCHANGE"), genmMoveCursorVerticalChange)
                                            Case genmMoveCursorVerticalChange.genmMoveCursorVerticalChange_DOWN
                                                strTemp = strTemp & "(Move down " & CStr(.Value("VERTICALROWS")) & " row"
                                                ' Counts are plural unless they convert to exactly
                                                ' 1, and a non-numeric count, such as a variable
                                                ' reference, is always treated as plural.
                                                If IsNumeric(CStr(.Value("VERTICALROWS"))) Then
                                                    If CInt(.Value("VERTICALROWS")) <> 1 Then
                                                        strTemp = strTemp & "s"
                                                    End If
                                                Else
                                                    strTemp = strTemp & "s"
                                                End If
                                            Case genmMoveCursorVerticalChange.genmMoveCursorVerticalChange_UP
                                                strTemp = strTemp & "(Move up " & CStr(.Value("VERTICALROWS")) & " row"
                                                If IsNumeric(.Value("VERTICALROWS")) Then
                                                    If CInt(.Value("VERTICALROWS")) <> 1 Then
                                                        strTemp = strTemp & "s"
                                                    End If
                                                Else
                                                    strTemp = strTemp & "s"
                                                End If

                                            Case genmMoveCursorVerticalChange.genmMoveCursorVerticalChange_FIRST_ROW
                                                strTemp = strTemp & "(Move to first row"

                                            Case genmMoveCursorVerticalChange.genmMoveCursorVerticalChange_LAST_ROW
                                                strTemp = strTemp & "(Move to last row"
                                            Case Else
                                                blnIsVerticalValid = False
                                        End Select

                                        ' A horizontal part is present unless HORIZCHANGE is the
                                        ' NONE member.
                                        If CType(.Value("HORIZCHANGE"), genmMoveCursorHorizontalChange) = genmMoveCursorHorizontalChange.genmMoveCursorHorizontalChange_NONE Then
                                            blnIsHorizontalValid = False
                                        Else
                                            blnIsHorizontalValid = True
                                        End If

                                        ' Joining rule: with only a horizontal part, the
                                        ' parenthesis is opened here with '(Move '; with both
                                        ' parts, they are joined by ' and '.
                                        If blnIsVerticalValid = False And blnIsHorizontalValid = True Then
                                            strTemp = strTemp & "(Move "
                                        ElseIf blnIsVerticalValid = True And blnIsHorizontalValid = True Then
                                            strTemp = strTemp & " and "
                                        End If

                                        If blnIsHorizontalValid = True Then
                                            Select Case CType(.Value("HORIZCHANGE"), genmMoveCursorHorizontalChange)
                                                Case genmMoveCursorHorizontalChange.genmMoveCursorHorizontalChange_RIGHT
                                                    strTemp = strTemp & "right " & CStr(.Value("HORIZCOLS")) & " column"
                                                    ' Columns use the same singular and plural rule, so
                                                    ' 1 gives 'column' and 3 gives 'columns'.
                                                    If IsNumeric(.Value("HORIZCOLS")) Then
                                                        If CInt(.Value("HORIZCOLS")) <> 1 Then
                                                            strTemp = strTemp & "s"
                                                        Else
                                                        End If
                                                    Else
                                                        strTemp = strTemp & "s"
                                                    End If
                                                Case genmMoveCursorHorizontalChange.genmMoveCursorHorizontalChange_LEFT
                                                    strTemp = strTemp & "left " & CStr(.Value("HORIZCOLS")) & " column"
                                                    If IsNumeric(CStr(.Value("HORIZCOLS"))) Then
                                                        If CInt(.Value("HORIZCOLS")) <> 1 Then
                                                            strTemp = strTemp & "s"
                                                        Else
                                                        End If
                                                    Else
                                                        strTemp = strTemp & "s"
                                                    End If

                                                Case genmMoveCursorHorizontalChange.genmMoveCursorHorizontalChange_FIRST_COLUMN
                                                    strTemp = strTemp & "to first column"

                                                Case genmMoveCursorHorizontalChange.genmMoveCursorHorizontalChange_LAST_COLUMN
                                                    strTemp = strTemp & "to last column"

                                                Case Else
                                                    blnIsHorizontalValid = False
                                            End Select
                                        End If
                                        ' The closing parenthesis is added only when a part was
                                        ' written. Example: down 2 and right 1 give 'Move relative
                                        ' to target  (Move down 2 rows and right 1 column)'; left
                                        ' 3 alone gives 'Move relative to target  (Move left 3
                                        ' columns)'.
                                        If blnIsVerticalValid = True Or blnIsHorizontalValid = True Then
                                            strTemp = strTemp & ")"
                                        End If
                                        strTemp = Trim(strTemp)
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionMoveRowsOrCols
                    Select Case intDetailLineNo
                        Case 1
                            ' FriendlyPropertyStr turns the row and column settings into display
                            ' text, and the two are joined with '; '.
                            strTemp = FriendlyPropertyStr("ROWTYPE") & "; " & FriendlyPropertyStr("COLTYPE")
                    End Select

                Case genmAction.genmActionMoveMouse
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Move the mouse cursor"
                            With mobjExtendedProperties
                                ' The move type adds the destination phrase; any other value ends
                                ' the sentence after 'Move the mouse cursor'.
                                Select Case CType(.Value("MOVEMOUSETYPE"), genmMoveMouseType)
                                    Case genmMoveMouseType.genmMoveMouseType_AT_TARGET
                                        strTemp = strTemp & " to a target."
                                    Case genmMoveMouseType.genmMoveMouseType_AT_POS
                                        strTemp = strTemp & " to a specific screen position."
                                    Case genmMoveMouseType.genmMoveMouseType_RELATIVE_POS
                                        strTemp = strTemp & " relative to its current position."
                                    Case Else
                                        strTemp = strTemp & "."
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionModeOrMoveRows
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' Column and row moves are independent, and each adds its own
                                ' 'Move ...:  distance' part. Both together give 'Move Right:  2,
                                ' Move Down:  3'; neither leaves the caption empty.
                                If CBool(.Value("MOVECOLUMN")) Then
                                    strTemp = "Move "
                                    If CBool(.Value("MOVECOLUMNRIGHT")) Then
                                        strTemp = strTemp & "Right"
                                    Else
                                        strTemp = strTemp & "Left"
                                    End If
                                    strTemp = strTemp _
                                            & ":  " _
                                            & CStr(.Value("COLUMNDISTANCE"))
                                End If
                                If CBool(.Value("MOVEROW")) Then
                                    ' The separator is written only when the column part is
                                    ' already present.
                                    If strTemp <> "" Then
                                        strTemp = strTemp & ",  "
                                    End If
                                    strTemp = strTemp & "Move "
                                    If CBool(.Value("MOVEROWDOWN")) Then
                                        strTemp = strTemp & "Down"
                                    Else
                                        strTemp = strTemp & "Up"
                                    End If
                                    strTemp = strTemp _
                                            & ":  " _
                                            & CStr(.Value("ROWDISTANCE"))
                                End If
                            End With
                    End Select

                Case genmAction.genmActionExcelMoveWorksheet
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Move "
                            With mobjExtendedProperties
                                ' The sheet is identified first and the direction follows, so a
                                ' sheet named Data moved right with MOVERIGHT 2 gives: Move sheet
                                ' name 'Data' right 2.
                                Select Case CType(.Value("TARGETSHEETTYPE"), genmExcelTargetSheetType)
                                    Case genmExcelTargetSheetType.genmExcelTargetSheetType_ACTIVE_SHEET
                                        strTemp = strTemp & "the active sheet"

                                    Case genmExcelTargetSheetType.genmExcelTargetSheetType_SHEET_NAME
                                        strTemp = strTemp & "sheet name '" & CStr(.Value("SHEETNAME")) & "'"

                                    Case genmExcelTargetSheetType.genmExcelTargetSheetType_SHEET_NUMBER
                                        strTemp = strTemp & "sheet number " & CStr(.Value("SHEETNUMBER"))

                                    Case Else
                                        strTemp = strTemp & "the sheet"
                                End Select

                                ' Right and left each append their own stored distance, MOVERIGHT
                                ' or MOVELEFT; an unmatched direction adds nothing before the
                                ' closing period.
                                Select Case CType(.Value("DIRECTION"), genmExcelMoveSheetDirection)
                                    Case genmExcelMoveSheetDirection.genmExcelMoveSheetDirection_RIGHT
                                        strTemp = strTemp & " right " & CStr(.Value("MOVERIGHT"))

                                    Case genmExcelMoveSheetDirection.genmExcelMoveSheetDirection_LEFT
                                        strTemp = strTemp & " left " & CStr(.Value("MOVELEFT"))

                                    Case genmExcelMoveSheetDirection.genmExcelMoveSheetDirection_FIRST
                                        strTemp = strTemp & " first"

                                    Case genmExcelMoveSheetDirection.genmExcelMoveSheetDirection_LAST
                                        strTemp = strTemp & " last"

                                    Case genmExcelMoveSheetDirection.genmExcelMoveSheetDirection_SPECIFIC_POSITION
                                        strTemp = strTemp & " to position " & CStr(.Value("SPECIFICPOSITION"))
                                End Select
                            End With
                            strTemp = strTemp & "."
                    End Select

                Case genmAction.genmActionMoveWindow
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' Window positions map to fixed phrases; an unmatched LOCATION
                                ' shows '[Unknown]'.
                                Select Case CType(.Value("LOCATION"), genmMoveWindowLocation)
                                    Case genmMoveWindowLocation.genmMoveWindowLocation_TOPLEFTCORNER
                                        strTemp = "Top left corner of the screen"

                                    Case genmMoveWindowLocation.genmMoveWindowLocation_TOPRIGHTCORNER
                                        strTemp = "Top right corner of the screen"

                                    Case genmMoveWindowLocation.genmMoveWindowLocation_BOTTOMLEFTCORNER
                                        strTemp = "Bottom left corner of the screen"

                                    Case genmMoveWindowLocation.genmMoveWindowLocation_BOTTOMRIGHTCORNER
                                        strTemp = "Bottom right corner of the screen"

                                    Case genmMoveWindowLocation.genmMoveWindowLocation_TOPMIDDLE
                                        strTemp = "Top middle of the screen"

                                    Case genmMoveWindowLocation.genmMoveWindowLocation_BOTTOMMIDDLE
                                        strTemp = "Bottom middle of the screen"

                                    Case genmMoveWindowLocation.genmMoveWindowLocation_LEFTMIDDLE
                                        strTemp = "Left middle of the screen"

                                    Case genmMoveWindowLocation.genmMoveWindowLocation_RIGHTMIDDLE
                                        strTemp = "Right middle of the screen"

                                    Case genmMoveWindowLocation.genmMoveWindowLocation_CENTER
                                        strTemp = "Centered on the screen"

                                    Case genmMoveWindowLocation.genmMoveWindowLocation_CENTER_LEFT
                                        strTemp = "Centered on left half of screen"

                                    Case genmMoveWindowLocation.genmMoveWindowLocation_CENTER_RIGHT
                                        strTemp = "Centered on right half of screen"

                                    Case genmMoveWindowLocation.genmMoveWindowLocation_CENTER_TOP
                                        strTemp = "Centered on top half of screen"

                                    Case genmMoveWindowLocation.genmMoveWindowLocation_CENTER_BOTTOM
                                        strTemp = "Centered on bottom half of screen"

                                    Case genmMoveWindowLocation.genmMoveWindowLocation_SPECIFIC_POS
                                        ' Example: SPECIFICX 100 and SPECIFICY 50 give 'Specific
                                        ' location:  (X: 100, Y: 50)'.
                                        strTemp = "Specific location:  (X: " _
                                                & CStr(.Value("SPECIFICX")) _
                                                & ", Y: " _
                                                & CStr(.Value("SPECIFICY")) _
                                                & ")"
                                    Case Else
                                        strTemp = "[Unknown]"
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionMuteUnmuteSpeakers
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' TYPE selects mute, unmute or toggle; an unmatched value leaves
                                ' the caption empty.
                                Select Case CType(.Value("TYPE"), genmMuteUnmuteType)
                                    Case genmMuteUnmuteType.genmMuteUnmuteType_MUTE
                                        strTemp = "Mute the speakers."
                                    Case genmMuteUnmuteType.genmMuteUnmuteType_UNMUTE
                                        strTemp = "Unmute the speakers."
                                    Case genmMuteUnmuteType.genmMuteUnmuteType_TOGGLE
                                        strTemp = "Toggle the mute state of the speakers."
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionNavigateURL
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' Only a specific URL shows stored data. The other navigation
                                ' choices are single words, and an unmatched TYPE shows
                                ' '[Unknown]'.
                                Select Case CType(.Value("TYPE"), genmNavigateWebType)
                                    Case genmNavigateWebType.genmNavigateWebType_SPECIFIC
                                        strTemp = "Specific URL:  " & CStr(.Value("URL"))
                                    Case genmNavigateWebType.genmNavigateWebType_HOME
                                        strTemp = "Home"
                                    Case genmNavigateWebType.genmNavigateWebType_PREVIOUS
                                        strTemp = "Previous"
                                    Case genmNavigateWebType.genmNavigateWebType_NEXT
                                        strTemp = "Next"
                                    Case genmNavigateWebType.genmNavigateWebType_REFRESH
                                        strTemp = "Refresh"
                                    Case Else
                                        strTemp = "[Unknown]"
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionNextLoop
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Go to the next loop."
                    End Select

                Case genmAction.genmActionNote
                    Select Case intDetailLineNo
                        Case 1
                            ' A note's caption is the note text held in mstrNotes, not an extended
                            ' property.
                            strTemp = mstrNotes
                    End Select

                Case genmAction.genmActionOpenFile
                    Select Case intDetailLineNo
                        Case 1
                            ' The source path goes through QuoteWrap before the label is added.
                            strTemp = "File:  " & mobjFTWin32.QuoteWrap(CStr(mobjExtendedProperties.Value("SOURCEPATH")))
                    End Select

                Case genmAction.genmActionOpenDocument
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Document:  " & CStr(mobjExtendedProperties.Value("FILEPATH"))
                    End Select

                Case genmAction.genmActionOpenFileTemplate
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "File:  " & CStr(mobjExtendedProperties.Value("FILETOOPEN"))
                    End Select

                Case genmAction.genmActionOpenFolder
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Folder:  " & CStr(mobjExtendedProperties.Value("FOLDER"))
                    End Select

                Case genmAction.genmActionOpenImage
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "File:  " & CStr(mobjExtendedProperties.Value("IMAGEFILEPATH"))
                    End Select

                Case genmAction.genmActionOpenPdf
                    Select Case intDetailLineNo
                        Case 1
                            ' The connection letter goes in parentheses, then the application
                            ' phrase, then the file path after two spaces.
                            strTemp = "Open the PDF (connection " & CStr(mobjExtendedProperties.Value("LETTERTOASSIGN")) & ") "
                            With mobjExtendedProperties
                                ' PDFAPP selects which application is named; any other value
                                ' leaves only the colon before the path.
                                Select Case CType(.Value("PDFAPP"), genmPdfApp)
                                    Case genmPdfApp.genmPdfApp_Acrobat
                                        strTemp = strTemp & "using Adobe Acrobat:"
                                    Case genmPdfApp.genmPdfApp_Reader
                                        strTemp = strTemp & "using Adobe Reader:"
                                    Case Else
                                        strTemp = strTemp & ":"
                                End Select
                            End With
                            strTemp = strTemp & "  " & CStr(mobjExtendedProperties.Value("FILEPATH"))
                    End Select

                Case genmAction.genmActionOpenWorkbook
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Open the"
                            ' USEPWTOOPEN adds 'password protected' to the sentence; no password
                            ' value is read here.
                            If CBool(mobjExtendedProperties.Value("USEPWTOOPEN")) = True Then
                                strTemp = strTemp & " password protected"
                            End If
                            strTemp = strTemp & " workbook (connection " & CStr(mobjExtendedProperties.Value("LETTERTOASSIGN")) & "):  " & CStr(mobjExtendedProperties.Value("FILEPATH"))
                    End Select

                Case genmAction.genmActionPadImage
                    Select Case intDetailLineNo
                        Case 1
                            ' PADIMAGETYPE maps each combination of sides to a phrase that is
                            ' appended to 'Pad the '.
                            strTemp = "Pad the "
                            With mobjExtendedProperties
                                Select Case CType(.Value("PADIMAGETYPE"), genmPadImageType)
                                    Case genmPadImageType.genmImageType_BOTTOM
                                        strTemp = strTemp & "bottom side of the image"
                                    Case genmPadImageType.genmImageType_TOP
                                        strTemp = strTemp & "top side of the image"
                                    Case genmPadImageType.genmImageType_LEFT
                                        strTemp = strTemp & "left side of the image"
                                    Case genmPadImageType.genmImageType_RIGHT
                                        strTemp = strTemp & "right side of the image"
                                    Case genmPadImageType.genmImageType_TOP_BOTTOM
                                        strTemp = strTemp & "top and bottom sides of the image"
                                    Case genmPadImageType.genmImageType_TOP_LEFT
                                        strTemp = strTemp & "top and left sides of the image"
                                    Case genmPadImageType.genmImageType_LEFT_RIGHT
                                        strTemp = strTemp & "left and right sides of the image"
                                    Case genmPadImageType.genmImageType_RIGHT_BOTTOM
                                        strTemp = strTemp & "bottom and right sides of the image"
                                    Case genmPadImageType.genmImageType_LEFT_BOTTOM
                                        strTemp = strTemp & "bottom and left sides of the image"
                                    Case genmPadImageType.genmImageType_RIGHT_TOP
                                        strTemp = strTemp & "top and right sides of the image"
                                    Case genmPadImageType.genmImageType_LEFT_RIGHT_BOTTOM
                                        strTemp = strTemp & "left, right and bottom sides of the image"
                                    Case genmPadImageType.genmImageType_LEFT_RIGHT_TOP
                                        strTemp = strTemp & "left, right and top sides of the image"
                                    Case genmPadImageType.genmImageType_TOP_BOTTOM_LEFT
                                        strTemp = strTemp & "top bottom and left sides of the image"
                                    Case genmPadImageType.genmImageType_TOP_BOTTOM_RIGHT
                                        strTemp = strTemp & "top, bottom and right sides of the image"
                                    ' Both all-sides members replace the whole text instead of
                                    ' appending, so the caption is 'Pad all sides of the image.'
                                    Case genmPadImageType.genmImageType_ALL, genmPadImageType.genmImageType_TOP_BOTTOM_LEFT_RIGHT
                                        strTemp = "Pad all sides of the image"
                                End Select
                                strTemp = strTemp & "."
                            End With
                    End Select

                Case genmAction.genmActionExcelPasteFromWindowsClipboard
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = Me.GetExcelAddressText(genmControlType.genmControlType_ExcelTargetCell)
                    End Select

                Case genmAction.genmActionExcelPasteSpecialFromClipboard
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = Me.GetExcelAddressText(genmControlType.genmControlType_ExcelTargetRange)
                    End Select

                Case genmAction.genmActionExcelPasteRowOrColumnFromWindowsClipboard
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = Me.GetExcelAddressText(genmControlType.genmControlType_ExcelTargetRowCol)
                    End Select

                Case genmAction.genmActionPlaySound
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' Each known sound member maps to its display name and an
                                ' unmatched value becomes '[Unknown]'; the 'Sound:  ' label is
                                ' added in front afterwards.
                                Select Case CType(.Value("SOUND"), genmSounds)
                                    Case genmSounds.genmSounds_Alarm
                                        strTemp = "Alarm"

                                    Case genmSounds.genmSounds_Beep
                                        strTemp = "Beep"

                                    Case genmSounds.genmSounds_Benchmark
                                        strTemp = "Benchmark"

                                    Case genmSounds.genmSounds_Bow
                                        strTemp = "Bow"

                                    Case genmSounds.genmSounds_Complete
                                        strTemp = "Complete"

                                    Case genmSounds.genmSounds_Error
                                        strTemp = "Error"

                                    Case genmSounds.genmSounds_Finale
                                        strTemp = "Finale"

                                    Case genmSounds.genmSounds_Flute
                                        strTemp = "Flute"

                                    Case genmSounds.genmSounds_Info
                                        strTemp = "Info"

                                    Case genmSounds.genmSounds_Keys
                                        strTemp = "Keys"

                                    Case genmSounds.genmSounds_Problem
                                        strTemp = "Problem"

                                    Case genmSounds.genmSounds_Rapid
                                        strTemp = "Rapid"

                                    Case genmSounds.genmSounds_Smooth
                                        strTemp = "Smooth"

                                    Case genmSounds.genmSounds_Steps
                                        strTemp = "Steps"

                                    Case genmSounds.genmSounds_Success
                                        strTemp = "Success"

                                    Case genmSounds.genmSounds_Tap
                                        strTemp = "Tap"

                                    Case genmSounds.genmSounds_Tick
                                        strTemp = "Tick"

                                    Case genmSounds.genmSounds_Tinker
                                        strTemp = "Tinker"

                                    Case genmSounds.genmSounds_Upbeat
                                        strTemp = "Upbeat"

                                    Case genmSounds.genmSounds_Warp
                                        strTemp = "Warp"

                                    Case Else
                                        strTemp = "[Unknown]"
                                End Select

                                strTemp = "Sound:  " & strTemp
                            End With
                    End Select

                Case genmAction.genmActionPreviousLoop
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Go back to the previous loop."
                    End Select

                Case genmAction.genmActionPrintReport
                    Select Case intDetailLineNo
                        Case 1
                            ' PRINTCOPIES is shown as stored.
                            strTemp = "Copies:  " & CStr(mobjExtendedProperties.Value("PRINTCOPIES"))
                    End Select

                Case genmAction.genmActionPrintReportType
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Report:  "
                            ' REPORTTOPRINT maps to one of three report names, or to 'Unknown'.
                            Select Case CType(mobjExtendedProperties.Value("REPORTTOPRINT"), genmReportType)
                                Case genmReportType.genmReportType_SCRIPT
                                    strTemp = strTemp & "Script Report"
                                Case genmReportType.genmReportType_VARIABLES
                                    strTemp = strTemp & "Variables Report"
                                Case genmReportType.genmReportType_VARIABLEDETAILS
                                    strTemp = strTemp & "Variable Details Report"
                                Case Else
                                    strTemp = strTemp & "Unknown"
                            End Select
                    End Select

                Case genmAction.genmActionPrintFile
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Copies:  " & CStr(mobjExtendedProperties.Value("PRINTCOPIES"))
                    End Select

                Case genmAction.genmActionProtectWorksheet
                    Select Case intDetailLineNo
                        Case 1
                            ' The sheet is identified as in the other sheet actions; an unmatched
                            ' type adds nothing after 'Protect '.
                            strTemp = "Protect "
                            With mobjExtendedProperties
                                Select Case CType(.Value("TARGETSHEETTYPE"), genmExcelTargetSheetType)
                                    Case genmExcelTargetSheetType.genmExcelTargetSheetType_ACTIVE_SHEET
                                        strTemp = strTemp & "the active sheet"

                                    Case genmExcelTargetSheetType.genmExcelTargetSheetType_SHEET_NAME
                                        strTemp = strTemp & "the sheet named '" & CStr(.Value("SHEETNAME")) & "'"

                                    Case genmExcelTargetSheetType.genmExcelTargetSheetType_SHEET_NUMBER
                                        strTemp = strTemp & "sheet number " & CStr(.Value("SHEETNUMBER"))
                                End Select
                                ' Only whether a password is set is reported; its value is never
                                ' added to the caption.
                                If CStr(.Value("PASSWORD")) <> "" Then
                                    strTemp = strTemp & " with a password."
                                Else
                                    strTemp = strTemp & "."
                                End If
                            End With
                    End Select

                Case genmAction.genmActionQuestion
                    Select Case intDetailLineNo
                        Case 1
                            ' Each CRLF pair in the question becomes '  |  ' so the caption stays
                            ' on one line; a bare line feed without a carriage return is not
                            ' replaced.
                            strTemp = "Question:  " _
                                    & CStr(mobjExtendedProperties.Value("QUESTIONPLAINTEXT")).Replace(vbCrLf, "  |  ")
                    End Select

                Case genmAction.genmActionRenameWorksheet
                    Select Case intDetailLineNo
                        Case 1
                            ' Example: the active sheet with
                            ' genmExcelRenameSheetBehavior_AppendAtEnd and NEWSHEETTEXT _old gives
                            ' 'Rename the active sheet to (Append to end):  _old'.
                            strTemp = "Rename"
                            With mobjExtendedProperties
                                Select Case CType(.Value("TARGETSHEETTYPE"), genmExcelTargetSheetType)
                                    Case genmExcelTargetSheetType.genmExcelTargetSheetType_ACTIVE_SHEET
                                        strTemp = strTemp & " the active sheet to"
                                    Case genmExcelTargetSheetType.genmExcelTargetSheetType_SHEET_NAME
                                        strTemp = strTemp & " sheet name " & CStr(.Value("SHEETNAME"))
                                    Case genmExcelTargetSheetType.genmExcelTargetSheetType_SHEET_NUMBER
                                        strTemp = strTemp & " sheet number " & CStr(.Value("SHEETNUMBER"))
                                    Case Else
                                        strTemp = strTemp & " sheet"
                                End Select
                                ' BEHAVIOR adds a note only for append and insert; any other
                                ' behaviour adds nothing before the new text.
                                Select Case CType(.Value("BEHAVIOR"), genmExcelRenameSheetBehavior)
                                    Case genmExcelRenameSheetBehavior.genmExcelRenameSheetBehavior_AppendAtEnd
                                        strTemp = strTemp & " (Append to end)"
                                    Case genmExcelRenameSheetBehavior.genmExcelRenameSheetBehavior_InsertAtBeginning
                                        strTemp = strTemp & " (Insert at beginning)"
                                End Select
                                strTemp = strTemp & ":  " & CStr(.Value("NEWSHEETTEXT"))
                            End With
                    End Select

                Case genmAction.genmActionRepeatLoop
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Repeat the current loop."
                    End Select

                Case genmAction.genmActionResizeImage
                    Select Case intDetailLineNo
                        Case 1
                            ' The target phrase comes first, then the size phrase chosen by
                            ' RESIZEIMAGETYPE; PERCENTAGE with RESIZEIMAGEWIDTH 50 on the open
                            ' image gives 'Resize the open image to 50%.'
                            strTemp = "Resize the "
                            With mobjExtendedProperties
                                Select Case CType(.Value("TARGETIMAGETYPE"), genmTargetImageType)
                                    Case genmTargetImageType.genmTargetImageType_CURRENT
                                        strTemp = strTemp & "open image "
                                    Case genmTargetImageType.genmTargetImageType_FILE
                                        strTemp = strTemp & "image from file "
                                End Select
                                Select Case CType(.Value("RESIZEIMAGETYPE"), genmResizeImageType)
                                    Case genmResizeImageType.genmResizeImageType_PERCENTAGE
                                        strTemp = strTemp _
                                                & "to " _
                                                & CStr(.Value("RESIZEIMAGEWIDTH")) _
                                                & "%."
                                    Case genmResizeImageType.genmResizeImageType_WIDTH
                                        strTemp = strTemp _
                                                & "height to " _
                                                & CStr(.Value("RESIZEIMAGEHEIGHT")) _
                                                & " pixels and maintain the aspect."
                                    Case genmResizeImageType.genmResizeImageType_HEIGHT
                                        strTemp = strTemp _
                                                & "width to " _
                                                & CStr(.Value("RESIZEIMAGEWIDTH")) _
                                                & " pixels and maintain the aspect."
                                    Case genmResizeImageType.genmResizeImageType_DONT_PRESERVE
                                        strTemp = strTemp _
                                                & "height " _
                                                & CStr(.Value("RESIZEIMAGEHEIGHT")) _
                                                & "% and the width " _
                                                & CStr(.Value("RESIZEIMAGEWIDTH")) _
                                                & "%."
                                    Case genmResizeImageType.genmResizeImageType_CUSTOMPRESERVE
                                        strTemp = strTemp _
                                                & "height to " _
                                                & CStr(.Value("RESIZEIMAGEHEIGHT")) _
                                                & " pixels and the width to " _
                                                & CStr(.Value("RESIZEIMAGEWIDTH")) _
                                                & " pixels."
                                    Case genmResizeImageType.genmResizeImageType_CUSTOMDONTPRESERVE
                                        strTemp = strTemp _
                                                & "height to " _
                                                & CStr(.Value("RESIZEIMAGEHEIGHT")) _
                                                & " pixels and the width to " _
                                                & CStr(.Value("RESIZEIMAGEWIDTH")) _
                                                & " pixels."
                                End Select
                            End With

                        Case Else
                            'Do nothing; no detail lines.

                    End Select

                Case genmAction.genmActionResizeWindow
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' Window sizes map to fixed phrases. A specific size shows width
                                ' and height, as in 'Specific size:  (W: 800, H: 600)', and an
                                ' unmatched SIZE shows '[Unknown]'.
                                Select Case CType(.Value("SIZE"), genmResizeWindowSize)
                                    Case genmResizeWindowSize.genmResizeWindowSize_TOPLEFTQUARTER
                                        strTemp = "Top left quarter of the screen"

                                    Case genmResizeWindowSize.genmResizeWindowSize_TOPRIGHTQUARTER
                                        strTemp = "Top right quarter of the screen"

                                    Case genmResizeWindowSize.genmResizeWindowSize_BOTTOMLEFTQUARTER
                                        strTemp = "Bottom left quarter of the screen"

                                    Case genmResizeWindowSize.genmResizeWindowSize_BOTTOMRIGHTQUARTER
                                        strTemp = "Bottom right quarter of the screen"

                                    Case genmResizeWindowSize.genmResizeWindowSize_LEFT40PERCENT
                                        strTemp = "Left 40% of the screen"

                                    Case genmResizeWindowSize.genmResizeWindowSize_LEFT50PERCENT
                                        strTemp = "Left 50% of the screen"

                                    Case genmResizeWindowSize.genmResizeWindowSize_LEFT60PERCENT
                                        strTemp = "Left 60% of the screen"

                                    Case genmResizeWindowSize.genmResizeWindowSize_RIGHT40PERCENT
                                        strTemp = "Right 40% of the screen"

                                    Case genmResizeWindowSize.genmResizeWindowSize_RIGHT50PERCENT
                                        strTemp = "Right 50% of the screen"

                                    Case genmResizeWindowSize.genmResizeWindowSize_RIGHT60PERCENT
                                        strTemp = "Right 60% of the screen"

                                    Case genmResizeWindowSize.genmResizeWindowSize_TOPHALF
                                        strTemp = "Top half of the screen"

                                    Case genmResizeWindowSize.genmResizeWindowSize_BOTTOMHALF
                                        strTemp = "Bottom half of the screen"

                                    Case genmResizeWindowSize.genmResizeWindowSize_CENTER40PERCENT
                                        strTemp = "40% of the screen size"

                                    Case genmResizeWindowSize.genmResizeWindowSize_CENTER60PERCENT
                                        strTemp = "60% of the screen size"

                                    Case genmResizeWindowSize.genmResizeWindowSize_CENTER80PERCENT
                                        strTemp = "80% of the screen size"

                                    Case genmResizeWindowSize.genmResizeWindowSize_CENTER100PERCENT
                                        strTemp = "100% of the screen size"

                                    Case genmResizeWindowSize.genmResizeWindowSize_SPECIFIC_SIZE
                                        strTemp = "Specific size:  (W: " _
                                                & CStr(.Value("SPECIFICWIDTH")) _
                                                & ", H: " _
                                                & CStr(.Value("SPECIFICHEIGHT")) _
                                                & ")"
                                    Case Else
                                        strTemp = "[Unknown]"
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionResetLoop
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Reset the loop and start over."
                    End Select

                Case genmAction.genmActionResumeNext
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' RESUMETYPE selects how the script is described as continuing
                                ' after an error; an unmatched value gives an empty caption.
                                Select Case CType(.Value("RESUMETYPE"), genmScriptErrorResumeType)
                                    Case genmScriptErrorResumeType.genmScriptErrResumeNext
                                        strTemp = "Skip the Action"
                                    Case genmScriptErrorResumeType.genmScriptErrResumeRetry
                                        strTemp = "Retry the Action"
                                    Case genmScriptErrorResumeType.genmScriptErrResumeSkipToEnd
                                        strTemp = "Skip To End"
                                    Case genmScriptErrorResumeType.genmScriptErrGoToStart
                                        strTemp = "Go To Start"
                                    Case genmScriptErrorResumeType.genmScriptErrGoToLabel
                                        strTemp = "Go To Label:  " & CStr(.Value("RESUMELABELNAME"))
                                    Case genmScriptErrorResumeType.genmScriptErrJumpLabel
                                        ' JUMPBACKWARD chooses Backward or Forward, and
                                        ' RESTRICTJUMP adds the task. Example: JUMPBACKWARD true,
                                        ' label Retry, RESTRICTJUMP true and task Main give 'Jump
                                        ' Backward to Label:  Retry  (Task:  Main)'. IIf evaluates
                                        ' both of its result arguments, so RESUMETASKNAME is read
                                        ' even when RESTRICTJUMP is false.
                                        strTemp = "Jump " _
                                                & CStr(IIf(CBool(.Value("JUMPBACKWARD")), "Backward", "Forward")) _
                                                & " to Label:  " _
                                                & CStr(.Value("RESUMELABELNAME")) _
                                                & CStr(IIf(CBool(.Value("RESTRICTJUMP")), _
                                                        "  (Task:  " _
                                                        & CStr(.Value("RESUMETASKNAME")) _
                                                        & ")", ""))
                                    Case Else
                                        strTemp = ""
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionRightClickTarget
                    Select Case intDetailLineNo
                        Case 1
                            ' Right clicks follow the same emulator-position or caption rule as
                            ' the other click actions.
                            If mvenmTargetTechnology = enmTechnology.enmTechnologyEmulator Then
                                With mobjExtendedProperties
                                    If .PropertyExists("HLLAPI_ADDRESS_TYPE") Then
                                        Select Case CInt(.Value("HLLAPI_ADDRESS_TYPE"))
                                            Case genmHllapiClickTargetAddressType.genmHllapiClickTargetAddressType_RowCol
                                                strTemp = "Right click on Row " & CStr(.Value("HLLAPI_ROW")) & ", Column " & CStr(.Value("HLLAPI_COL")) & "."
                                            Case genmHllapiClickTargetAddressType.genmHllapiClickTargetAddressType_CursorPos
                                                strTemp = "Right click on the current cursor position."
                                            Case Else
                                                strTemp = "Right click on Row " & CStr(.Value("HLLAPI_ROW")) & ", Column " & CStr(.Value("HLLAPI_COL")) & "."
                                        End Select
                                    Else
                                        strTemp = "Right click on Row " & CStr(.Value("HLLAPI_ROW")) & ", Column " & CStr(.Value("HLLAPI_COL")) & "."
                                    End If
                                End With
                            Else
                                strTemp = "Right click on the target with caption:  '" & mstrCaption & "'"
                            End If
                    End Select

                Case genmAction.genmActionRotateImage
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Rotate the image"
                            With mobjExtendedProperties
                                ' Fixed angles get fixed phrases; custom angles show CUSTOMANGLE
                                ' after the direction.
                                Select Case CType(.Value("ROTATEIMAGETYPE"), genmRotateImageType)
                                    Case genmRotateImageType.genmRotateImageType_Right90
                                        strTemp = strTemp & " right 90 degrees."
                                    Case genmRotateImageType.genmRotateImageType_Right180
                                        strTemp = strTemp & " right 180 degrees."
                                    Case genmRotateImageType.genmRotateImageType_Right270
                                        strTemp = strTemp & " right 270 degrees."
                                    Case genmRotateImageType.genmRotateImageType_Left90
                                        strTemp = strTemp & " left 90 degrees."
                                    Case genmRotateImageType.genmRotateImageType_Left180
                                        strTemp = strTemp & " left 180 degrees."
                                    Case genmRotateImageType.genmRotateImageType_Left270
                                        strTemp = strTemp & " left 270 degrees."
                                    Case genmRotateImageType.genmRotateImageType_CustomRight
                                        strTemp = strTemp & " right "
                                        ' A non-numeric angle, such as a variable reference, is
                                        ' always written with 'degrees'. A numeric angle is
                                        ' singular only when its CInt is 1, so 45 gives 'Rotate
                                        ' the image right 45 degrees.'
                                        If Not IsNumeric(.Value("CUSTOMANGLE")) Then
                                            strTemp = strTemp _
                                                    & CObj(.Value("CUSTOMANGLE")).ToString _
                                                    & " degrees."
                                        Else
                                            strTemp = strTemp _
                                                    & CObj(.Value("CUSTOMANGLE")).ToString _
                                                    & " degree" _
                                                    & IIf(CInt(.Value("CUSTOMANGLE")) = 1, "", "s").ToString _
                                                    & "."
                                        End If
                                    Case genmRotateImageType.genmRotateImageType_CustomLeft
                                        strTemp = strTemp & " left "
                                        If Not IsNumeric(.Value("CUSTOMANGLE")) Then
                                            strTemp = strTemp _
                                                    & CObj(.Value("CUSTOMANGLE")).ToString _
                                                    & " degrees."
                                        Else
                                            strTemp = strTemp _
                                                    & CObj(.Value("CUSTOMANGLE")).ToString _
                                                    & " degree" _
                                                    & IIf(CInt(.Value("CUSTOMANGLE")) = 1, "", "s").ToString _
                                                    & "."
                                        End If
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionRunMacro
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Macro:  " & CStr(mobjExtendedProperties.Value("MACRONAME"))
                    End Select

                Case genmAction.genmActionRunOnce
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' An unmatched WHENTORUN reads the same as the first-encounter
                                ' choice; the encounter-based choices append ENCOUNTER.
                                Select Case CType(.Value("WHENTORUN"), genmRunOnce_WhenToRun)
                                    Case genmRunOnce_WhenToRun.genmRunOnce_FirstUnEncountered
                                        strTemp = "Run only on the first encounter."
                                    Case genmRunOnce_WhenToRun.genmRunOnce_Repeating
                                        strTemp = "Run on every recurring encounter:  " & CStr(.Value("ENCOUNTER"))
                                    Case genmRunOnce_WhenToRun.genmRunOnce_Specific
                                        strTemp = "Run only on a specific encounter:  " & CStr(.Value("ENCOUNTER"))
                                    Case genmRunOnce_WhenToRun.genmRunOnce_FirstUnmarkedRecord
                                        strTemp = "Run only if on the first unmarked record."
                                    Case genmRunOnce_WhenToRun.genmRunOnce_FirstRecord
                                        strTemp = "Run only if on the very first record."
                                    Case genmRunOnce_WhenToRun.genmRunOnce_LastUnmarkedRecord
                                        strTemp = "Run only if on the last unmarked record."
                                    Case genmRunOnce_WhenToRun.genmRunOnce_LastRecord
                                        strTemp = "Run only if on the very last record."
                                    Case Else
                                        strTemp = "Run only on the first encounter."
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionRunTask
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Task:  " & CStr(mobjExtendedProperties.Value("TASKNAME"))
                    End Select

                Case genmAction.genmActionSaveAs
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Description:  " & CStr(mobjExtendedProperties.Value("DESCRIPTION"))
                    End Select

                Case genmAction.genmActionSaveImage
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' SAVEIMAGETOTYPE is converted with CInt and compared with enum
                                ' members; an unmatched value leaves the caption empty.
                                Select Case CInt(.Value("SAVEIMAGETOTYPE"))
                                    Case genmTargetImageType.genmTargetImageType_CURRENT
                                        strTemp = "Save the open image."
                                    Case genmTargetImageType.genmTargetImageType_FILE
                                        strTemp = "Save the open image as:  " & CStr(.Value("SAVETOFILEPATH"))
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionSavePdfAs
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' SAVEAS chooses between a new path and the existing name;
                                ' OVERWRITE only adds a note to the new-path form.
                                If CBool(.Value("SAVEAS")) Then
                                    strTemp = "Save the PDF as "
                                    If CBool(.Value("OVERWRITE")) Then
                                        strTemp = strTemp & " (overwrite)"
                                    End If
                                    strTemp = strTemp & ":  " & CStr(.Value("NEWFILEPATH"))
                                Else
                                    strTemp = "Save the PDF using the existing file name."
                                End If
                            End With
                    End Select

                Case genmAction.genmActionSaveProject
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Save the project."
                    End Select

                Case genmAction.genmActionSaveWorkbookAs
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                If CBool(.Value("SAVEAS")) Then
                                    strTemp = "Save the workbook as "
                                    If CBool(.Value("OVERWRITE")) Then
                                        strTemp = strTemp & " (overwrite)"
                                    End If
                                    strTemp = strTemp & ":  " & CStr(.Value("NEWFILEPATH"))
                                Else
                                    strTemp = "Save the workbook using the existing file name."
                                End If
                            End With
                    End Select

                Case genmAction.genmActionScreenShot
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' IMAGETARGET selects a file destination, which is shown with its
                                ' path, or the viewer; an unmatched value leaves the caption
                                ' empty.
                                Select Case CInt(.Value("IMAGETARGET"))
                                    Case genmScreenShotImageTarget.genmScreenShotImageTarget_File
                                        strTemp = "Save the screenshot to file:  " & CStr(.Value("DESTINATIONFILE"))
                                    Case genmScreenShotImageTarget.genmScreenShotImageTarget_FoxtrotImageViewer
                                        strTemp = "Open the screenshot in the Foxtrot image viewer."
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionSearchText
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Search text:  " & CStr(mobjExtendedProperties.Value("SEARCHSTRING"))
                    End Select

                Case genmAction.genmActionExcelSearchCells
                    Select Case intDetailLineNo
                        Case 1
                            ' The search caption is built from the direction, the item, the
                            ' operator and, for operators that compare against a value, the search
                            ' string.
                            strTemp = "Search"
                            With mobjExtendedProperties
                                ' Only genmExcelSearchCellsSearchDirection_REVERSE is noted; the
                                ' forward direction adds nothing.
                                If CInt(.Value("SEARCHDIRECTION")) = genmExcelSearchCellsSearchDirection.genmExcelSearchCellsSearchDirection_REVERSE Then
                                    strTemp = strTemp & " (backward)"
                                End If
                            End With
                            strTemp = strTemp & " for cells"
                            With mobjExtendedProperties
                                Select Case CType(.Value("SEARCHITEM"), genmExcelSearchCellsSearchItem)
                                    Case genmExcelSearchCellsSearchItem.genmExcelSearchCells_TEXT
                                        strTemp = strTemp & " with text"
                                    Case genmExcelSearchCellsSearchItem.genmExcelSearchCells_VALUE
                                        strTemp = strTemp & " with a value"
                                End Select
                                ' Operator phrases are appended as written; an unmatched operator
                                ' adds no phrase.
                                Select Case CType(.Value("SEARCHOPERATOR"), genmExcelSearchCellsSearchOperator)
                                    Case genmExcelSearchCellsSearchOperator.genmExcelSearchCells_EQUAL_TO
                                        strTemp = strTemp & " equal to"
                                    Case genmExcelSearchCellsSearchOperator.genmExcelSearchCells_NOT_EQUAL_TO
                                        strTemp = strTemp & " not equal to"
                                    Case genmExcelSearchCellsSearchOperator.genmExcelSearchCells_CONTAINS
                                        strTemp = strTemp & " that contains"
                                    Case genmExcelSearchCellsSearchOperator.genmExcelSearchCells_NOT_CONTAIN
                                        strTemp = strTemp & " that does not contain"
                                    Case genmExcelSearchCellsSearchOperator.genmExcelSearchCells_LESS_THAN
                                        strTemp = strTemp & " less than"
                                    Case genmExcelSearchCellsSearchOperator.genmExcelSearchCells_LESS_THAN_OR_EQUAL_TO
                                        strTemp = strTemp & " less than or equal to"
                                    Case genmExcelSearchCellsSearchOperator.genmExcelSearchCells_GREATER_THAN
                                        strTemp = strTemp & " greater than"
                                    Case genmExcelSearchCellsSearchOperator.genmExcelSearchCells_GREATER_THAN_OR_EQUAL_TO
                                        strTemp = strTemp & " greater than or equal to"
                                    Case genmExcelSearchCellsSearchOperator.genmExcelSearchCells_BEGINS_WITH
                                        strTemp = strTemp & " beginning with"
                                    Case genmExcelSearchCellsSearchOperator.genmExcelSearchCells_ENDS_WITH
                                        strTemp = strTemp & " ending with"
                                    Case genmExcelSearchCellsSearchOperator.genmExcelSearchCells_DOES_NOT_BEGIN_WITH
                                        strTemp = strTemp & " not beginning with"
                                    Case genmExcelSearchCellsSearchOperator.genmExcelSearchCells_DOES_NOT_END_WITH
                                        strTemp = strTemp & " not ending with"
                                    Case genmExcelSearchCellsSearchOperator.genmExcelSearchCells_IS_NUMERIC
                                        strTemp = strTemp & " that is numeric"
                                    Case genmExcelSearchCellsSearchOperator.genmExcelSearchCells_IS_NOT_NUMERIC
                                        strTemp = strTemp & " that is not numeric"
                                    Case genmExcelSearchCellsSearchOperator.genmExcelSearchCells_IS_DATE
                                        strTemp = strTemp & " that is a date"
                                    Case genmExcelSearchCellsSearchOperator.genmExcelSearchCells_IS_NOT_DATE
                                        strTemp = strTemp & " that is not a date"
                                    Case genmExcelSearchCellsSearchOperator.genmExcelSearchCells_IS_BLANK
                                        strTemp = strTemp & " that is blank"
                                    Case genmExcelSearchCellsSearchOperator.genmExcelSearchCells_IS_NOT_BLANK
                                        strTemp = strTemp & " that is not blank"
                                    Case genmExcelSearchCellsSearchOperator.genmExcelSearchCells_IS_FORMULA
                                        strTemp = strTemp & " that is a formula"
                                    Case genmExcelSearchCellsSearchOperator.genmExcelSearchCells_IS_NOT_FORMULA
                                        strTemp = strTemp & " that is not a formula"
                                    Case genmExcelSearchCellsSearchOperator.genmExcelSearchCells_IS_ERROR
                                        strTemp = strTemp & " that is an error"
                                    Case genmExcelSearchCellsSearchOperator.genmExcelSearchCells_IS_NOT_ERROR
                                        strTemp = strTemp & " that is not an error"
                                End Select
                                ' The twelve operators listed compare against SEARCHSTRING, so it
                                ' is shown after a colon; the test operators (numeric, date,
                                ' blank, formula, error) and any unmatched operator end with a
                                ' period. Example: REVERSE, TEXT, BEGINS_WITH and Inv give 'Search
                                ' (backward) for cells with text beginning with:  Inv'.
                                Select Case CType(.Value("SEARCHOPERATOR"), genmExcelSearchCellsSearchOperator)
                                    Case genmExcelSearchCellsSearchOperator.genmExcelSearchCells_GREATER_THAN_OR_EQUAL_TO _
                                            , genmExcelSearchCellsSearchOperator.genmExcelSearchCells_EQUAL_TO _
                                            , genmExcelSearchCellsSearchOperator.genmExcelSearchCells_NOT_EQUAL_TO _
                                            , genmExcelSearchCellsSearchOperator.genmExcelSearchCells_GREATER_THAN _
                                            , genmExcelSearchCellsSearchOperator.genmExcelSearchCells_LESS_THAN _
                                            , genmExcelSearchCellsSearchOperator.genmExcelSearchCells_DOES_NOT_BEGIN_WITH _
                                            , genmExcelSearchCellsSearchOperator.genmExcelSearchCells_BEGINS_WITH _
                                            , genmExcelSearchCellsSearchOperator.genmExcelSearchCells_ENDS_WITH _
                                            , genmExcelSearchCellsSearchOperator.genmExcelSearchCells_DOES_NOT_END_WITH _
                                            , genmExcelSearchCellsSearchOperator.genmExcelSearchCells_LESS_THAN_OR_EQUAL_TO _
                                            , genmExcelSearchCellsSearchOperator.genmExcelSearchCells_CONTAINS _
                                            , genmExcelSearchCellsSearchOperator.genmExcelSearchCells_NOT_CONTAIN
                                        strTemp = strTemp & ":  " & CStr(.Value("SEARCHSTRING"))
                                    Case Else
                                        strTemp = strTemp & "."
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionSearchScreenText
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Search text"
                            With mobjExtendedProperties
                                ' MATCHCASE adds a note only when it is true.
                                If CBool(.Value("MATCHCASE")) Then
                                    strTemp = strTemp & " (match case)"
                                End If
                            End With
                            strTemp = strTemp & ":  " & CStr(mobjExtendedProperties.Value("SEARCHSTRING"))
                    End Select

                Case genmAction.genmActionExcelSelectAllCells
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Select every cell in the sheet."
                    End Select

                Case genmAction.genmActionExcelSelectCell
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = Me.GetExcelAddressText(genmControlType.genmControlType_ExcelTargetCell)
                    End Select

                Case genmAction.genmActionExcelSelectRange
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = Me.GetExcelAddressText(genmControlType.genmControlType_ExcelTargetRange)
                    End Select

                Case genmAction.genmActionExcelSelectRowOrColumn
                    Select Case intDetailLineNo
                        Case 1
                            ' FriendlyPropertyStr produces the row-or-column description from the
                            ' TYPE property.
                            strTemp = FriendlyPropertyStr("TYPE")
                    End Select

                Case genmAction.genmActionExcelSelectDirectoryRowOrColOrCell
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = Me.GetExcelAddressText(genmControlType.genmControlType_ExcelTargetRowCol)
                    End Select

                Case genmAction.genmActionExcelSelectWorksheetOrDirectoryOrWorkbook
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' The sheet is selected by position or by identity; unmatched
                                ' types leave the caption empty.
                                Select Case CType(.Value("TARGETSHEETTYPE"), genmExcelTargetSheetType)
                                    Case genmExcelTargetSheetType.genmExcelTargetSheetType_SHEET_FIRST
                                        strTemp = "First Sheet"

                                    Case genmExcelTargetSheetType.genmExcelTargetSheetType_SHEET_PREVIOUS
                                        strTemp = "Previous Sheet"

                                    Case genmExcelTargetSheetType.genmExcelTargetSheetType_SHEET_NEXT
                                        strTemp = "Next Sheet"

                                    Case genmExcelTargetSheetType.genmExcelTargetSheetType_SHEET_LAST
                                        strTemp = "Last Sheet"

                                    Case genmExcelTargetSheetType.genmExcelTargetSheetType_SHEET_NAME
                                        strTemp = "Sheet Name:  " & CStr(.Value("SHEETNAME"))

                                    Case genmExcelTargetSheetType.genmExcelTargetSheetType_SHEET_NUMBER
                                        strTemp = "Sheet Number:  " & CStr(.Value("SHEETNUMBER"))
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionSelectWord
                    Select Case intDetailLineNo
                        Case 1
                            ' FriendlyPropertyStr produces the word-selection description from
                            ' DATA.
                            strTemp = FriendlyPropertyStr("DATA")
                    End Select

                Case genmAction.genmActionSetBackgroundImage
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "File: " & CStr(mobjExtendedProperties.Value("BACKGROUNDFILE"))
                    End Select

                Case genmAction.genmActionSetColumnValueInDatabase
                    Select Case intDetailLineNo
                        Case 1
                            ' The value goes through QuoteWrap.
                            strTemp = "Value:  " & mobjFTWin32.QuoteWrap(CStr(mobjExtendedProperties.Value("VALUE")))
                    End Select

                Case genmAction.genmActionExcelSetColumnWidth
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' AUTOFIT true replaces the width with an auto-fit sentence;
                                ' otherwise COLUMNWIDTH is shown.
                                If Not CBool(.Value("AUTOFIT")) Then
                                    strTemp = "Set the column width (in points):  " & CStr(.Value("COLUMNWIDTH"))
                                Else
                                    strTemp = "Auto fit the column width."
                                End If
                            End With
                    End Select

                Case genmAction.genmActionSetLetterConnection
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' Same technology split as the delete-connection action: PDF
                                ' targets name PDFNAME, the workbook technology names
                                ' WORKBOOKNAME, and other technologies leave the caption empty.
                                If mvenmTargetTechnology = enmTechnology.enmTechnologyPDF Or mvenmTargetTechnology = enmTechnology.enmTechnologyAcrobat Then
                                    strTemp = "Set PDF connection " & CStr(.Value("LETTERTOSET")) & " to PDF name:  " & CStr(.Value("PDFNAME"))
                                ElseIf mvenmTargetTechnology = enmTechnology.enmTechnologyExcel Then
                                    strTemp = "Set workbook connection " & CStr(.Value("LETTERTOSET")) & " to workbook name:  " & CStr(.Value("WORKBOOKNAME"))
                                End If
                            End With
                    End Select

                Case genmAction.genmActionSetMainErrorTask
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                strTemp = "Error Task:  " & CStr(.Value("TASKNAME"))
                            End With
                    End Select

                Case genmAction.genmActionSetMainFieldValue
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' Field and value are shown unquoted, separated by ';  '.
                                strTemp = "Field:  " & CStr(.Value("FIELD")) & ";  Value:  " & CStr(.Value("VALUE"))
                            End With
                    End Select

                Case genmAction.genmActionExcelSetPrinterOrientation
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' Landscape is named only for its own member; everything else
                                ' reads Portrait.
                                Select Case CType(.Value("ORIENTATION"), genmExcelOrientation)
                                    Case genmExcelOrientation.genmExcelOrientation_Portrait
                                        strTemp = "Set print orientation to Portrait."
                                    Case genmExcelOrientation.genmExcelOrientation_Landscape
                                        strTemp = "Set print orientation to Landscape."
                                    Case Else
                                        strTemp = "Set print orientation to Portrait."
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionExcelSetPrintArea
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' ADDTOPRINTAREA chooses between replacing the print area and
                                ' adding to it.
                                If Not CBool(.Value("ADDTOPRINTAREA")) Then
                                    strTemp = "Set new print area."
                                Else
                                    strTemp = "Add to print area."
                                End If
                            End With
                    End Select

                Case genmAction.genmActionExcelSetRowHeight
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' Row height follows the same auto-fit rule as column width.
                                If Not CBool(.Value("AUTOFIT")) Then
                                    strTemp = "Set the row height (in points):  " & CStr(.Value("ROWHEIGHT"))
                                Else
                                    strTemp = "Auto fit the row height."
                                End If
                            End With
                    End Select

                Case genmAction.genmActionSetVariableValue
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' The variable name is shown as stored, while the value goes
                                ' through QuoteWrap.
                                strTemp = "Variable:  " & CStr(.Value("VARIABLE")) & ";  Value:  " & mobjFTWin32.QuoteWrap(CStr(.Value("VALUE")))
                            End With
                    End Select

                Case genmAction.genmActionShowAllExcelComments
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Display all comments in the workbook."
                    End Select

                Case genmAction.genmActionShowMessage
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = CStr(mobjExtendedProperties.Value("MESSAGE"))
                            ' Unlike ShowMessage2, line breaks are collapsed to '|' before
                            ' quoting, so 'Hi' and 'Bye' on two lines become QuoteWrap of
                            ' 'Hi|Bye'.
                            strTemp = Replace(strTemp, vbCrLf, "|")
                            strTemp = mobjFTWin32.QuoteWrap(strTemp)
                            strTemp = "Message:  " & strTemp
                    End Select

                Case genmAction.genmActionShowMessage2
                    Select Case intDetailLineNo
                        Case 1
                            ' The message is quoted as stored, so any line breaks in it stay in
                            ' the caption.
                            strTemp = "Message:  " & mobjFTWin32.QuoteWrap(CStr(mobjExtendedProperties.Value("MESSAGE")))
                    End Select

                Case genmAction.genmActionSwitchLetterConnection
                    Select Case intDetailLineNo
                        Case 1
                            ' The workbook technology shows the connection letter; every other
                            ' technology describes how the window caption is matched, according to
                            ' mintCaptionCheckMode.
                            If mvenmTargetTechnology = genmTechnology.genmTechnologyExcel Then
                                strTemp = "Workbook connection:  " & CStr(mobjExtendedProperties.Value("EXCELLETTER"))
                            Else
                                Select Case mintCaptionCheckMode
                                    Case enumCaptionCheckMode.enumCaptionMode_Ignore
                                        strTemp = "Ignore window caption " & mobjFTWin32.QuoteWrap(mstrCaption) & "."
                                    Case enumCaptionCheckMode.enumCaptionMode_Whole
                                        strTemp = "Look for whole window caption " & mobjFTWin32.QuoteWrap(mstrCaption) & "."
                                    Case enumCaptionCheckMode.enumCaptionMode_Partial
                                        ' Partial matching shows only the first
                                        ' mintCaptionCheckLength characters when the caption is at
                                        ' least that long, so the caption 'Invoice Editor' with a
                                        ' length of 7 shows QuoteWrap of 'Invoice'. A shorter
                                        ' caption is shown whole.
                                        If Len(mstrCaption) >= mintCaptionCheckLength Then
                                            strTemp = "Look for window caption beginning with " & mobjFTWin32.QuoteWrap(Left(mstrCaption, mintCaptionCheckLength)) & "."
                                        Else
                                            strTemp = "Look for Window caption beginning with " & mobjFTWin32.QuoteWrap(mstrCaption) & "."
                                        End If
                                End Select
                            End If
                    End Select

                Case genmAction.genmActionFtpChangeFolder,
                     genmAction.genmActionDeleteFile,
                     genmAction.genmActionExcelDeleteWorkbook,
                     genmAction.genmActionMoveFile,
                     genmAction.genmActionOpenLetterFile
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' Five file-based actions share this caption, and all of them read
                                ' the FILENAME property.
                                strTemp = "File:  " & CStr(.Value("FILENAME"))
                            End With
                    End Select

                Case genmAction.genmActionDeleteDirectory,
                     genmAction.genmActionEncryptDirectory,
                     genmAction.genmActionEmulatorFTP,
                     genmAction.genmActionMoveFolder,
                     genmAction.genmActionOpenLetterDirectory,
                     genmAction.genmActionDecrptDirectory
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' Six folder-based actions share this caption; they also read
                                ' FILENAME, and only the label says Folder.
                                strTemp = "Folder:  " & CStr(.Value("FILENAME"))
                            End With
                    End Select

                Case genmAction.genmActionExcelCopySheet
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Copy "
                            With mobjExtendedProperties
                                Select Case CType(.Value("TARGETSHEETTYPE"), genmExcelTargetSheetType)
                                    Case genmExcelTargetSheetType.genmExcelTargetSheetType_ACTIVE_SHEET
                                        strTemp = strTemp & "the active sheet"

                                    Case genmExcelTargetSheetType.genmExcelTargetSheetType_SHEET_NAME
                                        strTemp = strTemp & "sheet name '" & CStr(.Value("SHEETNAME")) & "'"

                                    Case genmExcelTargetSheetType.genmExcelTargetSheetType_SHEET_NUMBER
                                        strTemp = strTemp & "sheet number " & CStr(.Value("SHEETNUMBER"))

                                    Case Else
                                        strTemp = strTemp & "the sheet"
                                End Select
                                ' Example: sheet number 2 with NEWSHEETNAME Copy gives: Copy sheet
                                ' number 2 as 'Copy'.
                                strTemp = strTemp & " as '" & CStr(.Value("NEWSHEETNAME")) & "'."
                            End With
                    End Select

                Case genmAction.genmActionShowRecord
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Remove the highlight from the table."
                    End Select

                Case genmAction.genmActionActivateWindow,
                    genmAction.genmActionEmulatorWaitForCondition,
                    genmAction.genmActionSelectRadioOption,
                    genmAction.genmActionTurnCheckboxOnOrOff
                    If mvenmTargetTechnology = genmTechnology.genmTechnologyExcel Then
                        strTemp = "Workbook connection:  " & CStr(mobjExtendedProperties.Value("EXCELLETTER"))
                    Else
                        Select Case intDetailLineNo
                            Case 1
                                Select Case mintCaptionCheckMode
                                    Case enumCaptionCheckMode.enumCaptionMode_Ignore
                                        strTemp = "Ignore window caption " & mobjFTWin32.QuoteWrap(mstrCaption) & "."
                                    Case enumCaptionCheckMode.enumCaptionMode_Whole
                                        strTemp = "Look for whole window caption " & mobjFTWin32.QuoteWrap(mstrCaption) & "."
                                    Case enumCaptionCheckMode.enumCaptionMode_Partial
                                        If Len(mstrCaption) >= mintCaptionCheckLength Then
                                            strTemp = "Look for window caption beginning with " & mobjFTWin32.QuoteWrap(Left(mstrCaption, mintCaptionCheckLength)) & "."
                                        Else
                                            strTemp = "Look for Window caption beginning with " & mobjFTWin32.QuoteWrap(mstrCaption) & "."
                                        End If
                                End Select
                        End Select
                    End If

                Case genmAction.genmActionSkipToEnd
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Jump to the very end of the script."
                    End Select

                Case genmAction.genmActionSortList
                    With mobjExtendedProperties
                        ' SORTMODE 1 is ascending and 2 is descending; any other mode leaves the
                        ' caption empty. There is no line-number check, so every line number gets
                        ' the sentence. Example: list Orders, column Date, mode 1 give: Sort list
                        ' "Orders" by column "Date" in ascending order.
                        Select Case CLng(.Value("SORTMODE"))
                            Case 1
                                strTemp = "Sort list """ & CObj(.Value("LISTNAME")).ToString & """ by column """ & CObj(.Value("COLUMN")).ToString & """ in ascending order."
                            Case 2
                                strTemp = "Sort list """ & CObj(.Value("LISTNAME")).ToString & """ by column """ & CObj(.Value("COLUMN")).ToString & """ in descending order."
                        End Select
                    End With

                Case genmAction.genmActionSpeakText
                    Select Case intDetailLineNo
                        Case 1
                            ' The text is shown as stored, through ToString.
                            strTemp = "Text to speak:  " & CObj(mobjExtendedProperties.Value("TEXTTOSPEAK")).ToString
                    End Select

                Case genmAction.genmActionStartProcess
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Process:  " & CObj(mobjExtendedProperties.Value("PROCESS")).ToString
                    End Select

                Case genmAction.genmActionStartReflectionWorkspace
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Start a new instance of Reflection Workspace."
                    End Select

                Case genmAction.genmActionSendMouseClick
                    Select Case intDetailLineNo
                        Case 1
                            ' The button, the click count and, for emulator targets, the screen
                            ' position are combined into one sentence.
                            strTemp = "Click the "
                            With mobjExtendedProperties
                                Select Case CType(.Value("MOUSEBUTTON"), genmMouseButton)
                                    Case genmMouseButton.genmMouseButton_LEFT
                                        strTemp = strTemp & "left"
                                    Case genmMouseButton.genmMouseButton_MIDDLE
                                        strTemp = strTemp & "middle"
                                    Case genmMouseButton.genmMouseButton_RIGHT
                                        strTemp = strTemp & "right"
                                    Case Else
                                        strTemp = strTemp & "[Unknown]"
                                End Select
                                ' CLICKCOUNT is shown as stored; 'time' is plural unless the count
                                ' converts to exactly 1, and a non-numeric count is always plural.
                                strTemp = strTemp & " mouse button " & CObj(.Value("CLICKCOUNT")).ToString & " time"
                                If IsNumeric(.Value("CLICKCOUNT")) Then
                                    If CLng(.Value("CLICKCOUNT")) <> 1 Then
                                        strTemp = strTemp & "s"
                                    End If
                                Else
                                    strTemp = strTemp & "s"
                                End If
                                ' Only emulator targets add a position, with the same
                                ' row-and-column default as the click actions. Example: left
                                ' button, count 2, row 3, column 7 give 'Click the left mouse
                                ' button 2 times on Row 3, Column 7.'
                                If mvenmTargetTechnology = enmTechnology.enmTechnologyEmulator Then
                                    If .PropertyExists("HLLAPI_ADDRESS_TYPE") Then
                                        Select Case CInt(.Value("HLLAPI_ADDRESS_TYPE"))
                                            Case genmHllapiClickTargetAddressType.genmHllapiClickTargetAddressType_RowCol
                                                strTemp = strTemp & " on Row " & CStr(.Value("HLLAPI_ROW")) & ", Column " & CStr(.Value("HLLAPI_COL"))
                                            Case genmHllapiClickTargetAddressType.genmHllapiClickTargetAddressType_CursorPos
                                                strTemp = strTemp & " on the current cursor position"
                                            Case Else
                                                strTemp = strTemp & " on Row " & CStr(.Value("HLLAPI_ROW")) & ", Column " & CStr(.Value("HLLAPI_COL"))
                                        End Select
                                    Else
                                        strTemp = strTemp & " on Row " & CStr(.Value("HLLAPI_ROW")) & ", Column " & CStr(.Value("HLLAPI_COL"))
                                    End If
                                End If
                                ' The period is added after trimming, so the sentence ends in a
                                ' single period.
                                strTemp = strTemp.Trim & "."
                            End With
                    End Select

                Case genmAction.genmActionSetRowPosition
                    Select Case intDetailLineNo
                        Case 1
                            ' FriendlyPropertyStr produces the row-position description from
                            ' ROWPOS.
                            strTemp = FriendlyPropertyStr("ROWPOS")
                    End Select

                Case genmAction.genmActionStopTask
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Stop the task and "
                            With mobjExtendedProperties
                                ' Only the HIDE member is described as hiding the message; every
                                ' other value reads as showing it.
                                Select Case CType(.Value("MSGTYPE"), genmStopTaskMsgType)
                                    Case genmStopTaskMsgType.genmStopTaskMsgType_HIDE
                                        strTemp = strTemp & "hide the default stop message."
                                    Case Else
                                        strTemp = strTemp & "show the default stop message."
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionSwitchView
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "View:  "
                            With mobjExtendedProperties
                                ' Each view member maps to its display name; anything else shows
                                ' 'Unknown'.
                                Select Case CType(.Value("SWITCHVIEW"), genmViewCenterView)
                                    Case genmViewCenterView.genmViewCenterView_DATA
                                        strTemp = strTemp & "Data"
                                    Case genmViewCenterView.genmViewCenterView_EMULATORS
                                        strTemp = strTemp & "Emulators"
                                    Case genmViewCenterView.genmViewCenterView_EXCEL
                                        strTemp = strTemp & "Excel"
                                    Case genmViewCenterView.genmViewCenterView_FILETEMPLATES
                                        strTemp = strTemp & "File Templates"
                                    Case genmViewCenterView.genmViewCenterView_FTP
                                        strTemp = strTemp & "FTP"
                                    Case genmViewCenterView.genmViewCenterView_LISTS
                                        strTemp = strTemp & "Lists"
                                    Case genmViewCenterView.genmViewCenterView_PDF
                                        strTemp = strTemp & "PDF"
                                    Case genmViewCenterView.genmViewCenterView_TIPOFTHEDAY
                                        strTemp = strTemp & "Tip of the Day"
                                    Case genmViewCenterView.genmViewCenterView_VARIABLES
                                        strTemp = strTemp & "Variables"
                                    Case Else
                                        strTemp = strTemp & "Unknown"
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionTrayMessage
                    Select Case intDetailLineNo
                        Case 1
                            ' The message text is trimmed before it is displayed.
                            strTemp = "Message: " & CObj(mobjExtendedProperties.Value("MESSAGE")).ToString.Trim
                    End Select

                Case genmAction.genmActionTrimImage
                    Select Case intDetailLineNo
                        Case 1
                            ' The caption names the pixels to trim, the sides, and the image.
                            strTemp = "Trim the"
                            With mobjExtendedProperties
                                Select Case CType(.Value("TRIMBASEDON"), genmTrimImageBasedOnType)
                                    Case genmTrimImageBasedOnType.genmTrimImageBasedOnType_TOP_LEFT_PIXEL
                                        strTemp = strTemp & " top left pixel color"
                                    Case genmTrimImageBasedOnType.genmTrimImageBasedOnType_TOP_RIGHT_PIXEL
                                        strTemp = strTemp & " top right pixel color"
                                    Case genmTrimImageBasedOnType.genmTrimImageBasedOnType_BOTTOM_LEFT_PIXEL
                                        strTemp = strTemp & " bottom left pixel color"
                                    Case genmTrimImageBasedOnType.genmTrimImageBasedOnType_BOTTOM_RIGHT_PIXEL
                                        strTemp = strTemp & " bottom right pixel color"
                                    Case genmTrimImageBasedOnType.genmTrimImageBasedOnType_WHITE
                                        strTemp = strTemp & " white pixels"
                                    Case genmTrimImageBasedOnType.genmTrimImageBasedOnType_BLACK
                                        strTemp = strTemp & " black pixels"
                                    Case Else
                                        strTemp = strTemp & " unknown pixels"
                                End Select
                                strTemp = strTemp & " from"
                                ' All four side flags are read first so that the joining rules can
                                ' look ahead to later sides.
                                Dim blnTrimTop As Boolean = CBool(.Value("TRIMAWAYTOP"))
                                Dim blnTrimBottom As Boolean = CBool(.Value("TRIMAWAYBOTTOM"))
                                Dim blnTrimLeft As Boolean = CBool(.Value("TRIMAWAYLEFT"))
                                Dim blnTrimRight As Boolean = CBool(.Value("TRIMAWAYRIGHT"))
                                ' All four sides read 'all sides'; otherwise the chosen sides are
                                ' listed in the order top, bottom, left, right.
                                If blnTrimTop And blnTrimBottom And blnTrimLeft And blnTrimRight Then
                                    strTemp = strTemp & " all sides"
                                Else
                                    strTemp = strTemp & " the"
                                    If blnTrimTop Then
                                        strTemp = strTemp & " top"
                                    End If
                                    ' Bottom takes a comma when a left or right side still
                                    ' follows, or 'and' when top is the only other side.
                                    If blnTrimBottom Then
                                        If blnTrimTop Then
                                            If blnTrimLeft Or blnTrimRight Then
                                                strTemp = strTemp & ","
                                            Else
                                                strTemp = strTemp & " and"
                                            End If
                                        End If
                                        strTemp = strTemp & " bottom"
                                    End If
                                    ' Left takes a comma when right still follows an earlier side,
                                    ' or 'and' when it is the last of two or more sides. Example:
                                    ' top, left and right give 'the top, left side and right
                                    ' side'.
                                    If blnTrimLeft Then
                                        If blnTrimTop Or blnTrimBottom Then
                                            If blnTrimRight Then
                                                strTemp = strTemp & ","
                                            Else
                                                strTemp = strTemp & " and"
                                            End If
                                        End If
                                        strTemp = strTemp & " left side"
                                    End If
                                    ' Right comes last, so it is always joined with 'and' when any
                                    ' other side is present; bottom and right give 'the bottom and
                                    ' right side'.
                                    If blnTrimRight Then
                                        If blnTrimTop Or blnTrimBottom Or blnTrimLeft Then
                                            strTemp = strTemp & " and"
                                        End If
                                        strTemp = strTemp & " right side"
                                    End If
                                End If
                                strTemp = strTemp & " of the"
                                ' Example from start to end: BLACK, top and bottom, and the open
                                ' image give 'Trim the black pixels from the top and bottom of the
                                ' open image.'
                                Select Case CType(.Value("TARGETIMAGETYPE"), genmTargetImageType)
                                    Case genmTargetImageType.genmTargetImageType_CURRENT
                                        strTemp = strTemp & " open image."
                                    Case genmTargetImageType.genmTargetImageType_FILE
                                        strTemp = strTemp & " image file: " & CObj(.Value("TARGETIMAGEFILEPATH")).ToString
                                    Case Else
                                        strTemp = strTemp & " image."
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionExcelUnfreezePanes
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Remove frozen panes."
                    End Select

                Case genmAction.genmActionUnlockWorkstation
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Unlock the workstation"
                            With mobjExtendedProperties
                                ' A delay of 0 ends the sentence, 1 uses the singular, and
                                ' anything greater gives the count in seconds, so 5 gives 'Unlock
                                ' the workstation then pause for 5 seconds.' A negative value
                                ' matches no case and leaves the text without a period.
                                Select Case CInt(.Value("UNLOCK_DELAYTIME"))
                                    Case 0
                                        strTemp = strTemp & "."
                                    Case 1
                                        strTemp = strTemp & " then pause for 1 second."
                                    Case Is > 1
                                        strTemp = strTemp & " then pause for " & CStr(CInt(.Value("UNLOCK_DELAYTIME"))) & " seconds."
                                End Select
                            End With
                    End Select

                Case genmAction.genmActionUnlockEmulatorScreen
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Unlock the screen if input is inhibited."
                    End Select

                Case genmAction.genmActionUnmarkRecord
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' A missing TARGETRECORD reads as unmarking all records.
                                If .PropertyExists("TARGETRECORD") Then
                                    Select Case CType(.Value("TARGETRECORD"), genmTargetRecord)
                                        Case genmTargetRecord.genmTargetRecord_CURRENT_RECORD
                                            strTemp = "Unmark the current record."
                                        Case genmTargetRecord.genmTargetRecord_PREVIOUS_RECORD
                                            strTemp = "Unmark the previous record."
                                        Case genmTargetRecord.genmTargetRecord_NEXT_RECORD
                                            strTemp = "Unmark the next record."
                                        Case genmTargetRecord.genmTargetRecord_ALL_RECORDS
                                            strTemp = "Unmark all records."
                                        Case genmTargetRecord.genmTargetRecord_SPECIFIC_RECORD
                                            strTemp = "Unmark a specific record:  " & CObj(.Value("SPECIFICRECORD")).ToString
                                        Case genmTargetRecord.genmTargetRecord_RECORD_RANGE
                                            ' The range bounds come from UNMARKRECORDSTARTRECORD
                                            ' and UNMARKRECORDENDRECORD, which are separate from
                                            ' the MARKRECORD keys used when marking.
                                            strTemp = "Unmark a record range:  " & CObj(.Value("UNMARKRECORDSTARTRECORD")).ToString & " thru " & CObj(.Value("UNMARKRECORDENDRECORD")).ToString
                                    End Select
                                Else
                                    strTemp = "Unmark all records."
                                End If
                            End With
                    End Select

                Case genmAction.genmActionExcelUnmergeCells
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = Me.GetExcelAddressText(genmControlType.genmControlType_ExcelTargetCell)
                    End Select

                Case genmAction.genmActionUnprotectWorksheet
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Unprotect "
                            With mobjExtendedProperties
                                Select Case CType(.Value("TARGETSHEETTYPE"), genmExcelTargetSheetType)
                                    Case genmExcelTargetSheetType.genmExcelTargetSheetType_ACTIVE_SHEET
                                        strTemp = strTemp & "the active sheet"

                                    Case genmExcelTargetSheetType.genmExcelTargetSheetType_SHEET_NAME
                                        strTemp = strTemp & "the sheet named '" & CStr(.Value("SHEETNAME")) & "'"

                                    Case genmExcelTargetSheetType.genmExcelTargetSheetType_SHEET_NUMBER
                                        strTemp = strTemp & "sheet number " & CStr(.Value("SHEETNUMBER"))
                                End Select
                                ' As with protecting, only the presence of a password is reported.
                                If CStr(.Value("PASSWORD")) <> "" Then
                                    strTemp = strTemp & " with a password."
                                Else
                                    strTemp = strTemp & "."
                                End If
                            End With
                    End Select

                Case genmAction.genmActionUnzip
                    Select Case intDetailLineNo
                        Case 1
                            ' Unzip and zip read the same two properties in opposite order: the
                            ' archive then the destination folder here, and the folder then the
                            ' archive for zipping.
                            strTemp = "Unzip """ & CStr(mobjExtendedProperties.Value("ZIPFILENAME")) & """ into """ & CStr(mobjExtendedProperties.Value("UNCOMPRESSEDPATH")) & """."
                    End Select

                Case genmAction.genmActionDocImport
                    ' Document import has five detail lines, each read from one property.
                    With mobjExtendedProperties
                        Select Case intDetailLineNo
                            Case 1
                                strTemp = "Room:  " & CStr(.Value("ROOM"))
                            Case 2
                                strTemp = "Doc Loc:  " & CStr(.Value("DOCLOC"))
                            Case 3
                                strTemp = "Doc Key Index:  " & CStr(.Value("DOCKEYINDEX"))
                            Case 4
                                strTemp = "Pages Path:  " & CStr(.Value("PAGESPATH"))
                            Case 5
                                ' SILENT shows True only when it converts to -1, the integer value
                                ' of VB True; any other integer shows False.
                                strTemp = "Silent:  " & CStr(IIf(CInt(.Value("SILENT")) = -1, "True", "False"))
                        End Select
                    End With

                Case genmAction.genmActionDocBifImport
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "BIF File:  " & CStr(mobjExtendedProperties.Value("BIFFILE"))
                    End Select

                Case genmAction.genmActionDocBrowseNode
                    With mobjExtendedProperties
                        Select Case intDetailLineNo
                            Case 1
                                strTemp = "Room:  " & CStr(.Value("ROOM"))
                            Case 2
                                strTemp = "Node:  " & CStr(.Value("NODE"))
                        End Select
                    End With

                Case genmAction.genmActionDocOpen
                    With mobjExtendedProperties
                        Select Case intDetailLineNo
                            Case 1
                                strTemp = "Room:  " & CStr(.Value("ROOM"))
                            Case 2
                                strTemp = "Document ID:  " & CStr(.Value("DOC"))
                        End Select
                    End With

                Case genmAction.genmActionDocSearch
                    With mobjExtendedProperties
                        Select Case intDetailLineNo
                            Case 1
                                strTemp = "Room:  " & CStr(.Value("ROOM"))
                            Case 2
                                strTemp = "Search Full Text Value:  " & CStr(.Value("SEARCHFULLTEXTVALUE"))
                            Case 3
                                strTemp = "Search Index Value:  " & CStr(.Value("SEARCHTERM"))
                        End Select
                    End With

                Case genmAction.genmActionDocRetrieve
                    With mobjExtendedProperties
                        Select Case intDetailLineNo
                            Case 1
                                strTemp = "Room:  " & CStr(.Value("ROOM"))
                            Case 2
                                strTemp = "Doc Loc:  " & CStr(.Value("DOCLOC"))
                        End Select
                    End With

                Case genmAction.genmActionWaitForTime
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Wait "
                            With mobjExtendedProperties
                                ' The timing part is shared by the four wait actions: a fixed 0 or
                                ' 3 seconds, a custom number, or indefinitely. An unmatched TIMING
                                ' adds nothing after 'Wait '.
                                Select Case CType(.Value("TIMING"), genmTiming)
                                    Case genmTiming.genmTiming_0_sec
                                        strTemp = strTemp & "0 secs"
                                    Case genmTiming.genmTiming_3_sec
                                        strTemp = strTemp & "3 secs"
                                    Case genmTiming.genmTiming_Custom
                                        ' The plural test compares strings, so only exactly '1'
                                        ' gives 'sec', while '1.0' or ' 1' give 'secs'. Example: a
                                        ' custom 10 while waiting for arrival gives 'Wait 10 secs
                                        ' for the cursor to arrive.'
                                        strTemp = strTemp _
                                                & CStr(.Value("CUSTOMWAITTIME")) _
                                                & " sec" & (IIf(CStr(.Value("CUSTOMWAITTIME")) = "1", "", "s")).ToString
                                    Case genmTiming.genmTiming_Indefinitely
                                        strTemp = strTemp & "indefinitely"
                                End Select
                                strTemp = strTemp & " for the cursor to "
                                Select Case CType(.Value("CURSORWAITTYPE"), genmWaitForCursorWaitType)
                                    Case genmWaitForCursorWaitType.genmWaitForCursor_WAIT_FOR_CURSOR_ARRIVAL
                                        strTemp = strTemp & "arrive"
                                    Case genmWaitForCursorWaitType.genmWaitForCursor_WAIT_FOR_CURSOR_LEAVE
                                        strTemp = strTemp & "leave"
                                End Select
                                strTemp = strTemp & "."
                            End With
                    End Select

                Case genmAction.genmActionWaitForFile
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Wait "

                            With mobjExtendedProperties
                                Select Case CType(.Value("TIMING"), genmTiming)
                                    Case genmTiming.genmTiming_0_sec
                                        strTemp = strTemp & "0 secs"
                                    Case genmTiming.genmTiming_3_sec
                                        strTemp = strTemp & "3 secs"
                                    Case genmTiming.genmTiming_Custom
                                        strTemp = strTemp _
                                                & CStr(.Value("CUSTOMWAITTIME")) _
                                                & " sec" & (IIf(CStr(.Value("CUSTOMWAITTIME")) = "1", "", "s")).ToString
                                    Case genmTiming.genmTiming_Indefinitely
                                        strTemp = strTemp & "indefinitely"
                                End Select
                                strTemp = strTemp & " for file to "
                                ' WAITTYPE chooses appear or disappear, and the file path follows
                                ' after a colon, as in 'Wait 3 secs for file to appear:
                                ' report.csv'.
                                Select Case CType(.Value("WAITTYPE"), genmWaitForFileWaitType)
                                    Case genmWaitForFileWaitType.genmWaitForFileWaitType_WAIT_FOR_FILE_TO_APPEAR
                                        strTemp = strTemp & "appear"
                                    Case genmWaitForFileWaitType.genmWaitForFileWaitType_WAIT_FOR_FILE_TO_DISAPPEAR
                                        strTemp = strTemp & "disappear"
                                End Select
                                strTemp = strTemp & ":  " & CStr(.Value("TARGETFILEPATH"))
                            End With
                    End Select

                Case genmAction.genmActionWaitForFolder
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Wait "

                            With mobjExtendedProperties
                                ' The same timing rules as the other wait actions, applied to a
                                ' folder, with TARGETFOLDER after the colon.
                                Select Case CType(.Value("TIMING"), genmTiming)
                                    Case genmTiming.genmTiming_0_sec
                                        strTemp = strTemp & "0 secs"
                                    Case genmTiming.genmTiming_3_sec
                                        strTemp = strTemp & "3 secs"
                                    Case genmTiming.genmTiming_Custom
                                        strTemp = strTemp _
                                                & CStr(.Value("CUSTOMWAITTIME")) _
                                                & " sec" & (IIf(CStr(.Value("CUSTOMWAITTIME")) = "1", "", "s")).ToString
                                    Case genmTiming.genmTiming_Indefinitely
                                        strTemp = strTemp & "indefinitely"
                                End Select
                                strTemp = strTemp & " for folder to "
                                Select Case CType(.Value("WAITTYPE"), genmWaitForFolderWaitType)
                                    Case genmWaitForFolderWaitType.genmWaitForFolder_WAIT_FOR_FOLDER_TO_APPEAR
                                        strTemp = strTemp & "appear"
                                    Case genmWaitForFolderWaitType.genmWaitForFolder_WAIT_FOR_FOLDER_TO_DISAPPEAR
                                        strTemp = strTemp & "disappear"
                                End Select
                                strTemp = strTemp & ":  " & CStr(.Value("TARGETFOLDER"))
                            End With
                    End Select

                Case genmAction.genmActionWaitForTarget
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Wait "
                            With mobjExtendedProperties
                                ' Target waits end with a period instead of a path or text.
                                Select Case CType(.Value("TIMING"), genmTiming)
                                    Case genmTiming.genmTiming_0_sec
                                        strTemp = strTemp & "0 secs"
                                    Case genmTiming.genmTiming_3_sec
                                        strTemp = strTemp & "3 secs"
                                    Case genmTiming.genmTiming_Custom
                                        strTemp = strTemp _
                                                & CStr(.Value("CUSTOMWAITTIME")) _
                                                & " sec" & (IIf(CStr(.Value("CUSTOMWAITTIME")) = "1", "", "s")).ToString
                                    Case genmTiming.genmTiming_Indefinitely
                                        strTemp = strTemp & "indefinitely"
                                End Select
                                strTemp = strTemp & " for the target to "
                                Select Case CType(.Value("WAITTYPE"), genmWaitForTargetWaitType)
                                    Case genmWaitForTargetWaitType.genmWaitForTarget_WAIT_FOR_TARGET_TO_APPEAR
                                        strTemp = strTemp & "appear"
                                    Case genmWaitForTargetWaitType.genmWaitForTarget_WAIT_FOR_TARGET_TO_DISAPPEAR
                                        strTemp = strTemp & "disappear"
                                End Select
                                strTemp = strTemp & "."
                            End With
                    End Select

                Case genmAction.genmActionWaitForText
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Wait "
                            With mobjExtendedProperties
                                ' Text waits append TARGETTEXT after the appear or disappear
                                ' choice.
                                Select Case CType(.Value("TIMING"), genmTiming)
                                    Case genmTiming.genmTiming_0_sec
                                        strTemp = strTemp & "0 secs"
                                    Case genmTiming.genmTiming_3_sec
                                        strTemp = strTemp & "3 secs"
                                    Case genmTiming.genmTiming_Custom
                                        strTemp = strTemp _
                                                & CStr(.Value("CUSTOMWAITTIME")) _
                                                & " sec" & (IIf(CStr(.Value("CUSTOMWAITTIME")) = "1", "", "s")).ToString
                                    Case genmTiming.genmTiming_Indefinitely
                                        strTemp = strTemp & "indefinitely"
                                End Select

                                strTemp = strTemp & " for the text to "
                                Select Case CType(.Value("WAITTYPE"), genmWaitForTextWaitType)
                                    Case genmWaitForTextWaitType.genmWaitForTextWaitType_WAIT_FOR_TEXT_TO_APPEAR
                                        strTemp = strTemp & "appear"
                                    Case genmWaitForTextWaitType.genmWaitForTextWaitType_WAIT_FOR_TEXT_TO_DISAPPEAR
                                        strTemp = strTemp & "disappear"
                                End Select
                                strTemp = strTemp & ":  " & CStr(.Value("TARGETTEXT"))
                            End With
                    End Select

                Case genmAction.genmActionWaitTillTextAppear
                    Select Case intDetailLineNo
                        Case 1
                            With mobjExtendedProperties
                                ' Reads TEMPLATENAMES with the same '||' plural and separator
                                ' handling used when closing file templates.
                                strTemp = "File" & CStr(IIf(InStr(1, CStr(.Value("TEMPLATENAMES")), "||") > 0, "s", "")) & ":  " & Replace(CStr(.Value("TEMPLATENAMES")), "||", ";  ")
                            End With
                    End Select

                Case genmAction.genmActionZipDirectory
                    Select Case intDetailLineNo
                        Case 1
                            ' Zipping names the folder first and the archive second.
                            strTemp = "Zip """ & CStr(mobjExtendedProperties.Value("UNCOMPRESSEDPATH")) & """ into """ & CStr(mobjExtendedProperties.Value("ZIPFILENAME")) & """."
                    End Select

                Case genmAction.genmActionZoom
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Zoom amount:  "
                            With mobjExtendedProperties
                                ' Fixed zoom members map to their percentages, the selection
                                ' member shows ZOOMAMOUNT, and increase and decrease replace the
                                ' whole text; an unmatched value leaves just 'Zoom amount:  '.
                                If CType(.Value("ZOOMSELECTION"), genmZoomAmount) = genmZoomAmount.genmZoomAmount_400_percent Then
                                    strTemp = strTemp & "400%"
                                ElseIf CType(.Value("ZOOMSELECTION"), genmZoomAmount) = genmZoomAmount.genmZoomAmount_200_percent Then
                                    strTemp = strTemp & "200%"
                                ElseIf CType(.Value("ZOOMSELECTION"), genmZoomAmount) = genmZoomAmount.genmZoomAmount_150_percent Then
                                    strTemp = strTemp & "150%"
                                ElseIf CType(.Value("ZOOMSELECTION"), genmZoomAmount) = genmZoomAmount.genmZoomAmount_125_percent Then
                                    strTemp = strTemp & "125%"
                                ElseIf CType(.Value("ZOOMSELECTION"), genmZoomAmount) = genmZoomAmount.genmZoomAmount_100_percent Then
                                    strTemp = strTemp & "100%"
                                ElseIf CType(.Value("ZOOMSELECTION"), genmZoomAmount) = genmZoomAmount.genmZoomAmount_75_percent Then
                                    strTemp = strTemp & "75%"
                                ElseIf CType(.Value("ZOOMSELECTION"), genmZoomAmount) = genmZoomAmount.genmZoomAmount_50_percent Then
                                    strTemp = strTemp & "50%"
                                ElseIf CType(.Value("ZOOMSELECTION"), genmZoomAmount) = genmZoomAmount.genmZoomAmount_Selection Then
                                    strTemp = strTemp & CStr(.Value("ZOOMAMOUNT"))
                                    If IsNumeric(.Value("ZOOMAMOUNT")) Then
                                        strTemp = strTemp & "%"
                                    End If
                                ElseIf CType(.Value("ZOOMSELECTION"), genmZoomAmount) = genmZoomAmount.genmZoomAmount_IncreaseZoom Then
                                    ' These two members replace the label instead of appending to
                                    ' it.
                                    strTemp = "Increase Zoom 25%."
                                ElseIf CType(.Value("ZOOMSELECTION"), genmZoomAmount) = genmZoomAmount.genmZoomAmount_DecreaseZoom Then
                                    strTemp = "Decrease Zoom 25%."
                                End If
                            End With
                    End Select

                Case genmAction.genmActionZoomScreen
                    Select Case intDetailLineNo
                        Case 1
                            strTemp = "Zoom amount:  "
                            With mobjExtendedProperties
                                ' FITSELECTION true overrides ZOOMAMOUNT; otherwise the amount
                                ' follows, with a percent sign only if it is numeric.
                                If CBool(.Value("FITSELECTION")) Then
                                    strTemp = strTemp & "Fit Selection"
                                Else
                                    strTemp = strTemp & CStr(.Value("ZOOMAMOUNT"))
                                    If IsNumeric(.Value("ZOOMAMOUNT")) Then
                                        strTemp = strTemp & "%"
                                    End If
                                End If
                            End With
                    End Select

                Case genmAction.genmActionSpare1
                    ' Spare1 is listed explicitly and always gives an empty caption.
                    strTemp = ""

            End Select
        End If

' Normal exit path: every branch above reaches this point once the action Select ends.
PROC_EXIT:
        ' From here on, errors in cleanup or tracing are ignored, so they cannot jump back into
        ' PROC_ERR.
        On Error Resume Next
        ' Drops the key-definition table built on the CTRLKEYTYPE path; on the other paths it was
        ' never created.
        If Not objTempCtrlKeyDefs Is Nothing Then
            objTempCtrlKeyDefs = Nothing
        End If
        ' The exit trace pair is written only on this normal path.
        If Not mobjDiagnostics Is Nothing Then
            With mobjDiagnostics
                If .IsTraceOn Then
                    ' The returned caption is logged inside single quotes, so leading or trailing
                    ' spaces stay visible in the trace.
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Returning -> (strTemp='" & (strTemp) & "')")
                    .AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
                End If
            End With
        End If
        'Return value
        GetDetailLineCaption = strTemp

        ' Stops execution before the error handler below; without it, every call would run
        ' PROC_ERR after setting the result.
        Exit Function
' Reached only through On Error GoTo. It records the error and then ends the function without
' going back to PROC_EXIT, so the return value is never assigned, the caller receives Nothing (the
' default for a String), and no exit trace item is written.
PROC_ERR:
        ' Err is copied into locals first because the diagnostic calls that follow could change
        ' it.
        Dim lngSaveErrNumber As Integer = Err.Number
        Dim strSaveErrDesc As String = Err.Description
        ' The error is logged only while tracing is on; otherwise it leaves no record.
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngSaveErrNumber, strSaveErrDesc)
            End If
        End If
    End Function
End Class
