Imports Microsoft.Win32
Imports System.Collections.DictionaryBase
Imports System.IO
Imports System.Xml.Serialization
Imports GalvoTra
Imports FTEncryption.CEncryption
Imports DAO.DBEngine
Imports System.Math
Imports LansaVik
Imports FTWin32.CWin32Helper

Partial Public Class CScriptProject

#Region " Private variable declarations... "

    ' EA-1205:

#End Region

#Region " Public events... "

#End Region

#Region " Public methods..."
    Public Function IsMoveDownAllowed() As Boolean
        On Error GoTo ProcError
        '========================================================================================
        ' Description: Returns True if the current action selection can be moved down safely.
        '
        ' Parameters: None
        ' Returns: Boolean
        '========================================================================================

        Dim intErrNumber As Integer
        Dim strErrDescription As String

        ' Defaults to False so every early exit and the error path report "not allowed".
        IsMoveDownAllowed = False

        With CurrentTask
            If .GetTotalSelectedActionCount(True) = 0 Then Exit Function                      ' No Actions selected
            ' Actions are numbered from 1 to ActionCount, so this is the last action.
            If .Action(.ActionCount).Selected Then Exit Function                        ' Last Action in current Task is selected
            If Not .SelectedActionsAreContiguous Then Exit Function                     ' Selected Actions are not Contiguous (not allowed for Move Down)
            ' The last selected index must be below ActionCount - 1, so the index + 1 lookups
            ' below always name an existing action.
            If .GetLastSelectedAction(True, -1) >= .ActionCount - 1 Then Exit Function              ' Last Selected Action is last Action

            'Code to handle Move restriction on Partial IF, LOOP or MOUSEBUTTON blocks

            If SelectionContainsPartialIfAction_MoveDown(0) _
            Or SelectionContainsPartialLoopAction_MoveDown(0) Then
                ' A selection that is partial in an If or Loop block takes this branch only, so
                ' the mouse button rules are not consulted even if it is also partial in a mouse
                ' button block. Or, not OrElse, evaluates both checks. Moving down past an action
                ' that closes a block (EndLoop, Else, EndIf, WaitMouseButtonUp) is refused.
                Select Case CurrentTask.Action(.GetLastSelectedAction(True, -1) + 1).ActionType
                    Case genmAction.EndLoop_, _
                        genmAction.Else_, _
                        genmAction.EndIf_, _
                        genmAction.WaitMouseButtonUp_
                        Exit Function

                    Case Else
                        IsMoveDownAllowed = True
                End Select

                'Partial MOUSEBUTTON block
            ElseIf SelectionContainsPartialMouseButtonAction_MoveDown(0) Then
                'Check if MOVEDOWN OF ACTIONS IS allowed in Mouse Button blocks.
                If MoveDownWillBreakMouseButtonBlockRules() Then Exit Function
                ' The same closing actions are refused, plus BeginMouseButton, so the selection
                ' cannot pass into the start of another mouse button block; If_ and Loop_ below
                ' are accepted like any other type.
                Select Case CurrentTask.Action(.GetLastSelectedAction(True, -1) + 1).ActionType
                    Case genmAction.EndLoop_, _
                        genmAction.Else_, _
                        genmAction.EndIf_, _
                        genmAction.BeginMouseButton_, _
                        genmAction.WaitMouseButtonUp_
                        Exit Function
                    Case genmAction.If_, _
                        genmAction.Loop_
                        IsMoveDownAllowed = True

                    Case Else
                        IsMoveDownAllowed = True

                End Select

            Else
                ' Not part of any partial block: a contiguous selection that passed the checks
                ' above may move.
                IsMoveDownAllowed = True

            End If
        End With

ExitProc:
        On Error Resume Next
        Exit Function

ProcError:
        ' Errors are traced only, never raised; the caller gets the value set so far, which is
        ' False unless a branch already set True.
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If
        GoTo ExitProc
    End Function

    Public Function IsMoveUpAllowed() As Boolean
        '========================================================================================
        ' Description: Returns True if the current action selection can be moved up safely.
        '
        ' Parameters: None
        ' Returns: Boolean
        '========================================================================================

        On Error GoTo ProcError

        Dim intErrNumber As Integer
        Dim strErrDescription As String

        IsMoveUpAllowed = False

        With CurrentTask
            'Check whether current selection is valid.
            If .GetTotalSelectedActionCount(True) = 0 Then Exit Function                      ' No Actions selected
            If Not .SelectedActionsAreContiguous Then Exit Function                     ' Selected Actions are not Contiguous (not allowed for Move Up)
            ' Actions are numbered from 1, so once the first selected index is above 1 the index -
            ' 1 lookups below always name an existing action.
            If .GetFirstSelectedAction(True, -1) = 1 Then Exit Function                             ' First Selected Action is Action #1

            'Code to handle Move restriction on Partial IF, LOOP or MOUSEBUTTON blocks

            If SelectionContainsPartialIfAction_MoveUp(0) _
            Or SelectionContainsPartialLoopAction_MoveUp(0) Then
                ' As in Move Down, partial If or Loop selections take this branch and skip the
                ' mouse button rules. Moving up past an action that opens a block (If, Loop, Else,
                ' BeginMouseButton) is refused; EndIf and ElseIf above are accepted like any other
                ' type.
                Select Case CurrentTask.Action(.GetFirstSelectedAction(True, -1) - 1).ActionType
                    Case genmAction.Else_, _
                        genmAction.If_, _
                        genmAction.Loop_, _
                        genmAction.BeginMouseButton_
                        Exit Function
                    Case genmAction.EndIf_, _
                        genmAction.ElseIf_
                        IsMoveUpAllowed = True

                    Case Else
                        IsMoveUpAllowed = True
                End Select

                'Partial MOUSEBUTTON block
            ElseIf SelectionContainsPartialMouseButtonAction_MoveUp(0) Then
                'Check if MOVEUP OF ACTIONS IS allowed in Mouse Button blocks.
                If MoveUpWillBreakMouseButtonBlockRules() Then Exit Function
                ' Also refuses WaitMouseButtonUp above the selection; EndIf and EndLoop are
                ' accepted like any other type.
                Select Case CurrentTask.Action(.GetFirstSelectedAction(True, -1) - 1).ActionType
                    Case genmAction.Else_, _
                        genmAction.If_, _
                        genmAction.Loop_, _
                        genmAction.BeginMouseButton_, _
                        genmAction.WaitMouseButtonUp_
                        Exit Function
                    Case genmAction.EndIf_, _
                        genmAction.EndLoop_
                        IsMoveUpAllowed = True
                    Case Else
                        IsMoveUpAllowed = True

                End Select

            Else
                ' Not part of any partial block: a contiguous selection that passed the checks
                ' above may move.
                IsMoveUpAllowed = True

            End If
        End With

ExitProc:
        On Error Resume Next
        Exit Function

ProcError:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If
        GoTo ExitProc
    End Function

    Public Function IsPartOfExtendedVariable(ByVal strVariableName As String) As Boolean
        '========================================================================================
        ' Parameters: strVariableName
        ' Returns: Boolean
        '========================================================================================
        On Error GoTo ProcError

        Dim intErrNumber As Integer
        Dim strErrDescription As String

        ' InStr gives the 1-based position of the hyphen or 0, and any nonzero value converts to
        ' True. A hyphen anywhere counts, including the first or last character; Nothing or an
        ' empty name gives 0 and so False.
        If InStr(strVariableName, "-") Then
            IsPartOfExtendedVariable = True
        Else
            IsPartOfExtendedVariable = False
        End If

ExitProc:
        On Error Resume Next
        Exit Function

ProcError:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If
        GoTo ExitProc
    End Function

    'EA-1267
    Public Function IsPasteAllowed() As Boolean
        '==========================================================================================
        ' Description:  Returns True if the clipboard contents can be safely pasted.
        '==========================================================================================

        Dim objActionDefs As CActionDefs = Nothing
        On Error GoTo ProcError

        IsPasteAllowed = False

        Dim intErrNumber As Integer
        Dim strErrDescription As String

        ' If mobjClipboard itself is Nothing, this access fails and the error handler returns
        ' False.
        If mobjClipboard.StartupTask Is Nothing Then Exit Function
        '                Exit if there is no clipboard data
        If mobjClipboard.StartupTask.ActionCount <= 0 Then Exit Function

        objActionDefs = New CActionDefs

        If CurrentTask.TaskType <> genmTaskType.ScriptTask Then
            '                Not inside a Script Task then check if the copied action is
            '                allowed outside of the mouse sequence.
            For Each objAction As CAction In mobjClipboard.StartupTask
                ' One copied action that is not allowed outside a mouse sequence refuses the whole
                ' paste.
                If Not objActionDefs(objAction.ActionType).AllowOutsideMouseSeq Then Exit Function
            Next objAction
            IsPasteAllowed = True
            Exit Function
        Else
            'Inside a Script Task, check if the copied action is allowed inside 
            'of the mouse sequence.
            Dim intPtr As Integer

            For Each objAction As CAction In mobjClipboard.StartupTask
                If Not objActionDefs(objAction.ActionType).AllowInMouseSeq Then Exit Function

                'If Pasting a Returnvalue ExtendedProperty from an ACT_VARIABLE action  
                'then check if the PasteInPosition is of type ACT_PARAMIS.
                If objAction.ActionType = genmAction.Variable_ Then
                    ' Inside a Script Task any Variable_ action whose MENUTYPE property is Paste_
                    ' refuses the whole paste; the paste position is not examined.
                    If CType(objAction.ExtProp.Value("MENUTYPE"), genmMenuType) = genmMenuType.Paste_ Then Exit Function
                End If
            Next objAction

            'Now start with the Current Action id in the Script Display and search 
            'for 'MOUSEBUTTON' condition.
            For intPtr = CurrentTask.ActionPointer To 1 Step -1
                Select Case CurrentTask.Action(intPtr).ActionType
                    Case genmAction.WaitMouseButtonUp_    'Outside Mouse Sequence.
                        Exit For

                    ' The scan does not stop after a BeginMouseButton; each one met repeats the
                    ' same AllowInMouseButton test on every copied action, so the result is
                    ' unchanged.
                    Case genmAction.BeginMouseButton_     'Inside Mouse Sequence.
                        For Each objAction As CAction In mobjClipboard.StartupTask
                            If Not objActionDefs.Item(objAction.ActionType).AllowInMouseButton Then Exit Function
                        Next objAction
                End Select
            Next intPtr
            IsPasteAllowed = True
            Exit Function
        End If

ExitProc:
        On Error Resume Next
        objActionDefs = Nothing
        Exit Function

ProcError:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If
        GoTo ExitProc
    End Function

    'EA-1577 - Move Down delivered multiple incorrect msgs, several attempts to move down was required.
    Public Function MoveDownWillBreakMouseButtonBlockRules() As Boolean
        '==================================================================================================
        ' Summary: Check to see if the current selection can be moved down without breaking
        '              the following rules for allowable contents within a mouse button sequence:
        ' Requirements:
        '      a) Validate SELECTED and contiguous Actions
        '      b) Only those actions that are allowed within a mouse button block can appear within 
        '          the scope of the mouse button block.
        '      c) Exception - an action can be moved BELOW the CLICK_MOUSEBUTTON (or WAIT_MOUSEBUTTON)
        '          that ENDS the mouse button block.
        ' Parameters: None
        ' Returns: Boolean
        '==================================================================================================
        'To set the error Handler
        On Error GoTo ProcError
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.Blue)
            End If
        End If

        ' False is also the result when nothing from 1 to ActionCount - 1 is selected and on any
        ' error, so an error lets IsMoveDownAllowed go on as though the rules hold.
        MoveDownWillBreakMouseButtonBlockRules = False
        Dim objActionDefs As New CActionDefs
        'EA-1577:
        Dim objAction As CAction = Nothing
        Dim intErrNumber As Integer
        Dim strErrDescription As String

        With CurrentTask
            'Check the actionID one by one That has been selected to Move its BELOW action
            'In a top down manner. 
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, ".ActionCount = " & .ActionCount.ToString, 0, 5, False, genmTraceLineColor.Black, True, False)
                End If
            End If
            ' EA-1039:Validate the selected actions and check the action BELOW the  selected action.
            For intActionPtr As Integer = .ActionCount - 1 To 1 Step -1
                objAction = .Action(intActionPtr)
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "intActionPtr = " & intActionPtr.ToString & " -> objAction.ActionType = " & objAction.ActionTypeAsString, 0, 5, False, genmTraceLineColor.Black, True, False)
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "  objAction.Selected = " & objAction.Selected.ToString, 0, 5, False, genmTraceLineColor.Black, True, False)
                    End If
                End If
                If objAction.Selected Then
                    ' EA-1039:If this is the last Action in the task then we are not moving down 
                    If intActionPtr = .ActionCount - 1 Then
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "No Actions below the current selection.", 0, 5, False, genmTraceLineColor.Black, True, False)
                            End If
                        End If
                        'EA-1577:Means if another row is selected and moved down, then it breaks the block.
                        MoveDownWillBreakMouseButtonBlockRules = True
                        GoTo ExitProc
                    End If
                    ' EA-1039 : Check whether the Action BELOW the selection is allowed in
                    'Mouse Button Block. 
                    If Not objActionDefs.Item(.Action(intActionPtr + 1).ActionType).AllowInMouseButton Then
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Action BELOW Selection is NOT allowed in 'Mouse Button' block!", 0, 5, False, genmTraceLineColor.Black, True, False)
                            End If
                        End If
                        'EA-1577:
                        MoveDownWillBreakMouseButtonBlockRules = True
                        GoTo ExitProc
                    Else
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Action BELOW Selection is ALLOWED in 'Mouse Button' block!", 0, 5, False, genmTraceLineColor.Black, True, False)
                            End If
                        End If
                        ' The lowest selected action has decided, so higher selected actions are
                        ' not checked.
                        GoTo ExitProc
                    End If
                End If

            Next intActionPtr
        End With

ExitProc:
        On Error Resume Next
        objActionDefs = Nothing
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.Blue)
            End If
        End If

        Exit Function

ProcError:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If
        GoTo ExitProc

    End Function 'MoveDownWillBreakMouseButtonBlockRules

    Public Function MoveUpWillBreakMouseButtonBlockRules() As Boolean
        '==================================================================================================
        ' Summary: Check to see if the current selection can be moved up without breaking
        '              the following rules for allowable contents within a mouse button sequence:
        ' Requirements:
        '      a) Validate SELECTED and contiguous Actions
        '      b) Only those actions that are allowed within a mouse button block can appear within 
        '          the scope of the mouse button block.
        '      c) Exception - an action can be moved ABOVE the CLICK_MOUSEBUTTON (or WAIT_MOUSEBUTTON)
        '          that BEGINS the mouse button block.
        ' Parameters: None
        ' Returns: Boolean
        '==================================================================================================
        'To set the error Handler
        On Error GoTo ProcError
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.Blue)
            End If
        End If

        ' False is also the result when nothing is selected and on any error, which
        ' IsMoveUpAllowed reads as "will not break".
        MoveUpWillBreakMouseButtonBlockRules = False
        Dim objActionDefs As New CActionDefs
        'EA-1577:
        Dim objAction As CAction = Nothing
        Dim intErrNumber As Integer
        Dim strErrDescription As String

        With CurrentTask
            'Get the Position of the First action which has been selected to be moved up in the action hierarchy
            'And Check whether it is the First Action in the Task which can not be moved up
            Dim intSelectedActionId As Integer
            intSelectedActionId = 0
            ' The counter assumes For Each yields actions in the same order as .Action(n),
            ' starting at 1. The first selected action met, the top of the selection, decides.
            For Each objAction In CurrentTask
                intSelectedActionId = intSelectedActionId + 1
                If objAction.Selected Then
                    'If this is the First Action in the task then we are not moving up 
                    If intSelectedActionId = 1 Then
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "No Actions above the current selection.", 0, 5, False, genmTraceLineColor.Black, True, False)
                            End If
                        End If
                        'EA-1577:
                        MoveUpWillBreakMouseButtonBlockRules = True
                        GoTo ExitProc
                    End If
                    ' EA-1039 : Check whether the Action ABOVE the  selection is allowed in
                    'Mouse Button Block. 
                    If Not objActionDefs.Item(.Action(intSelectedActionId - 1).ActionType).AllowInMouseButton Then
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Action ABOVE Selection is NOT allowed in 'Mouse Button' block!", 0, 5, False, genmTraceLineColor.Black, True, False)
                            End If
                        End If
                        'EA-1577:
                        MoveUpWillBreakMouseButtonBlockRules = True
                        GoTo ExitProc
                    Else
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Action ABOVE Selection is ALLOWED in 'Mouse Button' block!", 0, 5, False, genmTraceLineColor.Black, True, False)
                            End If
                        End If
                        GoTo ExitProc
                    End If
                End If
            Next
        End With 'With Me.CurrentTask'

ExitProc:
        On Error Resume Next
        objActionDefs = Nothing
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.Blue)
            End If
        End If

        Exit Function

ProcError:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
            End If
        End If
        GoTo ExitProc

    End Function 'MoveUpWillBreakMouseButtonBlockRules

    ''' <summary>
    ''' Loads one integration package: its Objects row, then its buttons, each button's target info,
    ''' actions and menu items, and each menu item's actions. Returns True when loading completes or
    ''' when no package row exists.
    ''' </summary>
    Public Function ReadIntegrationPkg(ByRef objScriptProjectDB As DAO.Database) As Boolean
        '===================================================================================================================
        ' Returns: Boolean
        '===================================================================================================================
        Dim recObjectInfo As DAO.Recordset = Nothing
        Dim recPkgBtnInfo As DAO.Recordset = Nothing
        Dim recTargetAppInfo As DAO.Recordset = Nothing
        Dim recActionInfo As DAO.Recordset = Nothing
        Dim recMenuItemInfo As DAO.Recordset = Nothing
        Dim strSQL As String = String.Empty
        Dim objPkgBtn As CPackage_Button = Nothing
        Dim objAction As CPackage_Action = Nothing
        Dim objMenuItem As CPackage_MenuItem = Nothing

        On Error GoTo ProcError

        ReadIntegrationPkg = False

        Dim intErrNumber As Integer
        Dim strErrDescription As String

        'Load the project into the Package
        If objScriptProjectDB Is Nothing Then Exit Function
        ' EA-1069 Start changes.
        strSQL = "SELECT * FROM Objects " & _
                  "WHERE OBJECT_TYPE = " & CInt(genmObjectType.IntegrationPkg)

        recObjectInfo = objScriptProjectDB.OpenRecordset(strSQL, DAO.RecordsetTypeEnum.dbOpenDynaset)

        With recObjectInfo
            'Chk if there is no data in the recordset.
            'EA-1586 & EA-1605:
            If mobjAccessDatabaseHelper.IsEmptyRecordset(recObjectInfo) Then

            Else
                ' Assigning a new package moves the WithEvents handlers to it; the previous
                ' package no longer raises handled events.
                mobjIntegrationPkg = New CPackage_IntegrationPackage
                mobjIntegrationPkg.Diagnostics = mobjDiagnostics
                ' EA-1055: Start changes.
                mobjIntegrationPkg.GUID = CStr(.Fields("GUID").Value)
                ' The package is given this project's CDirty instance, so both report changes to
                ' the same tracker.
                mobjIntegrationPkg.Dirty = mobjDirty
                ReadIntegrationPkgProperties(objScriptProjectDB, mobjIntegrationPkg)

                'Get all the Buttons for the Pkg
                strSQL = "SELECT * " & _
                         "FROM Object_Property_Str " & _
                         "WHERE PROPERTY_NAME = 'PKG_BTN_PARENT_GUID' " & _
                            "AND VALUE = '" & mobjFTWin32.FormatForSQL(mobjIntegrationPkg.GUID) & "'"
                ' EA-1069 End changes.

                recPkgBtnInfo = objScriptProjectDB.OpenRecordset(strSQL, DAO.RecordsetTypeEnum.dbOpenDynaset)

                With recPkgBtnInfo
                    '   Chk if there is no data in the recordset.
                    If mobjAccessDatabaseHelper.IsEmptyRecordset(recPkgBtnInfo) Then
                        ' With no button rows the new package without buttons is kept and the call
                        ' returns True.
                        ReadIntegrationPkg = True
                        GoTo ExitProc
                    Else
                        .MoveFirst()
                        Do While Not .EOF
                            objPkgBtn = New CPackage_Button
                            objPkgBtn.GUID = CStr(.Fields("GUID").Value)
                            ReadPkgBtnProperties(objScriptProjectDB, objPkgBtn)

                            strSQL = "SELECT * " & _
                                         "FROM Object_Property_Str " & _
                                         "WHERE PROPERTY_NAME = 'PKG_TARGETINFO_PARENT_GUID' " & _
                                "AND VALUE = '" & mobjFTWin32.FormatForSQL(objPkgBtn.GUID) & "'"
                            recTargetAppInfo = objScriptProjectDB.OpenRecordset(strSQL, DAO.RecordsetTypeEnum.dbOpenDynaset)
                            With recTargetAppInfo
                                'Chk if there is no data in the recordset.
                                If mobjAccessDatabaseHelper.IsEmptyRecordset(recTargetAppInfo) Then
                                Else
                                    ' Only the first matching target info row is read; each button
                                    ' holds a single TargetAppInfo.
                                    objPkgBtn.TargetAppInfo.GUID = CStr(.Fields("GUID").Value)
                                    ReadPkgTargetInfoProperties(objScriptProjectDB, objPkgBtn.TargetAppInfo)
                                End If
                                .Close()
                            End With  'With recTargetAppInfo

                            'EA-1077
                            strSQL = "SELECT * " & _
                                         "FROM Object_Property_Str " & _
                                         "WHERE PROPERTY_NAME = 'PKG_ACTION_PARENT_GUID' " & _
                                                   "AND VALUE = '" & mobjFTWin32.FormatForSQL(objPkgBtn.GUID) & "'"
                            ' This recordset is closed before the menu item loop reopens
                            ' recActionInfo for each menu item's actions.
                            recActionInfo = objScriptProjectDB.OpenRecordset(strSQL, DAO.RecordsetTypeEnum.dbOpenDynaset)
                            With recActionInfo
                                'Chk if there is no data in the recordset.
                                If mobjAccessDatabaseHelper.IsEmptyRecordset(recActionInfo) Then
                                Else
                                    .MoveFirst()
                                    Do While Not .EOF
                                        objAction = New CPackage_Action
                                        objAction.GUID = CStr(.Fields("GUID").Value)
                                        ReadPkgActionProperties(objScriptProjectDB, objAction)
                                        'Add the Action to the Button's PackageAction collection.
                                        objPkgBtn.PackageActions.AddPackageAction(objAction)
                                        .MoveNext()
                                    Loop
                                End If
                                .Close()
                            End With  'With recActionInfo
                            'EA-1077
                            strSQL = "SELECT * " & _
                                         "FROM Object_Property_Str " & _
                                         "WHERE PROPERTY_NAME = 'PKG_MENUITEM_PARENT_GUID' " & _
                                                      "AND VALUE = '" & mobjFTWin32.FormatForSQL(objPkgBtn.GUID) & "'"
                            recMenuItemInfo = objScriptProjectDB.OpenRecordset(strSQL, DAO.RecordsetTypeEnum.dbOpenDynaset)
                            With recMenuItemInfo
                                'Chk if there is no data in the recordset.
                                If mobjAccessDatabaseHelper.IsEmptyRecordset(recMenuItemInfo) Then
                                Else
                                    .MoveFirst()
                                    Do While Not .EOF
                                        objMenuItem = New CPackage_MenuItem
                                        objMenuItem.GUID = CStr(.Fields("GUID").Value)
                                        ReadPkgMenuItemProperties(objScriptProjectDB, objMenuItem)
                                        'EA-1053
                                        'Reading Pkg_Actions for Menu Item.
                                        strSQL = "SELECT * " &
                                         "FROM Object_Property_Str " &
                                         "WHERE PROPERTY_NAME = 'PKG_ACTION_PARENT_GUID' " &
                                                   "AND VALUE = '" & mobjFTWin32.FormatForSQL(objMenuItem.GUID) & "'"
                                        ' recActionInfo is reused for every menu item; each
                                        ' instance is closed before the next menu item opens a new
                                        ' one.
                                        recActionInfo = objScriptProjectDB.OpenRecordset(strSQL, DAO.RecordsetTypeEnum.dbOpenDynaset)
                                        With recActionInfo
                                            'Chk if there is no data in the recordset.
                                            If mobjAccessDatabaseHelper.IsEmptyRecordset(recActionInfo) Then
                                            Else
                                                .MoveFirst()
                                                Do While Not .EOF
                                                    objAction = New CPackage_Action
                                                    objAction.GUID = CStr(.Fields("GUID").Value)

                                                    'Read in the Action Properties
                                                    ReadPkgActionProperties(objScriptProjectDB, objAction)

                                                    objMenuItem.PackageActions.AddPackageAction(objAction)
                                                    .MoveNext()
                                                Loop
                                            End If
                                            .Close()
                                        End With  'With recActionInfo

                                        objPkgBtn.MenuItems.AddMenuItem(objMenuItem, True)
                                        .MoveNext()
                                    Loop
                                End If

                                .Close()
                            End With  'With recMenuItemInfo

                            mobjIntegrationPkg.PackageButtons.AddButton(objPkgBtn, False)
                            .MoveNext()
                        Loop
                        .Close()
                    End If
                End With    'With recPkgBtnInfo
            End If
        End With    'With recObjectInfo

        ' Reached when the button loop completes or when no package row was found.
        ReadIntegrationPkg = True

ExitProc:
        objMenuItem = Nothing
        objAction = Nothing
        objPkgBtn = Nothing
        If Not recMenuItemInfo Is Nothing Then
            recMenuItemInfo.Close()
            recMenuItemInfo = Nothing
        End If

        If Not recActionInfo Is Nothing Then
            recActionInfo.Close()
            recActionInfo = Nothing
        End If
        If Not recTargetAppInfo Is Nothing Then
            recTargetAppInfo.Close()
            recTargetAppInfo = Nothing
        End If

        If Not recPkgBtnInfo Is Nothing Then
            recPkgBtnInfo.Close()
            recPkgBtnInfo = Nothing
        End If
        If Not recObjectInfo Is Nothing Then
            recObjectInfo.Close()
            recObjectInfo = Nothing
        End If
        ' On Error Resume Next comes only after the Close calls above, so a Close on a recordset
        ' already closed inside the loops still goes to ProcError, where code 3420 is resumed.
        On Error Resume Next
        Exit Function

ProcError:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        Select Case intErrNumber
            ' Codes 3265, 3420 and 94 skip only the failing statement and loading goes on, so the
            ' call can return True with some GUIDs or properties left unset.
            Case 3265   'Invalid Field Name
                Resume Next
            Case 3420   'Invalid Object reference
                Resume Next
            Case 94     'Invalid Null useage
                Resume Next
            ' Database file, path or table errors return False quietly: they are not traced and
            ' FTError is not raised.
            Case 3024   'Cannot find database file
                ReadIntegrationPkg = False
                GoTo ExitProc
            Case 3044   'Path not found
                ReadIntegrationPkg = False
                GoTo ExitProc
            Case 3078   'Table not found
                ReadIntegrationPkg = False
                GoTo ExitProc
            ' Any unlisted code is traced, passed to listeners through FTError, and the call
            ' returns False.
            Case Else
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
                    End If
                End If
                RaiseEvent FTError(Err.Description, System.Reflection.MethodBase.GetCurrentMethod.ToString, intErrNumber, genmSystemErrorCodes.genmAccess)
                GoTo ExitProc
        End Select

    End Function

#End Region

End Class
