' Loads the stored detail properties of one script action from a DAO database into a CAction
' object. ReadActionDetails opens one snapshot recordset for each typed detail table (boolean,
' double, long, string), filtered by the action ID. It passes these to ReadActionDetail for each
' named property, which falls back to a supplied default when the property is missing. Which
' properties are read depends on the action's target technology, action type and action version.
' Repeating groups such as browser tables, parent windows and parent menus are read under numbered
' names until the first missing number. Every row flagged as extended, including rows from an
' optional image table, then becomes an extended property, and all recordsets are closed in one
' shared cleanup block.
#If DATAACCESS_DAO Then
Imports DAO
Imports MiraRex
Imports GalvoTra
Imports Microsoft.VisualBasic.Compatibility
#End If
Imports System.Runtime.InteropServices

Partial Public Class CScriptProject
   '*******************************************************************************
   'Returns:       True if completed sucessfully
   'Abstract:      Reads all the action detail properties for the action
   '-------------------------------------------------------------------------------
   'Parameters:
   '-------------------------------------------------------------------------------
   'Add-In Ref:    Requires Add-In Reference GalvoTra.tlb
   '*******************************************************************************
   Private Function ReadActionDetails(ByRef objScriptProjectDB As DAO.Database,
                                   ByRef objAction As CAction) As Boolean
      ' These four typed recordsets are opened once, near the start, and shared by every
      ' ReadActionDetail lookup below; the image recordset is opened only if its table exists.
      ' Each of them must stay open until the cleanup block at SkipErrHandler, which closes
      ' whichever ones are still set.
      Dim objActionDetailsBlnRst As DAO.Recordset = Nothing
      Dim objActionDetailsDblRst As DAO.Recordset = Nothing
      Dim objActionDetailsLngRst As DAO.Recordset = Nothing
      Dim objActionDetailsStrRst As DAO.Recordset = Nothing
      Dim objActionDetailsImgRst As DAO.Recordset = Nothing
      ' objValueRst is reused, one table at a time, for the four extended-property passes, and it
      ' is closed and cleared after each pass. If an error happens mid-pass, the cleanup block
      ' closes whatever is left open.
      Dim objValueRst            As DAO.Recordset = Nothing
      Dim strSQL                 As String = String.Empty
      ' Holds the browser table being built, which is then handed to ParentTables.AddTable; each
      ' table is created fresh, so earlier tables already added are not changed when the variable
      ' is reassigned.
      Dim objTable As CAction_BrowserTable = Nothing
      ' blnMoreColCaptions is reused as the continue flag for the table-caption, parent-window and
      ' parent-menu loops. Each loop resets it to True before starting and stops once
      ' ReadActionDetail clears it through its last argument.
      Dim blnMoreColCaptions As Boolean
      ' Serves as the 1-based suffix appended to property names in the numbered loops, so a value
      ' of 2 reads names such as "Table_ColCaptions2" or "ParentCaption2".
      Dim intColCount As Integer
      Dim strColCaption As String = String.Empty
      Dim lngErrNumber As Integer
      Dim strErrDescription As String
   
   
      ' Every runtime error from here on jumps to ErrHandler. Some error numbers resume at the
      ' next statement, while others end the load and go to the cleanup block.
      On Error GoTo ErrHandler
   
      ' The result stays False on every early or error exit. It becomes True only once all reads
      ' have finished without reaching an error branch that skips to cleanup.
      ReadActionDetails = False
   
      ' Both checks are evaluated, and neither one can fail, so a missing database or action
      ' returns False at once. No recordset has been opened yet, so nothing needs closing.
      If objScriptProjectDB Is Nothing Or objAction Is Nothing Then
         Exit Function
      End If
   
      With objAction
         Dim lngAction_ID As Integer
         ' The ID is an Integer, so concatenating it into the SQL yields a plain numeric filter,
         ' e.g. an ID of 42 gives "WHERE ACTION_ID = 42".
         lngAction_ID = .ActionID
   
         'Most applicable to Sequence Actions
         strSQL = "SELECT * FROM ActionDetails_Bln " & _
                   "WHERE ACTION_ID = " & lngAction_ID
         ' Snapshot recordsets are read-only copies of the matching rows. ReadActionDetail
         ' searches them by property name, and they are kept for the lifetime of the call.
         objActionDetailsBlnRst = objScriptProjectDB.OpenRecordset(strSQL, RecordsetTypeEnum.dbOpenSnapshot)
   
         strSQL = "SELECT * FROM ActionDetails_Dbl " & _
                   "WHERE ACTION_ID = " & lngAction_ID
         objActionDetailsDblRst = objScriptProjectDB.OpenRecordset(strSQL, RecordsetTypeEnum.dbOpenSnapshot)
   
         strSQL = "SELECT * FROM ActionDetails_Lng " & _
                   "WHERE ACTION_ID = " & lngAction_ID
         objActionDetailsLngRst = objScriptProjectDB.OpenRecordset(strSQL, RecordsetTypeEnum.dbOpenSnapshot)
   
         strSQL = "SELECT * FROM ActionDetails_Str " & _
                   "WHERE ACTION_ID = " & lngAction_ID
         objActionDetailsStrRst = objScriptProjectDB.OpenRecordset(strSQL, RecordsetTypeEnum.dbOpenSnapshot)
   
         ' TargetTechnology has to be read first, because the blocks further down choose which
         ' properties to load by testing it. The default when it is missing is the Unknown
         ' technology.
         .TargetTechnology = CType(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "TargetObjectType", GalvoTra.genmTechnology.enmTechnology_Unknown, True), genmTechnology)
         .Modal = CBool(ReadActionDetail(objActionDetailsBlnRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsBoolean, "Modal", False, True))
   
         ' Mouse coordinates are stored in the long table but held as Single on the action, so
         ' CSng widens the stored integer value.
         .MouseX = CSng(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "MouseX", 0, True))
         .MouseY = CSng(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "MouseY", 0, True))
   
         .TargetIsTitleBar = CBool(ReadActionDetail(objActionDetailsBlnRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsBoolean, "TARGETISTITLEBAR", False, True))
         .ApplicationIntelligence = CBool(ReadActionDetail(objActionDetailsBlnRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsBoolean, "APP_INTEL", False, True))
   
         ' A missing SEQUENCE_TYPE yields the Invalid sequence type rather than zero.
         .SequenceType = CType(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "SEQUENCE_TYPE", GalvoTra.genmSequenceType.enmSequenceType_Invalid, True), genmSequenceType)
         ' The default passed in is the action's own ActionType. If the property is absent, the
         ' action therefore keeps showing its real type instead of a zero enum value.
         .ActionTypeToDisplay = CType(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "SEQUENCE_ACTION_TYPE_TO_DISPLAY", .ActionType, True), genmAction)  'It should not return 0
   
         'Active Elem information
         'Read for ScriptBuilder
         If .TargetTechnology = genmTechnology.enmTechnology_HTML Then
            ' Everything inside this HTML-only block describes the recorded page element and its
            ' document. For any other technology these properties are left as they were before the
            ' call.
            .ElemAlt = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "ElemAlt", "", True))
            .ElemHref = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "ElemHref", "", True))
            .ElemID = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "ElemId", "", True))
            .ElemInnerText = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "ElemInnerText", "", True))
            .ElemName = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "ElemName", "", True))
            .ElemOptionValue = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "ElemOptionValue", "", True))
            .ElemSrc = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "ElemSrc", "", True))
            ' The element source index comes from the long table, not the string table, unlike the
            ' other Elem text properties around it.
            .ElemSrcIndex = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "ElemSrcIndex", 0, True))
            .ElemTagName = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "ElemTagName", "", True))
            .ElemType = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "ElemType", "", True))
            .ElemValue = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "ElemValue", "", True))
            .HTMLDocDomain = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "ElemDomain", "", True))
            .HTMLDocFrameName = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "HTMLDocFrameName", "", True))
            .HTMLDocNameProp = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "HTMLDocNameProp", "", True))
            .HTMLDocURL = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "HTMLDocUrl", "", True))
   
            ' The client and offset rectangles of the element are eight separate long properties,
            ' each defaulting to 0 when absent.
            .ElemClientLeft = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "ElemClientLeft", 0, True))
            .ElemClientTop = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "ElemClientTop", 0, True))
            .ElemClientWidth = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "ElemClientWidth", 0, True))
            .ElemClientHeight = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "ElemClientHeight", 0, True))
            .ElemOffsetLeft = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "ElemOffsetLeft", 0, True))
            .ElemOffsetTop = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "ElemOffsetTop", 0, True))
            .ElemOffsetWidth = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "ElemOffsetWidth", 0, True))
            .ElemOffsetHeight = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "ElemOffsetHeight", 0, True))
   
            .TableCellRowPos = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "TableCellRowPos", 0, True))
            .TableCellColPos = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "TableCellColPos", 0, True))
   
            ' TreatAsTable decides whether the single-table legacy layout below is read. The
            ' numbered-table loop further down does not check this flag.
            .TreatAsTable = CBool(ReadActionDetail(objActionDetailsBlnRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsBoolean, "TreatAsTable", False, True))
            If .TreatAsTable Then
               ' A missing mode falls back to the IsUnknown member rather than zero.
               .TreatAsTableMode = CType(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "TreatAsTableMode", genmTreatAsTableMode.enmTreatAsTableMode_IsUnknown, True), genmTreatAsTableMode)
   
               ' Actions older than version 5.4.3 store at most one browser table, under
               ' unsuffixed property names such as "Table_ColCaptions". This branch builds that
               ' single table and adds it to ParentTables.
               If .CompareVersion(genmActionVersion.enmActionVersion_IsLessThan, 5, 4, 3, False) Then
                  If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "If (objAction.CompareVersion(genmActionVersion.enmActionVersion_IsLessThan, 5, 4, 3) -> RESULT is True)")
   
                  ' A new table object is created here, and every field is filled before it is
                  ' added, so a table is never registered half populated.
                  objTable = New CAction_BrowserTable
                  With objTable
                     .ColCaptions = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "Table_ColCaptions", "", True))
                     .TotalColCount = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "Table_TotalColCount", 0, True))
                     ' In this older layout, RequireColMatch defaults to True when absent. The
                     ' numbered layout below defaults it to False instead.
                     .RequireColMatch = CBool(ReadActionDetail(objActionDetailsBlnRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsBoolean, "Table_RequireColMatch", True, True))
                     .UseAllCols = CBool(ReadActionDetail(objActionDetailsBlnRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsBoolean, "Table_UseAllCols", True, True))
                     .RequiredColCount = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "Table_RequiredColCount", 0, True))
                     .PositionIndex = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "Table_PositionIndex", 0, True))
   
                     ' The older format has no stored values for IgnoreColCount or
                     ' AlwaysUsePosIndex, so both are set to False explicitly instead of being
                     ' read.
                     .IgnoreColCount = False
                     .AlwaysUsePosIndex = False
   
                     .ColSpecifier = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "Table_ColSpecifier", "", True))
                     .ClientLeft = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "Table_ClientLeft", 0, True))
                     .ClientTop = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "Table_ClientTop", 0, True))
                     .ClientWidth = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "Table_ClientWidth", 0, True))
                     .ClientHeight = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "Table_ClientHeight", 0, True))
                     .OffsetLeft = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "Table_OffsetLeft", 0, True))
                     .OffsetTop = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "Table_OffsetTop", 0, True))
                     .OffsetWidth = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "Table_OffsetWidth", 0, True))
                     .OffsetHeight = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "Table_OffsetHeight", 0, True))
                     .SrcIndex = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "Table_SrcIndex", 0, True))
                  End With
   
                  ' The finished table is attached to the action. From here on the local variable
                  ' is only a reference and is cleared in the cleanup block.
                  objAction.ParentTables.AddTable(objTable)
   
               End If
            End If
   
            ' From version 5.4.3, any number of browser tables are stored with a numeric suffix
            ' starting at 1. This block runs for any HTML action of that version, whether or not
            ' TreatAsTable is set.
            If (.CompareVersion(genmActionVersion.enmActionVersion_IsGreaterThanOrEqualTo, 5, 4, 3, False)) Then
               If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "If (objAction.CompareVersion(genmActionVersion.enmActionVersion_IsGreaterThanOrEqualTo, 5, 4, 3) -> RESULT is True)")
               blnMoreColCaptions = True
               intColCount = 0
   
               ' Worked example: if "Table_ColCaptions1" and "Table_ColCaptions2" exist but
               ' "Table_ColCaptions3" does not, two tables are added and the loop ends with
               ' intColCount at 3.
               While blnMoreColCaptions
   
                  intColCount = intColCount + 1
                  ' The flag is passed by reference, so this one read both fetches the caption and
                  ' reports whether it exists. Unlike the parent loops below, the value is kept
                  ' and used directly as ColCaptions.
                  strColCaption = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "Table_ColCaptions" & CStr(intColCount), "", blnMoreColCaptions))

                  ' The loop stops at the first missing caption number. Any later numbers, even if
                  ' they are stored, are never read, so the numbering must have no gaps.
                  If blnMoreColCaptions = False Then
                       Exit While
                  End If

                  ' Each pass builds its own table object, so every numbered set becomes a
                  ' separate entry in ParentTables.
                  objTable = New CAction_BrowserTable
                  ' in ActionVersion 5.4.8 we added new flag for creating Table data at runtime
                  With objTable
                     ' IgnoreColCount is only stored from action version 5.4.8 onward. Older
                     ' actions get False without a lookup.
                     If objAction.CompareVersion(genmActionVersion.enmActionVersion_IsGreaterThanOrEqualTo, 5, 4, 8, False) Then
                           .IgnoreColCount = CBool( _
                              ReadActionDetail( _
                                 objActionDetailsBlnRst, objScriptProjectDB, _
                                 lngAction_ID, genmActionDetailType.enmActionDetailType_IsBoolean, _
                                 "Table_IgnoreColCount", CBool(False), True))
                     Else
                           ' Setting False explicitly keeps the value fixed for older actions,
                           ' regardless of any default the table object might have.
                           .IgnoreColCount = False
                     End If

                     ' in ActionVersion 5.4.10, we added new flag for creating Table data at runtime
                     ' in Create mode look for the position
                     If objAction.CompareVersion(genmActionVersion.enmActionVersion_IsGreaterThanOrEqualTo, 5, 4, 10, False) Then
                        ' AlwaysUsePosIndex follows the same pattern from version 5.4.10, so an
                        ' action between 5.4.8 and 5.4.10 reads IgnoreColCount but not this flag.
                        .AlwaysUsePosIndex = _
                                 CBool( _
                                    ReadActionDetail( _
                                       objActionDetailsBlnRst, _
                                       objScriptProjectDB, _
                                       lngAction_ID, _
                                       genmActionDetailType.enmActionDetailType_IsBoolean, _
                                       "Table_AlwaysUsePosIndex", CBool(False), True))
                     Else
                        .AlwaysUsePosIndex = CBool(False)
                     End If

                     .ColCaptions = strColCaption
                     ' Every remaining table field uses the same numeric suffix as the caption
                     ' that opened this pass. For example, pass 2 reads "Table_TotalColCount2" and
                     ' "Table_SrcIndex2".
                     .TotalColCount = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "Table_TotalColCount" & CStr(intColCount), 0, True))
                     .RequireColMatch = CBool(ReadActionDetail(objActionDetailsBlnRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsBoolean, "Table_RequireColMatch" & CStr(intColCount), False, True))
                     .UseAllCols = CBool(ReadActionDetail(objActionDetailsBlnRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsBoolean, "Table_UseAllCols" & CStr(intColCount), True, True))
                     .RequiredColCount = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "Table_RequiredColCount" & CStr(intColCount), 0, True))
                     .PositionIndex = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "Table_PositionIndex" & CStr(intColCount), 0, True))
                     ' The row count and child-table cell position exist only in the numbered
                     ' layout; the pre-5.4.3 branch never sets them.
                     .TotalRowCount = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "Table_TotalRowCount" & CStr(intColCount), 0, True))
                     .ChildTableRowPos = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "Table_ChildTableRowPos" & CStr(intColCount), 0, True))
                     .ChildTableColPos = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "Table_ChildTableColPos" & CStr(intColCount), 0, True))
                     .ColSpecifier = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "Table_ColSpecifier" & CStr(intColCount), "", True))
                     .ClientLeft = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "Table_ClientLeft" & CStr(intColCount), 0, True))
                     .ClientTop = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "Table_ClientTop" & CStr(intColCount), 0, True))
                     .ClientWidth = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "Table_ClientWidth" & CStr(intColCount), 0, True))
                     .ClientHeight = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "Table_ClientHeight" & CStr(intColCount), 0, True))
                     .OffsetLeft = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "Table_OffsetLeft" & CStr(intColCount), 0, True))
                     .OffsetTop = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "Table_OffsetTop" & CStr(intColCount), 0, True))
                     .OffsetWidth = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "Table_OffsetWidth" & CStr(intColCount), 0, True))
                     .OffsetHeight = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "Table_OffsetHeight" & CStr(intColCount), 0, True))
                     .SrcIndex = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "Table_SrcIndex" & CStr(intColCount), 0, True))
                  End With
   
                  ' The table is added only after all of its fields are filled. The next pass then
                  ' replaces objTable with a new object.
                  objAction.ParentTables.AddTable(objTable)
               End While
            End If
   
         End If
   
         'Caption info
         .Caption = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "Caption", "", True))
         ' The caption and its check settings are read for every technology, not just the ones
         ' handled in the blocks around them.
         .CaptionCheckLen = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "CaptionCheckLen", 0, True))
         .CaptionCheckMode = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "CaptionCheckMode", 0, True))
   
   
         ' Windows-style technologies, and any action that targets a title bar whatever its
         ' technology, load the window class, root window, owner window and window offset
         ' properties.
         If .TargetTechnology = genmTechnology.enmTechnology_Windows OrElse _
            .TargetTechnology = genmTechnology.enmTechnology_UIA_Windows OrElse _
            .TargetTechnology = genmTechnology.enmTechnology_JavaAccessBridge OrElse _
            .TargetTechnology = genmTechnology.enmTechnology_Win32 OrElse _
            .TargetIsTitleBar Then
            ' These same property names are read again by the MSTSCAPI block below. If both blocks
            ' apply, the second read stores the same values.
            .ClassId = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "ClassId", "", True))
            .ClassName = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "ClassName", "", True))
            .RootCaption = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "RootCaption", "", True))
            .RootClassID = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "RootClassID", "", True))
            .RootClassName = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "RootClassName", "", True))
            .RootOwnerCaption = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "RootOwnerCaption", "", True))
            .RootOwnerClassID = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "RootOwnerClassID", "", True))
            .RootOwnerClassName = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "RootOwnerClassName", "", True))
            .WindowOffsetLeft = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "WindowOffsetLeft", 0, True))
            .WindowOffsetTop = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "WindowOffsetTop", 0, True))
            .WindowOffsetRight = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "WindowOffsetRight", 0, True))
            .WindowOffsetBottom = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "WindowOffsetBottom", 0, True))
   
            ' Parent windows are numbered from 1. The loop ends at the first ParentCaption number
            ' that does not exist.
            blnMoreColCaptions = True
            intColCount = 0
   
            While blnMoreColCaptions
               intColCount = intColCount + 1
               ' This call only checks whether the numbered caption exists, and its returned value
               ' is discarded. The caption is read again below with a fixed True flag, so only
               ' this probe can end the loop.
               ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "ParentCaption" & CStr(intColCount), "", blnMoreColCaptions)
   
               If blnMoreColCaptions = False Then
                    Exit While
               End If
   
               ' Worked example: with ParentCaption1 and ParentCaption2 stored, indexes 1 and 2
               ' receive caption, class ID, class name and the four edges, and the probe for index
               ' 3 ends the loop.
               .SetParentCaption(intColCount, CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "ParentCaption" & CStr(intColCount), "", True)))
               .SetParentClassID(intColCount, CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "ParentClassID" & CStr(intColCount), "", True)))
               .SetParentClassName(intColCount, CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "ParentClassName" & CStr(intColCount), "", True)))
               .SetParentLeft(intColCount, CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "ParentLeft" & CStr(intColCount), 0, True)))
               .SetParentTop(intColCount, CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "ParentTop" & CStr(intColCount), 0, True)))
               .SetParentRight(intColCount, CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "ParentRight" & CStr(intColCount), 0, True)))
               .SetParentBottom(intColCount, CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "ParentBottom" & CStr(intColCount), 0, True)))
            End While
         End If
   
         ' Win32 actions also pass the window block above. They then read a numbered chain of
         ' parent menu captions and match positions, stopping at the first missing caption number.
         If .TargetTechnology = genmTechnology.enmTechnology_Win32 Then
            'exit the loop once a value is not found
            blnMoreColCaptions = True
            intColCount = 0
   
            While blnMoreColCaptions
               intColCount = intColCount + 1
               ' This is the existence probe for the menu loop. As in the parent-window loop, the
               ' value is read again below once the entry is known to exist.
               ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "ParentMenuCaption" & CStr(intColCount), "", blnMoreColCaptions)
   
               If blnMoreColCaptions = False Then
                  Exit While
               End If
   
               .SetParentMenuCaption(intColCount, CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "ParentMenuCaption" & CStr(intColCount), "", True)))
               ' A missing match position for an existing menu caption falls back to 0.
               .SetParentMenuMatchPosition(intColCount, CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "ParentMenuMatchPosition" & CStr(intColCount), 0, True)))
            End While
         End If
   
         ' Only the four listed MSTSCAPI toolbar and input-element action types load window
         ' identity data. Other MSTSCAPI actions skip this block entirely.
         If .TargetTechnology = genmTechnology.enmTechnology_MSTSCAPI And _
            (.ActionType = genmAction.enmAction_MSTSCAPI_ToolBar_010 Or _
             .ActionType = genmAction.enmAction_MSTSCAPI_ToolBar_Button_005 Or _
             .ActionType = genmAction.enmAction_MSTSCAPI_ToolBar_Window_005 Or _
             .ActionType = genmAction.enmAction_MSTSCAPI_InputElement_THH_005) Then
            .ClassId = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "ClassId", "", True))
            .ClassName = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "ClassName", "", True))
            .RootCaption = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "RootCaption", "", True))
            .RootClassID = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "RootClassID", "", True))
            .RootClassName = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "RootClassName", "", True))
            .RootOwnerCaption = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "RootOwnerCaption", "", True))
            .RootOwnerClassID = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "RootOwnerClassID", "", True))
            .RootOwnerClassName = CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "RootOwnerClassName", "", True))
            .WindowOffsetLeft = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "WindowOffsetLeft", 0, True))
            .WindowOffsetTop = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "WindowOffsetTop", 0, True))
            .WindowOffsetRight = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "WindowOffsetRight", 0, True))
            .WindowOffsetBottom = CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "WindowOffsetBottom", 0, True))
   
            ' The same numbered parent-window scan as in the Windows block, with the same
            ' probe-then-read pattern and the same stopping rule.
            blnMoreColCaptions = True
            intColCount = 0
   
            While blnMoreColCaptions
               intColCount = intColCount + 1
               ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "ParentCaption" & CStr(intColCount), "", blnMoreColCaptions)
   
               If blnMoreColCaptions = False Then
                  Exit While
               End If
   
               .SetParentCaption(intColCount, CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "ParentCaption" & CStr(intColCount), "", True)))
               .SetParentClassID(intColCount, CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "ParentClassID" & CStr(intColCount), "", True)))
               .SetParentClassName(intColCount, CStr(ReadActionDetail(objActionDetailsStrRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsString, "ParentClassName" & CStr(intColCount), "", True)))
               .SetParentLeft(intColCount, CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "ParentLeft" & CStr(intColCount), 0, True)))
               .SetParentTop(intColCount, CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "ParentTop" & CStr(intColCount), 0, True)))
               .SetParentRight(intColCount, CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "ParentRight" & CStr(intColCount), 0, True)))
               .SetParentBottom(intColCount, CInt(ReadActionDetail(objActionDetailsLngRst, objScriptProjectDB, lngAction_ID, genmActionDetailType.enmActionDetailType_IsLong, "ParentBottom" & CStr(intColCount), 0, True)))
            End While
         End If
   
         'Read Extended properties
         If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Bef Reading STRING Extended properties")
         ' The string table is queried again, this time as a dynaset, to walk every row of the
         ' action in turn rather than look up names.
         strSQL = "SELECT * FROM ActionDetails_Str " & _
                   "WHERE ACTION_ID = " & lngAction_ID
         objValueRst = objScriptProjectDB.OpenRecordset(strSQL, RecordsetTypeEnum.dbOpenDynaset)
         With objValueRst
            ' On an empty recordset BOF is True, so MoveFirst is skipped, and because EOF is also
            ' True the loop body never runs.
            If Not .BOF Then .MoveFirst()
            While Not .EOF
               ' Only rows whose EXTENDED column is true become extended properties. Rows already
               ' handled by the named reads above are left out unless they are flagged.
               If CBool(.Fields("EXTENDED").Value) Then
                  ' The property is created with the data type of the table it came from, here
                  ' String, before its value is set.
                  objAction.ExtProp.CreateProperty(CStr(.Fields("PROPERTY_NAME").Value), genmPropertyDataType.enmPropertyDataType_IsString)
                  objAction.ExtProp.SetValue(CStr(.Fields("PROPERTY_NAME").Value), .Fields("VALUE").Value)
               End If
               .MoveNext()
            End While
         End With
         ' The recordset is closed straight away so the same variable can hold the next table's
         ' recordset. This also means the cleanup block finds nothing left open on success.
         If Not objValueRst Is Nothing Then
            objValueRst.Close()
            objValueRst = Nothing
         End If
         If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Aft Reading STRING Extended properties")
   
         If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Bef Calling -> objAction.ExtProp.RebuildProperty()")
         ' RebuildProperty runs after only the string extended properties have been added. The
         ' boolean, double, long and image ones are added after this call.
         objAction.ExtProp.RebuildProperty()
         If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Aft Calling -> objAction.ExtProp.RebuildProperty()")
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Bef Reading BOOLEAN Extended properties")
         End If
         strSQL = "SELECT * FROM ActionDetails_Bln " & _
                   "WHERE ACTION_ID = " & lngAction_ID
         ' The boolean pass mirrors the string pass, creating each flagged row as a Boolean
         ' property.
         objValueRst = objScriptProjectDB.OpenRecordset(strSQL, RecordsetTypeEnum.dbOpenDynaset)
         With objValueRst
            If Not .BOF Then .MoveFirst()
            While Not .EOF
               If CBool(.Fields("EXTENDED").Value) Then
                  objAction.ExtProp.CreateProperty(CStr(.Fields("PROPERTY_NAME").Value), genmPropertyDataType.enmPropertyDataType_IsBoolean)
                  objAction.ExtProp.SetValue(CStr(.Fields("PROPERTY_NAME").Value), .Fields("VALUE").Value)
               End If
               .MoveNext()
            End While
         End With
         If Not objValueRst Is Nothing Then
            objValueRst.Close()
            objValueRst = Nothing
         End If
         If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Aft Reading BOOLEAN Extended properties")
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Bef Reading DOUBLE Extended properties")
         End If
         strSQL = "SELECT * FROM ActionDetails_Dbl " & _
                   "WHERE ACTION_ID = " & lngAction_ID
         ' The double pass mirrors the others, typing each flagged row as Double.
         objValueRst = objScriptProjectDB.OpenRecordset(strSQL, RecordsetTypeEnum.dbOpenDynaset)
         With objValueRst
            If Not .BOF Then .MoveFirst()
            While Not .EOF
               If CBool(.Fields("EXTENDED").Value) Then
                  objAction.ExtProp.CreateProperty(CStr(.Fields("PROPERTY_NAME").Value), genmPropertyDataType.enmPropertyDataType_IsDouble)
                  objAction.ExtProp.SetValue(CStr(.Fields("PROPERTY_NAME").Value), .Fields("VALUE").Value)
               End If
               .MoveNext()
            End While
         End With
         If Not objValueRst Is Nothing Then
            objValueRst.Close()
            objValueRst = Nothing
         End If
         If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Aft Reading DOUBLE Extended properties")
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Bef Reading LONG Extended properties")
         End If
         strSQL = "SELECT * FROM ActionDetails_Lng " & _
                   "WHERE ACTION_ID = " & lngAction_ID
         ' The long pass is the last of the four typed passes through objValueRst.
         objValueRst = objScriptProjectDB.OpenRecordset(strSQL, RecordsetTypeEnum.dbOpenDynaset)
         With objValueRst
            If Not .BOF Then .MoveFirst()
            While Not .EOF
               If CBool(.Fields("EXTENDED").Value) Then
                  objAction.ExtProp.CreateProperty(CStr(.Fields("PROPERTY_NAME").Value), genmPropertyDataType.enmPropertyDataType_IsLong)
                  objAction.ExtProp.SetValue(CStr(.Fields("PROPERTY_NAME").Value), .Fields("VALUE").Value)
               End If
               .MoveNext()
            End While
         End With
         If Not objValueRst Is Nothing Then
            objValueRst.Close()
            objValueRst = Nothing
         End If
         If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Aft Reading LONG Extended properties")
   
         ' The image table is optional, so it is opened only if the helper reports that it exists.
         ' Otherwise objActionDetailsImgRst stays Nothing and the block below is skipped.
         If mobjAccessDatabaseHelper.TableExists(objScriptProjectDB, "ActionDetails_Img") Then
            strSQL = "SELECT * FROM ActionDetails_Img " & _
                      "WHERE ACTION_ID = " & lngAction_ID
            objActionDetailsImgRst = objScriptProjectDB.OpenRecordset(strSQL, RecordsetTypeEnum.dbOpenSnapshot)
         End If
         ' This check keeps a database without an image table from reaching the loop that reads
         ' the recordset.
         If Not objActionDetailsImgRst Is Nothing Then
            With objActionDetailsImgRst
               If Not .BOF Then .MoveFirst()
               While Not .EOF
                  If CBool(.Fields("EXTENDED").Value) Then
                     objAction.ExtProp.CreateProperty(CStr(.Fields("PROPERTY_NAME").Value), genmPropertyDataType.enmPropertyDataType_IsImage)
                     ' The helper reads the picture from the recordset's current row, so it has to
                     ' be called before MoveNext. The picture is then passed to SetValue with an
                     ' extra True argument, unlike the other typed passes.
                     Dim objImage As stdole.StdPicture = mobjAccessDatabaseHelper.ReadImageProperty(objActionDetailsImgRst, True)
                     objAction.ExtProp.SetValue(CStr(.Fields("PROPERTY_NAME").Value), objImage, True)
                     objImage = Nothing
                  End If
                  .MoveNext()
               End While
            End With
            ' Closing here on success means the cleanup block finds the image recordset already
            ' cleared.
            If Not objActionDetailsImgRst Is Nothing Then
               objActionDetailsImgRst.Close()
               objActionDetailsImgRst = Nothing
            End If
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Aft Reading IMG Extended properties")
         End If
   
      End With
   
      ' The result becomes True only once every read above has finished. Errors that resume at the
      ' next statement do not stop this line from being reached.
      ReadActionDetails = True
   
   ' The cleanup block is reached on success and from the error handler. Each recordset is closed
   ' only if it is still set, so recordsets already closed and cleared above are skipped.
   SkipErrHandler:
      objTable = Nothing
      If Not objValueRst Is Nothing Then
         objValueRst.Close()
         objValueRst = Nothing
      End If
      If Not objActionDetailsBlnRst Is Nothing Then
         objActionDetailsBlnRst.Close()
         objActionDetailsBlnRst = Nothing
      End If
      If Not objActionDetailsDblRst Is Nothing Then
         objActionDetailsDblRst.Close()
         objActionDetailsDblRst = Nothing
      End If
      If Not objActionDetailsLngRst Is Nothing Then
         objActionDetailsLngRst.Close()
         objActionDetailsLngRst = Nothing
      End If
      If Not objActionDetailsStrRst Is Nothing Then
         objActionDetailsStrRst.Close()
         objActionDetailsStrRst = Nothing
      End If
      If Not objActionDetailsImgRst Is Nothing Then
         objActionDetailsImgRst.Close()
         objActionDetailsImgRst = Nothing
      End If
      ' Errors are suppressed only after all closes have been attempted, just before the function
      ' returns.
      On Error Resume Next
   
      Exit Function
   ' The error number and description are saved first, so they are still available for tracing and
   ' for the FTError event after the Select runs.
   ErrHandler:
      lngErrNumber = Err.Number
      strErrDescription = Err.Description
      Select Case lngErrNumber
         ' Errors 3420 and 94 are treated as harmless for a single read. Execution resumes at the
         ' statement after the one that failed, so the remaining properties still load and the
         ' result can still end True.
         Case 3420 'Object invalid or no longer set
           Resume Next
         Case 94 'Invalid use of null
            Resume Next
         ' These three DAO error numbers end the load quietly, with no trace or event. The
         ' function returns False after the cleanup block closes any open recordsets.
         Case 3024, 3044, 3078
            ReadActionDetails = False
            GoTo SkipErrHandler
         ' Any other error is traced when tracing is on and reported through the FTError event.
         ' The recordsets are then closed, and the function returns False because the success line
         ' was never reached.
         Case Else
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription)
            RaiseEvent FTError(Err.Description, System.Reflection.MethodBase.GetCurrentMethod.ToString(), lngErrNumber, 48)
            GoTo SkipErrHandler
      End Select
   
      Exit Function
   End Function
End Class
