' Saves one CAction into a DAO script-project database. A header row goes into the caller's
' Actions recordset, and each stored property then becomes a name/value row in one of five typed
' ActionDetails tables keyed by the new ACTION_ID. The header row is added and updated first,
' because the ID it receives is stamped on the action and on every detail row written after it.
' Detail values are routed by data type to the Bln, Dbl, Lng, Str or Img recordset, through
' WriteActionDetail or, for pictures, the class's mobjAccessDatabaseHelper. Which fixed properties
' get written depends on the action type, the target technology, flags on the action and version
' checks. All errors go to one handler that either skips the failing statement or jumps to a
' cleanup block, which closes the detail recordsets and writes the trace exit.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Reflection
Imports GalvoTra
Imports JalriRel
Imports FTCollection
Imports FTWin32
Imports LansaVik
Imports DAO
Imports ZenveRel
Imports ADODB

Partial Public Class CScriptProject

#Region " Script Project Database Access - Private Methods "
    ''' <summary>
    ''' Returns True only when control reaches the end of all detail writes; missing arguments, a
    ''' detail table that failed to open, or an error routed to EH_EXIT leave it False. rsActions
    ''' and objScriptProjectDB belong to the caller and stay open; only the five detail recordsets
    ''' opened here are closed here. The three optional arguments are copied unchanged into the
    ''' header's sequence columns, so omitting them stores False, 0 and 0.
    ''' </summary>
    Private Function WriteAction(ByRef objAction As CAction, ByVal intTaskID As Integer, ByRef rsActions As DAO.Recordset, _
                                    ByRef objScriptProjectDB As DAO.Database, _
                                    Optional ByVal blnIsSequenceSubAction As Boolean = False, _
                                    Optional ByVal intParentSequenceActionID As Integer = 0, _
                                    Optional ByVal intSequenceSubActionOrderNum As Integer = 0) As Boolean

        ' Held in a local so the cleanup block can release it even if an error strikes between its
        ' creation and the explicit release after the key lookup.
        Dim objActionDefs As CActionDefs = Nothing
        ' Each detail recordset starts as Nothing so EH_EXIT can tell which ones were actually
        ' opened and close only those.
        Dim rsANDetails_Bln As DAO.Recordset = Nothing
        Dim rsANDetails_Dbl As DAO.Recordset = Nothing
        Dim rsANDetails_Lng As DAO.Recordset = Nothing
        Dim rsANDetails_Str As DAO.Recordset = Nothing
        Dim rsANDetails_Img As DAO.Recordset = Nothing
        Dim strDescription As String = String.Empty
        ' Captured from the new header row and reused as the key for every detail row in all five
        ' tables.
        Dim intActionID As Integer

' Every run-time error from here on lands at EH, which decides by error number whether to skip the
' failing statement or abandon the write.
On Error GoTo EH

        ' Failure is the default; only the assignment after all detail writes sets True, so every
        ' early exit reports False.
        WriteAction = False

        ' Paired with the AddTraceExit in EH_EXIT, which every path reaches, including the early
        ' exit just below.
        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod)
        ' Without the action, the header recordset or the database nothing can be written, so the
        ' method leaves through the cleanup block with its False result.
        If objAction Is Nothing Or rsActions Is Nothing Or objScriptProjectDB Is Nothing Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    ' When several arguments are missing, only the first one in this order is
                    ' traced.
                    If objAction Is Nothing Then
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "objTask Is Nothing -> Exit Function")
                    ElseIf rsActions Is Nothing Then
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "rsActions Is Nothing -> Exit Function")
                    ElseIf objScriptProjectDB Is Nothing Then
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "objScriptProjectDB Is Nothing -> Exit Function")
                    End If
                End If
            End If
            ' Cleanup still runs on this path, but every detail recordset is still Nothing, so it
            ' only writes the trace exit.
            GoTo EH_EXIT
        End If

        ' The header row must be completed and saved before any detail row, since the detail rows
        ' are keyed by the ID this row receives.
        With rsActions
            Dim enmAction As genmAction

            ' Insert new Action into the [Actions] table:
            .AddNew()

            ' The ID is read from the pending row right after AddNew and before Update, then
            ' copied to objAction so the caller holds the stored key.
            intActionID = CInt(.Fields("ACTION_ID").Value)
            objAction.ActionID = intActionID

            .Fields("TASK_ID").Value = intTaskID

            ' NOTE: These are not kept up to date so handle them as we upgrade!
            enmAction = objAction.ActionType
            ' Four action types are swapped for another type, but only in the local enmAction used
            ' for the key lookup; objAction.ActionType is left as it was, and the type checks
            ' further down still test the unmapped value. For example, GENM_ACTION_CLOSE_PDF_FILE
            ' is saved with the key of GENM_ACTION_CLOSE_PDF_FILE_V15_2.
            If enmAction = genmAction.GENM_ACTION_GET_PDF_FILE_PROPERTIES_V15_1 Then
                enmAction = genmAction.GENM_ACTION_GET_PDF_FILE_PROPERTIES
            End If
            If enmAction = genmAction.GENM_ACTION_WAIT_FOR_PDF_TEXT_V15_1 Then
                enmAction = genmAction.GENM_ACTION_WAIT_FOR_PDF_TEXT
            End If
            If enmAction = genmAction.GENM_ACTION_COMPARE_PROPERTY_VALUE_V15_1 Then
                enmAction = genmAction.GENM_ACTION_COMPARE_PROPERTY_VALUE_V15_2
            End If
            If enmAction = genmAction.GENM_ACTION_CLOSE_PDF_FILE Then
                enmAction = genmAction.GENM_ACTION_CLOSE_PDF_FILE_V15_2
            End If

            ' A fresh CActionDefs is used only to translate the action type into the value stored
            ' in ACTION_KEY, and it is released straight after.
            objActionDefs = New CActionDefs
            .Fields("ACTION_KEY").Value = objActionDefs.RetrieveActionKeyFromActionType(enmAction)
            objActionDefs = Nothing

            .Fields("BREAKPOINT").Value = objAction.Breakpoint
            .Fields("NOTES").Value = objAction.Notes
            .Fields("SKIP").Value = objAction.Disabled

            ' Color is stored as text through CStr rather than as a number.
            .Fields("COLOR").Value = CStr(objAction.Color)
            .Fields("ACTIONLOCKED").Value = objAction.Locked
            .Fields("LINE_NUM").Value = objAction.LineNum
            ' PARENT_LINE_NUM is written as 0 for every action saved here.
            .Fields("PARENT_LINE_NUM").Value = 0

            ' The version is kept as three separate columns: major, minor and revision.
            .Fields("ACTION_VER").Value = objAction.Version
            .Fields("ACTION_VER_MINOR").Value = objAction.VersionMinor
            .Fields("ACTION_VER_REV").Value = objAction.VersionRevision

            .Fields("IS_SEQUENCE_SUBACTION").Value = blnIsSequenceSubAction
            .Fields("PARENT_SEQUENCE_ACTION_ID").Value = intParentSequenceActionID
            .Fields("SEQUENCE_SUBACTION_ORDER_NUM").Value = intSequenceSubActionOrderNum

            ' A regular, non-batch update commits the header row before the detail tables are
            ' opened. With Force set to False, it does not overwrite changes made by another user.
            .Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)

        End With

        ' Open & add action properties to all Action Details tables:
        rsANDetails_Bln = objScriptProjectDB.OpenRecordset("ActionDetails_Bln", DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' The detail tables are opened as dynasets so rows can be appended; EH_EXIT closes
        ' whichever of them opened, on every path.
        rsANDetails_Dbl = objScriptProjectDB.OpenRecordset("ActionDetails_Dbl", DAO.RecordsetTypeEnum.dbOpenDynaset)
        rsANDetails_Lng = objScriptProjectDB.OpenRecordset("ActionDetails_Lng", DAO.RecordsetTypeEnum.dbOpenDynaset)
        rsANDetails_Str = objScriptProjectDB.OpenRecordset("ActionDetails_Str", DAO.RecordsetTypeEnum.dbOpenDynaset)
        rsANDetails_Img = objScriptProjectDB.OpenRecordset("ActionDetails_Img", DAO.RecordsetTypeEnum.dbOpenDynaset)

        ' Make sure they opend ok:
        If rsANDetails_Bln Is Nothing Or rsANDetails_Dbl Is Nothing Or rsANDetails_Lng Is Nothing Or rsANDetails_Str Is Nothing Then GoTo EH_EXIT

        ' Write all properties that are stored in the action's extended properties collection 
        '   (all plug-ins write to the extended property collection and all actions can use it
        '    for storing action and versioning properties):
        With objAction
            ' Each extended property is routed by its DataType to the matching typed table after
            ' conversion; a property whose DataType matches none of the five cases is not written.
            ' A Null value that fails conversion raises error 94, which EH skips, so only that one
            ' property is lost and the loop carries on.
            For Each objProp As CProperty In .ExtProp
                With objProp
                    Select Case .DataType
                        Case genmPropertyDataType.GENM_DATA_TYPE_STRING
                            WriteActionDetail(rsANDetails_Str, intActionID, .Name, CStr(.Value), True, 1)
                        Case genmPropertyDataType.GENM_DATA_TYPE_BOOLEAN
                            WriteActionDetail(rsANDetails_Bln, intActionID, .Name, CBool(.Value), True, 1)
                        Case genmPropertyDataType.GENM_DATA_TYPE_INTEGER
                            WriteActionDetail(rsANDetails_Lng, intActionID, .Name, CInt(.Value), True, 1)
                        Case genmPropertyDataType.GENM_DATA_TYPE_FLOAT
                            WriteActionDetail(rsANDetails_Dbl, intActionID, .Name, CDbl(.Value), True, 1)
                        Case genmPropertyDataType.GENM_DATA_TYPE_PICTURE
                            ' Pictures bypass WriteActionDetail and go to the image table through
                            ' the shared helper, with the Value passed unconverted.
                            mobjAccessDatabaseHelper.WriteImageProperty(rsANDetails_Img, intActionID, .Name, .Value, True)
                    End Select
                End With
            Next

            ' For Windows Action backward compatibility... write strongly defined properties:
            If .TargetIsTitleBar Then WriteActionDetail(rsANDetails_Bln, intActionID, "TARGETISTITLEBAR", CBool(.TargetIsTitleBar), False, 1)
            ' As with TargetIsTitleBar just above, this flag gets a row only when it is True; a
            ' False value leaves nothing in the table.
            If .ApplicationIntelligence Then WriteActionDetail(rsANDetails_Bln, intActionID, "APP_INTEL", CBool(.ApplicationIntelligence), False, 1)
            ' Sequence actions also store their sequence type and the type shown for them as Long
            ' values. This test uses objAction.ActionType, not the remapped enmAction.
            If .ActionType = genmAction.GENM_ACTION_SEQUENCE Then
                WriteActionDetail(rsANDetails_Lng, intActionID, "SEQUENCE_TYPE", CInt(.SequenceType), False, 1)
                WriteActionDetail(rsANDetails_Lng, intActionID, "SEQUENCE_ACTION_TYPE_TO_DISPLAY", CInt(.ActionTypeToDisplay), False, 1)
            End If
            ' TargetObjectType is written for every action, sequence or not, holding
            ' TargetTechnology as an Integer.
            WriteActionDetail(rsANDetails_Lng, intActionID, "TargetObjectType", CInt(.TargetTechnology), False, 1)

            ' For now these properties are not being written on GENM_ACTION_SEQUENCE actions:
            If .ActionType <> genmAction.GENM_ACTION_SEQUENCE Then
                ' This block runs only for non-sequence actions. CInt on MouseX or MouseY raises
                ' an overflow outside the Integer range, which EH reports through FTError before
                ' ending the write with False.
                WriteActionDetail(rsANDetails_Str, intActionID, "Caption", .Caption, False, 1)
                WriteActionDetail(rsANDetails_Lng, intActionID, "CaptionCheckLen", .CaptionCheckLen, False, 1)
                WriteActionDetail(rsANDetails_Lng, intActionID, "CaptionCheckMode", .CaptionCheckMode, False, 1)
                WriteActionDetail(rsANDetails_Bln, intActionID, "Modal", .Modal, False, 1)
                WriteActionDetail(rsANDetails_Lng, intActionID, "MouseX", CInt(.MouseX), False, 1)
                WriteActionDetail(rsANDetails_Lng, intActionID, "MouseY", CInt(.MouseY), False, 1)

                ' For GENM_TECHNOLOGY_TECHBROWSER targets none of the technology-specific blocks
                ' below run, so their details are only what the caption fields and ExtProp
                ' carried.
                If (.TargetTechnology <> genmTechnology.GENM_TECHNOLOGY_TECHBROWSER) Then

                    ' HTML targets store the element's identifying attributes, its owning
                    ' document, its client and offset rectangles, and its table cell position.
                    If .TargetTechnology = genmTechnology.GENM_TECHNOLOGY_HTML Then

                        WriteActionDetail(rsANDetails_Str, intActionID, "ElemAlt", .ElemAlt, False, 1)
                        WriteActionDetail(rsANDetails_Str, intActionID, "ElemHref", .ElemHref, False, 1)
                        WriteActionDetail(rsANDetails_Str, intActionID, "ElemId", .ElemID, False, 1)
                        WriteActionDetail(rsANDetails_Str, intActionID, "ElemInnerText", .ElemInnerText, False, 1)
                        WriteActionDetail(rsANDetails_Str, intActionID, "ElemName", .ElemName, False, 1)
                        WriteActionDetail(rsANDetails_Str, intActionID, "ElemOptionValue", .ElemOptionValue, False, 1)
                        WriteActionDetail(rsANDetails_Str, intActionID, "ElemSrc", .ElemSrc, False, 1)
                        WriteActionDetail(rsANDetails_Lng, intActionID, "ElemSrcIndex", .ElemSrcIndex, False, 1)
                        WriteActionDetail(rsANDetails_Str, intActionID, "ElemTagName", .ElemTagName, False, 1)
                        WriteActionDetail(rsANDetails_Str, intActionID, "ElemType", .ElemType, False, 1)
                        WriteActionDetail(rsANDetails_Str, intActionID, "ElemValue", .ElemValue, False, 1)

                        ' The value comes from HTMLDocDomain but is stored under the name
                        ' ElemDomain.
                        WriteActionDetail(rsANDetails_Str, intActionID, "ElemDomain", .HTMLDocDomain, False, 1)
                        WriteActionDetail(rsANDetails_Str, intActionID, "HTMLDocFrameName", .HTMLDocFrameName, False, 1)
                        WriteActionDetail(rsANDetails_Str, intActionID, "HTMLDocNameProp", .HTMLDocNameProp, False, 1)
                        WriteActionDetail(rsANDetails_Str, intActionID, "HTMLDocUrl", .HTMLDocURL, False, 1)

                        WriteActionDetail(rsANDetails_Lng, intActionID, "ElemClientLeft", .ElemClientLeft, False, 1)
                        WriteActionDetail(rsANDetails_Lng, intActionID, "ElemClientTop", .ElemClientTop, False, 1)
                        WriteActionDetail(rsANDetails_Lng, intActionID, "ElemClientWidth", .ElemClientWidth, False, 1)
                        WriteActionDetail(rsANDetails_Lng, intActionID, "ElemClientHeight", .ElemClientHeight, False, 1)

                        WriteActionDetail(rsANDetails_Lng, intActionID, "ElemOffsetLeft", .ElemOffsetLeft, False, 1)
                        WriteActionDetail(rsANDetails_Lng, intActionID, "ElemOffsetTop", .ElemOffsetTop, False, 1)
                        WriteActionDetail(rsANDetails_Lng, intActionID, "ElemOffsetWidth", .ElemOffsetWidth, False, 1)
                        WriteActionDetail(rsANDetails_Lng, intActionID, "ElemOffsetHeight", .ElemOffsetHeight, False, 1)

                        WriteActionDetail(rsANDetails_Lng, intActionID, "TableCellRowPos", .TableCellRowPos, False, 1)
                        WriteActionDetail(rsANDetails_Lng, intActionID, "TableCellColPos", .TableCellColPos, False, 1)

                        WriteActionDetail(rsANDetails_Bln, intActionID, "TreatAsTable", .TreatAsTable, False, 1)

                        ' TreatAsTableMode is saved only when TreatAsTable is True; the flag
                        ' itself is saved either way just above.
                        If .TreatAsTable Then

                            WriteActionDetail(rsANDetails_Lng, intActionID, "TreatAsTableMode", CInt(.TreatAsTableMode), False, 1)

                            ' When this version check passes, only the first entry of ParentTables
                            ' (index 1) is saved, under names with no level suffix.
                            If .CompareVersion(genmActionVersion.GENM_VERSION_Browser_SIUMLS_1, 5, 4, 3, False) Then
                                With .ParentTables(1)
                                    WriteActionDetail(rsANDetails_Str, intActionID, "Table_ColCaptions", .ColCaptions, False, 1)
                                    WriteActionDetail(rsANDetails_Lng, intActionID, "Table_TotalColCount", .TotalColCount, False, 1)
                                    WriteActionDetail(rsANDetails_Bln, intActionID, "Table_RequireColMatch", .RequireColMatch, False, 1)
                                    WriteActionDetail(rsANDetails_Bln, intActionID, "Table_UseAllCols", .UseAllCols, False, 1)
                                    WriteActionDetail(rsANDetails_Lng, intActionID, "Table_RequiredColCount", .RequiredColCount, False, 1)
                                    WriteActionDetail(rsANDetails_Lng, intActionID, "Table_PositionIndex", .PositionIndex, False, 1)
                                    WriteActionDetail(rsANDetails_Str, intActionID, "Table_ColSpecifier", .ColSpecifier, False, 1)
                                    WriteActionDetail(rsANDetails_Lng, intActionID, "Table_ClientLeft", .ClientLeft, False, 1)
                                    WriteActionDetail(rsANDetails_Lng, intActionID, "Table_ClientTop", .ClientTop, False, 1)
                                    WriteActionDetail(rsANDetails_Lng, intActionID, "Table_ClientWidth", .ClientWidth, False, 1)
                                    WriteActionDetail(rsANDetails_Lng, intActionID, "Table_ClientHeight", .ClientHeight, False, 1)
                                    WriteActionDetail(rsANDetails_Lng, intActionID, "Table_OffsetLeft", .OffsetLeft, False, 1)
                                    WriteActionDetail(rsANDetails_Lng, intActionID, "Table_OffsetTop", .OffsetTop, False, 1)
                                    WriteActionDetail(rsANDetails_Lng, intActionID, "Table_OffsetWidth", .OffsetWidth, False, 1)
                                    WriteActionDetail(rsANDetails_Lng, intActionID, "Table_OffsetHeight", .OffsetHeight, False, 1)
                                    WriteActionDetail(rsANDetails_Lng, intActionID, "Table_SrcIndex", .SrcIndex, False, 1)
                                End With
                            End If
                        End If
                        ' This second check does not depend on TreatAsTable. It saves every entry
                        ' of ParentTables with its ParentLevel appended to most names, so
                        ' ParentLevel 2 gives Table_ColCaptions2 and Table_SrcIndex2. An empty
                        ' ParentTables writes nothing.
                        If .CompareVersion(genmActionVersion.GENM_VERSION_Browser_SSISIUMLS_1, 5, 4, 3, False) Then
                            For Each objActionTable As CAction_BrowserTable In .ParentTables
                                With objActionTable
                                    WriteActionDetail(rsANDetails_Str, intActionID, "Table_ColCaptions" & CStr(.ParentLevel), .ColCaptions, False, 1)
                                    WriteActionDetail(rsANDetails_Lng, intActionID, "Table_TotalColCount" & CStr(.ParentLevel), .TotalColCount, False, 1)
                                    WriteActionDetail(rsANDetails_Bln, intActionID, "Table_RequireColMatch" & CStr(.ParentLevel), .RequireColMatch, False, 1)
                                    WriteActionDetail(rsANDetails_Bln, intActionID, "Table_UseAllCols" & CStr(.ParentLevel), .UseAllCols, False, 1)
                                    WriteActionDetail(rsANDetails_Lng, intActionID, "Table_RequiredColCount" & CStr(.ParentLevel), .RequiredColCount, False, 1)
                                    WriteActionDetail(rsANDetails_Lng, intActionID, "Table_PositionIndex" & CStr(.ParentLevel), .PositionIndex, False, 1)
                                    WriteActionDetail(rsANDetails_Bln, intActionID, "Table_IgnoreColCount", .IgnoreColCount, False, 1)
                                    WriteActionDetail(rsANDetails_Bln, intActionID, "Table_AlwaysUsePosIndex", .AlwaysUsePosIndex, False, 1)
                                    WriteActionDetail(rsANDetails_Lng, intActionID, "Table_TotalRowCount" & CStr(.ParentLevel), .TotalRowCount, False, 1)
                                    WriteActionDetail(rsANDetails_Lng, intActionID, "Table_ChildTableRowPos" & CStr(.ParentLevel), .ChildTableRowPos, False, 1)
                                    WriteActionDetail(rsANDetails_Lng, intActionID, "Table_ChildTableColPos" & CStr(.ParentLevel), .ChildTableColPos, False, 1)
                                    WriteActionDetail(rsANDetails_Str, intActionID, "Table_ColSpecifier" & CStr(.ParentLevel), .ColSpecifier, False, 1)
                                    WriteActionDetail(rsANDetails_Lng, intActionID, "Table_ClientLeft" & CStr(.ParentLevel), .ClientLeft, False, 1)
                                    WriteActionDetail(rsANDetails_Lng, intActionID, "Table_ClientTop" & CStr(.ParentLevel), .ClientTop, False, 1)
                                    WriteActionDetail(rsANDetails_Lng, intActionID, "Table_ClientWidth" & CStr(.ParentLevel), .ClientWidth, False, 1)
                                    WriteActionDetail(rsANDetails_Lng, intActionID, "Table_ClientHeight" & CStr(.ParentLevel), .ClientHeight, False, 1)
                                    WriteActionDetail(rsANDetails_Lng, intActionID, "Table_OffsetLeft" & CStr(.ParentLevel), .OffsetLeft, False, 1)
                                    WriteActionDetail(rsANDetails_Lng, intActionID, "Table_OffsetTop" & CStr(.ParentLevel), .OffsetTop, False, 1)
                                    WriteActionDetail(rsANDetails_Lng, intActionID, "Table_OffsetWidth" & CStr(.ParentLevel), .OffsetWidth, False, 1)
                                    WriteActionDetail(rsANDetails_Lng, intActionID, "Table_OffsetHeight" & CStr(.ParentLevel), .OffsetHeight, False, 1)
                                    WriteActionDetail(rsANDetails_Lng, intActionID, "Table_SrcIndex" & CStr(.ParentLevel), .SrcIndex, False, 1)
                                End With
                            Next
                        End If
                    End If

                    ' Windows Action backward compatibility... write strongly defined properties:
                    If .TargetTechnology = genmTechnology.GENM_TECHNOLOGY_WINMACRO_ATF _
                    OrElse .TargetTechnology = genmTechnology.GENM_TECHNOLOGY_WINMACRO_FACETS _
                    OrElse .TargetTechnology = genmTechnology.GENM_TECHNOLOGY_WINMACRO_FAITH _
                    OrElse .TargetTechnology = genmTechnology.GENM_TECHNOLOGY_WINMACRO_SAP OrElse .TargetIsTitleBar Then
                        ' Win-macro targets of the four listed kinds, and any title-bar target,
                        ' save the control's class and root-window identity plus the window
                        ' offsets, followed by one group of rows per parent level.
                        WriteActionDetail(rsANDetails_Str, intActionID, "ClassId", .ClassId, False, 1)
                        WriteActionDetail(rsANDetails_Str, intActionID, "ClassName", .ClassName, False, 1)
                        WriteActionDetail(rsANDetails_Str, intActionID, "RootCaption", .RootCaption, False, 1)
                        WriteActionDetail(rsANDetails_Str, intActionID, "RootClassID", .RootClassID, False, 1)
                        WriteActionDetail(rsANDetails_Str, intActionID, "RootClassName", .RootClassName, False, 1)
                        WriteActionDetail(rsANDetails_Str, intActionID, "RootOwnerCaption", .RootOwnerCaption, False, 1)
                        WriteActionDetail(rsANDetails_Str, intActionID, "RootOwnerClassID", .RootOwnerClassID, False, 1)
                        WriteActionDetail(rsANDetails_Str, intActionID, "RootOwnerClassName", .RootOwnerClassName, False, 1)
                        WriteActionDetail(rsANDetails_Lng, intActionID, "WindowOffsetLeft", .WindowOffsetLeft, False, 1)
                        WriteActionDetail(rsANDetails_Lng, intActionID, "WindowOffsetTop", .WindowOffsetTop, False, 1)
                        WriteActionDetail(rsANDetails_Lng, intActionID, "WindowOffsetRight", .WindowOffsetRight, False, 1)
                        WriteActionDetail(rsANDetails_Lng, intActionID, "WindowOffsetBottom", .WindowOffsetBottom, False, 1)
                        ' Seven rows are written per parent level with the level number appended.
                        ' ParentageDepth 3 therefore yields ParentCaption1 through ParentBottom3,
                        ' 21 rows in all, and a depth of 0 or less skips the loop.
                        For i As Integer = 1 To .ParentageDepth
                            WriteActionDetail(rsANDetails_Str, intActionID, "ParentCaption" & CStr(i), .GetParentCaption(i), False, 1)
                            WriteActionDetail(rsANDetails_Str, intActionID, "ParentClassID" & CStr(i), .GetParentClassID(i), False, 1)
                            WriteActionDetail(rsANDetails_Str, intActionID, "ParentClassName" & CStr(i), .GetParentClassName(i), False, 1)
                            WriteActionDetail(rsANDetails_Lng, intActionID, "ParentLeft" & CStr(i), .GetParentLeft(i), False, 1)
                            WriteActionDetail(rsANDetails_Lng, intActionID, "ParentTop" & CStr(i), .GetParentTop(i), False, 1)
                            WriteActionDetail(rsANDetails_Lng, intActionID, "ParentRight" & CStr(i), .GetParentRight(i), False, 1)
                            WriteActionDetail(rsANDetails_Lng, intActionID, "ParentBottom" & CStr(i), .GetParentBottom(i), False, 1)
                        Next i
                    End If

                    ' SAP targets also save their menu path at two rows per level.
                    ' MenuParentageDepth 2 writes ParentMenuCaption1, ParentMenuMatchPosition1,
                    ' ParentMenuCaption2 and ParentMenuMatchPosition2.
                    If .TargetTechnology = genmTechnology.GENM_TECHNOLOGY_WINMACRO_SAP Then
                        For i As Integer = 1 To .MenuParentageDepth
                            WriteActionDetail(rsANDetails_Str, intActionID, "ParentMenuCaption" & CStr(i), .GetParentMenuCaption(i), False, 1)
                            WriteActionDetail(rsANDetails_Lng, intActionID, "ParentMenuMatchPosition" & CStr(i), .GetParentMenuMatchPosition(i), False, 1)
                        Next i
                    End If

                    ' Oracle Forms targets save the same window identity set as the win-macro
                    ' block, but only for these four text action types; other Oracle Forms actions
                    ' store none of it.
                    If (.TargetTechnology = genmTechnology.GENM_TECHNOLOGY_ORACLEFORMS) _
                    And ((.ActionType = genmAction.GENM_ACTION_GET_TEXT_V14_2) _
                         Or (.ActionType = genmAction.GENM_ACTION_SET_TEXT_V14_2) _
                         Or (.ActionType = genmAction.GENM_ACTION_CHECK_TEXT_EXISTS) _
                         Or (.ActionType = genmAction.GENM_ACTION_CHECK_TEXT_DOESNT_EXIST)) Then
                        ' The stored names here match the win-macro block exactly, so both
                        ' technologies share one set of detail names for this data.
                        WriteActionDetail(rsANDetails_Str, intActionID, "ClassId", .ClassId, False, 1)
                        WriteActionDetail(rsANDetails_Str, intActionID, "ClassName", .ClassName, False, 1)
                        WriteActionDetail(rsANDetails_Str, intActionID, "RootCaption", .RootCaption, False, 1)
                        WriteActionDetail(rsANDetails_Str, intActionID, "RootClassID", .RootClassID, False, 1)
                        WriteActionDetail(rsANDetails_Str, intActionID, "RootClassName", .RootClassName, False, 1)
                        WriteActionDetail(rsANDetails_Str, intActionID, "RootOwnerCaption", .RootOwnerCaption, False, 1)
                        WriteActionDetail(rsANDetails_Str, intActionID, "RootOwnerClassID", .RootOwnerClassID, False, 1)
                        WriteActionDetail(rsANDetails_Str, intActionID, "RootOwnerClassName", .RootOwnerClassName, False, 1)
                        WriteActionDetail(rsANDetails_Lng, intActionID, "WindowOffsetLeft", .WindowOffsetLeft, False, 1)
                        WriteActionDetail(rsANDetails_Lng, intActionID, "WindowOffsetTop", .WindowOffsetTop, False, 1)
                        WriteActionDetail(rsANDetails_Lng, intActionID, "WindowOffsetRight", .WindowOffsetRight, False, 1)
                        WriteActionDetail(rsANDetails_Lng, intActionID, "WindowOffsetBottom", .WindowOffsetBottom, False, 1)
                        For i As Integer = 1 To .ParentageDepth
                            WriteActionDetail(rsANDetails_Str, intActionID, "ParentCaption" & CStr(i), .GetParentCaption(i), False, 1)
                            WriteActionDetail(rsANDetails_Str, intActionID, "ParentClassID" & CStr(i), .GetParentClassID(i), False, 1)
                            WriteActionDetail(rsANDetails_Str, intActionID, "ParentClassName" & CStr(i), .GetParentClassName(i), False, 1)
                            WriteActionDetail(rsANDetails_Lng, intActionID, "ParentLeft" & CStr(i), .GetParentLeft(i), False, 1)
                            WriteActionDetail(rsANDetails_Lng, intActionID, "ParentTop" & CStr(i), .GetParentTop(i), False, 1)
                            WriteActionDetail(rsANDetails_Lng, intActionID, "ParentRight" & CStr(i), .GetParentRight(i), False, 1)
                            WriteActionDetail(rsANDetails_Lng, intActionID, "ParentBottom" & CStr(i), .GetParentBottom(i), False, 1)
                        Next i
                    End If

                End If
            End If
        End With

        ' Return success:
        WriteAction = True

' Every path ends here, whether the write succeeded, exited early or hit an error the handler does
' not resume past.
EH_EXIT:
' Errors during cleanup are ignored, so a failed Close cannot send control back into EH.
On Error Resume Next
        ' Released again in case an error jumped here before the release that follows the key
        ' lookup.
        objActionDefs = Nothing
        ' Each recordset is closed only if it was opened, so an exit before the detail tables
        ' opened closes nothing.
        If rsANDetails_Bln IsNot Nothing Then
            rsANDetails_Bln.Close()
            rsANDetails_Bln = Nothing
        End If
        If rsANDetails_Dbl IsNot Nothing Then
            rsANDetails_Dbl.Close()
            rsANDetails_Dbl = Nothing
        End If
        If rsANDetails_Lng IsNot Nothing Then
            rsANDetails_Lng.Close()
            rsANDetails_Lng = Nothing
        End If
        If rsANDetails_Str IsNot Nothing Then
            rsANDetails_Str.Close()
            rsANDetails_Str = Nothing
        End If
        If rsANDetails_Img IsNot Nothing Then
            rsANDetails_Img.Close()
            rsANDetails_Img = Nothing
        End If
        ' Ends the trace entry begun on entry, on success and on failure alike.
        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod)
        ' Keeps a finished write from falling through into the error handler below.
        Exit Function

EH:
        ' Errors 94, 3021 and 3420 resume at the next statement, skipping only the failed one, so
        ' the write goes on and can still return True. Errors 3024, 3044 and 3078 go straight to
        ' cleanup with False, without tracing or raising FTError.
        Select Case Err.Number
            Case 94 ' Invalid use of Null
                Resume Next
            Case 3021 ' No current record
                Resume Next
            Case 3024 ' Could not find file
                Resume EH_EXIT
            Case 3044 ' Not a valid path
                Resume EH_EXIT
            Case 3078 ' Cannot find the input table or query
                Resume EH_EXIT
            Case 3420 ' Object invalid or no longer set
                Resume Next
        End Select

        ' Any other error is traced, then reported to listeners as a non-halting FTError carrying
        ' its description and number, and the write is abandoned through cleanup with False.
        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        RaiseEvent FTError(Err.Description, MethodBase.GetCurrentMethod.ToString, Err.Number, ErrorSeverityLevel.FTErrorSeverityNoHalt)
        Resume EH_EXIT

    End Function

#End Region

End Class
