' Command handlers on the main form open, import, save and search botflows, start mouse recording,
' and show the image preview, image editor and declared-items dialogs. Every handler uses On Error
' GoTo to reach a local ErrorHandler, which reports through MyPrintErr (and the diagnostics trace
' when it is on) and then uses Resume Next, so execution carries on at the statement after the one
' that failed instead of leaving the method. Commands that change a botflow first check the
' current user's access level, and most also check mobjSession.BotMode, and show a warning instead
' of acting. The search handler keeps its state in form fields between calls (the cached result
' set, the current result, the last applied sort order and the new-search flag), so repeated Find
' Next or Find Previous calls walk one result set. The two image forms are kept in fields and
' reused until they are disposed.
Option Strict On
Option Explicit On
Option Infer Off

Imports FOXEnum
Imports FOXControls
Imports FOXDiag

Partial Public Class frmMain
    Inherits Form

#Region "Properties"

#Region "Controls"
#End Region

#Region "Objects"


#End Region

#Region "Non-Objects"


#End Region

#Region "DeclairedItems"

#End Region


#End Region

#Region "Methods"

#Region "DoCmd"

    ''' <summary>
    ''' An empty strFullProjectPath opens a default project; a non-empty one opens that file after
    ''' checking that it exists. A dirty project is saved first, unless the user is read-only or the
    ''' session is in bot mode, in which case saving is skipped. Choosing Cancel in the save step
    ''' stops the open. LoadProject runs only when OpenProject reports success. If
    ''' mobjSession.Project is Nothing, nothing is opened and only the cursor is set and restored.
    ''' </summary>
    Private Sub DoCmd_OpenProject(Optional ByVal strFullProjectPath As String = "", Optional ByVal blnOpenAsCopy As Boolean = False)
        '------------------------------------------------------------
        'Description: Opens an existing project.
        'Parameters: strFullProjectPath - the full file path to the project to be opened
        '------------------------------------------------------------
        Dim blnProjectIsOpen As Boolean = False
        ' Captured before the wait cursor is shown, so CleanUp can put back whatever cursor was
        ' active.
        Dim objOldMousePointer As Cursor = Cursor.Current
        ' Holds the Repeat flag from before the open, because opening a botflow can replace the
        ' run settings.
        Dim blLastRepeatSettings As Boolean = False

        ' ErrorHandler logs the error and resumes at the next statement, so a failure part way
        ' through can still let later steps run, including CleanUp.
        On Error GoTo ErrorHandler

        ' Paired with AddTraceExit in CleanUp, so every path that reaches CleanUp closes the trace
        ' entry.
        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)

        'Show the hourglass cursor to indicate that the
        ' user must wait for the project to open.
        Cursor.Current = Cursors.WaitCursor

        ' With no project object there is nothing to call OpenProject on, so blnProjectIsOpen
        ' stays False and LoadProject is skipped.
        If Not mobjSession.Project Is Nothing Then

            With mobjSession.Project
                ' Unsaved changes must be dealt with before another project replaces the current
                ' one.
                If .Dirty.Dirty Then
                    ' Read-only users and bot mode cannot save, so the save step is skipped and
                    ' the open goes ahead.
                    If mobjSession.CurrentUser.UserAccessLevel = genmUserAccessLevel.genmUserAccessLevel_User_ReadOnly Or mobjSession.BotMode Then
                        GoTo Jump
                    End If
                    ' SaveProject returns the user's answer; only Cancel stops the open, and every
                    ' other answer lets it continue.
                    If .SaveProject(blnIncludeGeneral:=True, blnIncludeEvents:=True, blnIncludeRoutines:=True, blnIncludeSchedule:=True) = _
                    MsgBoxResult.Cancel Then
                        ' Leaves the current project open and unchanged; CleanUp only restores the
                        ' cursor and closes the trace.
                        GoTo CleanUp
                    End If
                End If
' Both the saved and the skipped-save paths continue here, still inside the With block on
' mobjSession.Project.
Jump:

                'is the project full path passed?
                If strFullProjectPath <> "" Then
                    'Ok, the full path is passed from the recent projects menu
                    'run some checks
                    If Not FileIO.FileSystem.FileExists(strFullProjectPath) Then
                        'is the folder still there
                        If FileIO.FileSystem.DirectoryExists(FileIO.FileSystem.GetFileInfo(strFullProjectPath).Directory.ToString) Then
                            'Folder is there but file is not
                            Select Case MsgBox("The botflow could not be opened. The file is missing:" & vbCrLf & """" & strFullProjectPath & """" & vbCrLf & vbCrLf & "Would you like to go to the folder?", MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, "Warning")
                                ' Yes passes the folder path to Process.Start, so the shell opens
                                ' that folder and the user can look for the file; No does nothing
                                ' further.
                                Case MsgBoxResult.Yes
                                    System.Diagnostics.Process.Start(FileIO.FileSystem.GetFileInfo(strFullProjectPath).Directory.ToString)
                            End Select
                        Else
                            'file and the folder are gone
                            MsgBox("The botflow could not be opened. The file is missing:" & vbCrLf & """" & strFullProjectPath & """", MsgBoxStyle.Exclamation, "Warning")
                        End If
                        ' Both missing-file cases end here, so OpenProject is never called with a
                        ' path to a file that does not exist.
                        GoTo CleanUp
                    End If

                    'Remember the current repeat setting of the run settings
                    'so that it survives the opening of the botflow.
                    If mobjSession.Run.RunSettings Is Nothing = False Then
                        ' The Repeat flag is only captured when the data engine is not open;
                        ' otherwise blLastRepeatSettings keeps its initial False.
                        If mobjSession.DataEng.IsOpen = False Then
                            blLastRepeatSettings = mobjSession.Run.RunSettings.Repeat
                        End If
                    End If

                    'Open the project
                    If .OpenProject(Handle, strFullProjectPath, _
                        blnUpdateActiveUsers:=False, blnUpdateCursor:=False, _
                        blnResetDirtyFlags:=True, blnProcessEventsAfterActivation:=True, _
                        blnResetStackPointer:=True, blnOpenAsCopy:=blnOpenAsCopy, _
                        blnCalledFromExternalAppOrMail:=False, blnBotFlowModelLicense:=False) Then

                        'If the run settings had a repeat setting, re-set it to the value recorded before the botflow open.
                        If mobjSession.Run.RunSettings Is Nothing = False Then
                            ' Only a True value is written back. For example, if Repeat was True
                            ' before the open and the new settings reset it to False, it is set to
                            ' True again; if it was False before, the new botflow's own value is
                            ' kept.
                            If blLastRepeatSettings Then
                                mobjSession.Run.RunSettings.Repeat = blLastRepeatSettings
                            End If
                        End If

                        ' Signals the code after the With block to call LoadProject.
                        blnProjectIsOpen = True

                        'clear the stack pointer (we are
                        ' opening a new project, no need to
                        ' keep the redo stack.
                        mobjSession.Project.Command.ClearStacks()

                    End If
                Else
                    'Open a default project
                    If .OpenProject(Handle, "", _
                        blnUpdateActiveUsers:=False, blnUpdateCursor:=False, _
                        blnResetDirtyFlags:=True, blnProcessEventsAfterActivation:=True, _
                        blnResetStackPointer:=True, blnOpenAsCopy:=False, _
                        blnCalledFromExternalAppOrMail:=False, blnBotFlowModelLicense:=False) Then

                        ' The default project counts as opened in the same way, so LoadProject
                        ' also runs for it.
                        blnProjectIsOpen = True
                        'clear the stack pointer (we are
                        'opening a new project, no need to
                        'keep the redo stack.
                        mobjSession.Project.Command.ClearStacks()

                        ' A new default project starts with repeat turned off, the Infinite repeat
                        ' option and a limit of 1; the panel is refreshed afterwards only if it
                        ' exists.
                        With mobjSession.Run.RunSettings
                            .RepeatOption = FOXEnum.genmRunRepeatOpt.genmRunRepeatOpt_Infinite
                            .RepeatLimit = 1
                            .Repeat = False
                        End With
                        If mobjRunSettingsPanel IsNot Nothing Then mobjRunSettingsPanel.UpdateRunSettingsPanel()
                    End If
                End If
            End With
        End If


        ' LoadProject runs only after OpenProject returned True on one of the two branches above.
        If blnProjectIsOpen Then

            'load the project
            Call LoadProject(FOXEnum.genmViewCenterView.genmViewCenterView_None)

        End If


' Reached after a normal finish, after a GoTo from a cancelled save or a missing file, and after
' any error that was resumed.
CleanUp:
        ' A failure while restoring the cursor or tracing must not re-enter ErrorHandler, so
        ' errors are ignored from here on.
        On Error Resume Next

        'Return to the previous cursor indicating that
        ' the user may continue working in application.
        System.Windows.Forms.Cursor.Current = objOldMousePointer

        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)

        Exit Sub

' Err is read straight away, because later calls could overwrite it.
ErrorHandler:
        Dim errNumber As Integer = Err.Number
        Dim errText As String = Err.Description

        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, errNumber, errText)

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, errNumber, errText)
        ' Carries on at the statement after the one that raised the error, which can still lead on
        ' to CleanUp and Exit Sub.
        Resume Next

    End Sub


    ''' <summary>
    ''' Asks for a .fox or .rpa file and then shows the import dialog modally for that path.
    ''' Read-only users and bot mode get a warning instead. The dialog form is created before any
    ''' checks run, so CleanUp always closes and disposes it, even if it was never shown.
    ''' </summary>
    Private Sub DoCmd_ProjectImport()
        '------------------------------------------------------------
        'Description: Called to import a botflow
        '------------------------------------------------------------
        Dim strSourceProject As String = String.Empty

        ' Created up front so that CleanUp always has one instance to release, whichever branch
        ' ran.
        Dim frmFTProjectImport As New FOXControls.frmProjectImport

        On Error GoTo ErrorHandler

        ' Read-only users are refused first; bot mode is checked only after that.
        If mobjSession.CurrentUser.UserAccessLevel = genmUserAccessLevel.genmUserAccessLevel_User_ReadOnly Then
            MsgBox("Your account does not have permission to modify a botflow.", MsgBoxStyle.Exclamation, "Warning")
        ElseIf mobjSession.BotMode Then
            MsgBox("Botflows can only be created or modified in Foxtrot RPA.", MsgBoxStyle.Exclamation, "Warning")
        Else

            ' The filter text comes from the language table with "~#1" replaced by the
            ' product-name constant, followed by the *.fox and *.rpa patterns. The dialog is only
            ' shown when the prompt returns True, and strSourceProject is then passed on as
            ' ProjectFilePath.
            If mobjSession.FTWin32Helper.PromptForOpenFileName(Me.Handle.ToInt32, mobjLanguage.Lang("MAINFORM_PROJECTIMPORT_IMPORT"), "", _
                        mobjSession.Lang("MAINFORM_PROJECTIMPORT_BOTFLOWS").Replace("~#1", FOXConstants.modConstants_ProductInfo.gstrPRODUCT_NAME_FOXTROT) & " (*.fox; *.rpa)|*.fox;*.rpa", strSourceProject, "") Then
                With frmFTProjectImport
                    .Session = mobjSession
                    .ProjectFilePath = strSourceProject
                    .ShowDialog(Me)
                End With
            End If
        End If

' Close and Dispose run even if ShowDialog was never reached. Setting the variable to Nothing
' drops the reference to the disposed form.
CleanUp:
        On Error Resume Next

        If Not frmFTProjectImport Is Nothing Then
            frmFTProjectImport.Close()
            frmFTProjectImport.Dispose()
            frmFTProjectImport = Nothing
        End If

        Exit Sub

ErrorHandler:

        Dim errNumber As Integer = Err.Number
        Dim errText As String = Err.Description

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, errNumber, errText)
        Resume Next

    End Sub

    ''' <summary>
    ''' Applies the same read-only and bot-mode checks as the other editing commands before
    ''' recording starts on the builder bar.
    ''' </summary>
    Private Sub DoCmd_RecordMouse()
        '-------------------------------------------------------------------
        'Description - it controls the record mouse button
        '-------------------------------------------------------------------

        On Error GoTo ErrorHandler

        If mobjSession.CurrentUser.UserAccessLevel = genmUserAccessLevel.genmUserAccessLevel_User_ReadOnly Then
            MsgBox("Your account does not have permission to modify a botflow.", MsgBoxStyle.Exclamation, "Warning")
        ElseIf mobjSession.BotMode Then
            MsgBox("Botflows can only be created or modified in Foxtrot RPA.", MsgBoxStyle.Exclamation, "Warning")
        Else
            ucBuilderBar1.StartRecording()
        End If

        ' Turns error trapping off before leaving, so nothing that happens on the way out can jump
        ' back into ErrorHandler.
        On Error Resume Next
        Exit Sub


        '-------------------------------------------------------------------
        'Error Trap 
        '------------------------------------------------------------------
ErrorHandler:
        Dim errNumber As Integer = Err.Number
        Dim errText As String = Err.Description

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, errNumber, errText)
        Resume Next

    End Sub

    ''' <summary>
    ''' Saves the current project and, under the botflow licence model, then signals that the
    ''' publish value changed. No access-level or bot-mode check runs here before saving.
    ''' </summary>
    Private Sub DoCmd_SaveProject()
        '------------------------------------------------------------
        'Description: Called to save a project
        'Parameters: None
        '------------------------------------------------------------

        Dim errNumber As Integer
        Dim errText As String

        On Error GoTo ErrorHandler

        ' mobjSession.Project is used without a null check; an error here is logged and execution
        ' resumes at the next statement.
        mobjSession.Project.SaveProject(False, True, True, True)

        ' Runs only when the form's mblnBotFlowLicenseModel flag is set, and only after the save
        ' call has returned.
        If mblnBotFlowLicenseModel Then
            Handle_PublishValueChanged(True, True, False)
        End If

        On Error Resume Next
        Exit Sub

ErrorHandler:
        errNumber = Err.Number
        errText = Err.Description

        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, errNumber, errText)

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, errNumber, errText)
        Resume Next
    End Sub

    ''' <summary>
    ''' Only the read-only access level is checked here; bot mode does not stop Save As.
    ''' </summary>
    Private Sub DoCmd_SaveProjectAs()
        '------------------------------------------------------------
        'Description: Called to save the project as another project file
        '------------------------------------------------------------

        Dim errNumber As Integer
        Dim errText As String

        On Error GoTo ErrorHandler

        If mobjSession.CurrentUser.UserAccessLevel = genmUserAccessLevel.genmUserAccessLevel_User_ReadOnly Then
            MsgBox("Your account does not have permission to modify a botflow.", MsgBoxStyle.Exclamation, "Warning")
        Else

            Call mobjSession.Project.SaveProjectAs()
        End If

        On Error Resume Next
        Exit Sub

ErrorHandler:
        errNumber = Err.Number
        errText = Err.Description

        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, errNumber, errText)

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, errNumber, errText)


        Resume Next
    End Sub

    ''' <summary>
    ''' Runs a new search, or reuses the cached results, and then chooses which result to show next.
    ''' A new search runs only when mblnNewSearch is set. After that the results are re-sorted when
    ''' the grid's sort order differs from the one last applied. Find Next and Find Previous step
    ''' through the 1-based collection by matching SearchItemGUID and offer to wrap around at either
    ''' end. FindAll chooses no position itself.
    ''' </summary>
    Private Sub DoCmd_Search(ByVal venmSearchOption As FOXEnum.genmSearchOptions)
        '------------------------------------------------------------
        'Description: Searches the project by using the venmSearchOption value
        'Parameters: venmSearchOption - the type of find (select next, previous, or all)
        'Returns: None
        '------------------------------------------------------------

        Dim errNumber As Integer
        Dim errText As String


        ' Loop variable that is shared by all the sort and position loops below.
        Dim spchTemp As FOXCore.CSearchResult = Nothing
        ' Used as a 1-based position, so after the match it points at the current result's index
        ' in mobjCurrentSearchResults.
        Dim intResultCounter As Integer = 0
        Dim objOldMousePointer As Cursor = Cursor.Current

        'add 09.04.2014
        Dim lstSearchResult As New List(Of FOXCore.CSearchResult)
        Dim intDataGridRowsCount As Integer = 0
        'end add 09.04.2014

        On Error GoTo ErrorHandler

        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)

        'do we have a valid search?
        If mstrStringToSearch = "" Or mvenmItemsToSearch = FOXEnum.genmItemsToSearch.genmItemsToSearch_FunctionsAndScripts Then
            'Nothing to search for
            GoTo CleanUp
        ElseIf mobjSession Is Nothing OrElse mobjSession.Engine_Search Is Nothing Then
            GoTo CleanUp
        End If

        ' Guarantees that an object exists for the Clear call, even though a new search then
        ' replaces it with the engine's SearchResults.
        If mobjCurrentSearchResults Is Nothing Then
            mobjCurrentSearchResults = New FOXCore.CSearchResults
        End If

        'turn on the hour glass cursor
            Cursor.Current = Cursors.WaitCursor

        ' The cached results stay in use until something sets mblnNewSearch again, so Find Next
        ' and Find Previous keep walking the same set.
        If mblnNewSearch OrElse mobjCurrentSearchResults Is Nothing Then
            '------------------------------------------------------------
            'This is a new search, so do the search...
            '------------------------------------------------------------

            'clear out the last search result
            mobjCurrentSearchResult = Nothing

            'get rid of previous results
            Call mobjCurrentSearchResults.Clear()

            ' The engine fills its own SearchResults, which is read straight after the call.
            Call mobjSession.Engine_Search.StartSearch(mstrStringToSearch, mvenmItemsToSearch)

            'get the search results
            mobjCurrentSearchResults = mobjSession.Engine_Search.SearchResults

            'Well? Did we find anything?
            If mobjCurrentSearchResults Is Nothing Then
                'nope
                GoTo CleanUp
            End If

            'we have a new search!
            mblnNewSearch = False
            'reset the sort order
            mvenmCurrentSearchSortOrder = genmSortOrder.genmSortOrder_None
        End If

        'Resort the search results (if required)

        'add 09.04.2014
        If mvenmItemsToSearch = genmItemsToSearch.genmItemsToSearch_ControlsMsgBoxesPromptsInputsOutputs _
            OrElse mvenmItemsToSearch = genmItemsToSearch.genmItemsToSearch_ControlProperties _
            OrElse mvenmItemsToSearch = genmItemsToSearch.genmItemsToSearch_Function _
            OrElse mvenmItemsToSearch = genmItemsToSearch.genmItemsToSearch_Script _
            OrElse mvenmItemsToSearch = genmItemsToSearch.genmItemsToSearch_Button _
            OrElse mvenmItemsToSearch = genmItemsToSearch.genmItemsToSearch_Library Then

            ' A grid sort order of None matches neither branch, so the results stay in the
            ' engine's order.
            If ucItemsView1.Grid.GridContents.venmSortOrder = genmSortOrder.genmSortOrder_Ascending Then

                ' Re-sorts only when the grid order differs from the last order applied. A new
                ' search resets that order to None, so it sorts again once.
                If mvenmCurrentSearchSortOrder <> ucItemsView1.Grid.GridContents.venmSortOrder Then
                    'search order is different... re-sort the data

                    For Each spchTemp In mobjCurrentSearchResults
                        intDataGridRowsCount = intDataGridRowsCount + 1
                        lstSearchResult.Add(spchTemp)
                    Next

                    ' Results are copied into a List, sorted there, and added back to the
                    ' collection in the new order.
                    lstSearchResult.Sort(Function(x, y) x.ItemGUID.CompareTo(y.ItemGUID))
                    mobjCurrentSearchResults.Clear()
                    For Each spchTemp In lstSearchResult
                        mobjCurrentSearchResults.Add(spchTemp)
                        intDataGridRowsCount = intDataGridRowsCount + 1
                    Next

                    'remember the current search sort order
                    mvenmCurrentSearchSortOrder = genmSortOrder.genmSortOrder_Ascending
                End If

            ElseIf ucItemsView1.Grid.GridContents.venmSortOrder = genmSortOrder.genmSortOrder_Descending Then

                If mvenmCurrentSearchSortOrder <> ucItemsView1.Grid.GridContents.venmSortOrder Then
                    'search order is different... re-sort the data

                    For Each spchTemp In mobjCurrentSearchResults
                        intDataGridRowsCount = intDataGridRowsCount + 1
                        lstSearchResult.Add(spchTemp)
                    Next

                    ' The CompareTo operands are swapped so the list sorts in descending GUID
                    ' order.
                    lstSearchResult.Sort(Function(x, y) y.ItemGUID.CompareTo(x.ItemGUID))
                    mobjCurrentSearchResults.Clear()
                    For Each spchTemp In lstSearchResult
                        mobjCurrentSearchResults.Add(spchTemp)
                        intDataGridRowsCount = intDataGridRowsCount + 1
                    Next

                    'remember the current search sort order
                    mvenmCurrentSearchSortOrder = genmSortOrder.genmSortOrder_Descending
                End If
            End If
        ElseIf mvenmItemsToSearch = genmItemsToSearch.genmItemsToSearch_ItemDescriptions _
            OrElse mvenmItemsToSearch = genmItemsToSearch.genmItemsToSearch_ItemNames _
            OrElse mvenmItemsToSearch = genmItemsToSearch.genmItemsToSearch_ObjectNames _
            OrElse mvenmItemsToSearch = genmItemsToSearch.genmItemsToSearch_Variables Then
            If ucItemsView1.Grid.GridContents.venmSortOrder = genmSortOrder.genmSortOrder_Ascending Then

                If mvenmCurrentSearchSortOrder <> ucItemsView1.Grid.GridContents.venmSortOrder Then
                    'search order is different... re-sort the data

                    For Each spchTemp In mobjCurrentSearchResults
                        intDataGridRowsCount = intDataGridRowsCount + 1
                        lstSearchResult.Add(spchTemp)
                    Next

                    ' String.CompareTo compares with the current culture, so the name order
                    ' follows the user's locale.
                    lstSearchResult.Sort(Function(x, y) x.ItemName.CompareTo(y.ItemName))
                    mobjCurrentSearchResults.Clear()
                    For Each spchTemp In lstSearchResult
                        mobjCurrentSearchResults.Add(spchTemp)
                        intDataGridRowsCount = intDataGridRowsCount + 1
                    Next

                    'remember the current search sort order
                    mvenmCurrentSearchSortOrder = genmSortOrder.genmSortOrder_Ascending
                End If

            ElseIf ucItemsView1.Grid.GridContents.venmSortOrder = genmSortOrder.genmSortOrder_Descending Then

                If mvenmCurrentSearchSortOrder <> ucItemsView1.Grid.GridContents.venmSortOrder Then
                    'search order is different... re-sort the data

                    For Each spchTemp In mobjCurrentSearchResults
                        intDataGridRowsCount = intDataGridRowsCount + 1
                        lstSearchResult.Add(spchTemp)
                    Next

                    ' The CompareTo operands are swapped so the names sort in descending order.
                    lstSearchResult.Sort(Function(x, y) y.ItemName.CompareTo(x.ItemName))
                    mobjCurrentSearchResults.Clear()
                    For Each spchTemp In lstSearchResult
                        mobjCurrentSearchResults.Add(spchTemp)
                        intDataGridRowsCount = intDataGridRowsCount + 1
                    Next

                    'remember the current search sort order
                    mvenmCurrentSearchSortOrder = genmSortOrder.genmSortOrder_Descending
                End If
            End If

        End If
        'end add 09.04.2014

        'get the current selected item
        Call GetCurrentSelectedItem(venmSearchOption)

        'Now, find the correct location to put the view at
        Select Case venmSearchOption
            Case FOXEnum.genmSearchOptions.genmSearchOptions_FindNext
                'Find Next
                If mobjCurrentSearchResult Is Nothing Then
                    'this is the first
                    If Not (mobjCurrentSearchResults Is Nothing) Then
                        If mobjCurrentSearchResults.Count > 0 Then

                            ' The collection is 1-based, so Item(1) is the first result.
                            mobjCurrentSearchResult = mobjCurrentSearchResults.Item(1)
                        End If
                    End If
                Else
                    'ok, we already have a search result.
                    'Which one is currently selected, and what is the next
                    'one? (handle the end of collection as well)
                    For Each spchTemp In mobjCurrentSearchResults
                        ' Results are matched by SearchItemGUID, not by object reference, so the
                        ' match still holds after re-sorting rebuilds the collection.
                        If spchTemp.SearchItemGUID = mobjCurrentSearchResult.SearchItemGUID Then
                            intResultCounter = intResultCounter + 1
                            ' For example, with 3 results and the 2nd one current, the counter
                            ' reaches 2 at the match; 3 <= 3, so Item(3) becomes current.
                            If intResultCounter + 1 <= mobjCurrentSearchResults.Count Then
                                mobjCurrentSearchResult = mobjCurrentSearchResults.Item(intResultCounter + 1)
                            Else
                                ' With the 3rd of 3 current, 4 > 3, so the user is asked whether
                                ' to wrap to Item(1). Answering No keeps the same result, and the
                                ' view jumps to it again.
                                If MsgBox("No matches found. Continue searching from the beginning?", MsgBoxStyle.Information Or MsgBoxStyle.YesNo, "Results") = MsgBoxResult.Yes Then
                                    mobjCurrentSearchResult = mobjCurrentSearchResults.Item(1)
                                End If
                            End If
                            Exit For
                        Else
                            ' Keeps the counter in step with the position of each result that does
                            ' not match.
                            intResultCounter = intResultCounter + 1

                        End If
                    Next
                End If
            ' With nothing selected, Find Previous starts at the last result, Item(Count).
            Case FOXEnum.genmSearchOptions.genmSearchOptions_FindPrevious
                'Find Previous

                If mobjCurrentSearchResult Is Nothing Then
                    'this is the first
                    mobjCurrentSearchResult = mobjCurrentSearchResults.Item(mobjCurrentSearchResults.Count)
                Else
                    'ok, we already have a search result.
                    'Which one is currently selected, and what is the previous
                    'one? (handle the start of collection as well)
                    For Each spchTemp In mobjCurrentSearchResults
                        If spchTemp.SearchItemGUID = mobjCurrentSearchResult.SearchItemGUID Then
                            intResultCounter = intResultCounter + 1
                            ' For example, with the 1st result current, the counter is 1 and 0 >=
                            ' 1 is False, so the user is offered a wrap to Item(Count); with the
                            ' 2nd current, Item(1) is chosen.
                            If intResultCounter - 1 >= 1 Then
                                mobjCurrentSearchResult = mobjCurrentSearchResults.Item(intResultCounter - 1)
                            Else
                                If MsgBox("No matches found. Continue searching from the end?", MsgBoxStyle.Information Or MsgBoxStyle.YesNo, "Results") = MsgBoxResult.Yes Then
                                    mobjCurrentSearchResult = mobjCurrentSearchResults.Item(mobjCurrentSearchResults.Count)
                                End If
                            End If
                            Exit For
                        Else
                            intResultCounter = intResultCounter + 1
                        End If
                    Next
                End If
            ' FindAll chooses no position here; the step below jumps to whatever result is already
            ' current.
            Case FOXEnum.genmSearchOptions.genmSearchOptions_FindAll

        End Select

        'Now, jump the view to that collection location
        If Not mobjCurrentSearchResult Is Nothing Then
            ' When no result is current, for example because the collection was empty, the user is
            ' told that nothing was found.
            Call GoToSearchItem(mobjCurrentSearchResult)
        Else
            MsgBox("No matches found.", MsgBoxStyle.Exclamation, "Results")
        End If

CleanUp:
        On Error Resume Next

        'restore the cursor
        System.Windows.Forms.Cursor.Current = objOldMousePointer

        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)

        Exit Sub

ErrorHandler:

        errNumber = Err.Number
        errText = Err.Description

        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, errNumber, errText)

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, errNumber, errText)


        Resume Next

    End Sub

    ''' <summary>
    ''' Keeps one preview window in mobjImagePreviewForm, creates it again only after it has been
    ''' disposed, and otherwise restores and focuses the existing one. On each call the session's
    ''' image target then gets this form's EditorHelper as its preview helper.
    ''' </summary>
    Private Sub DoCmd_ShowImagePreviewForm()

        '------------------------------------------------------------
        'Description: Show the Image Preview Form
        'Parameters: none
        '------------------------------------------------------------

        On Error GoTo ErrorHandler

        ' A closed form is disposed but the field still refers to it, so IsDisposed is checked as
        ' well as Nothing.
        If mobjImagePreviewForm Is Nothing OrElse mobjImagePreviewForm.IsDisposed = True Then
            'This is the first time we are loading the form
            mobjImagePreviewForm = New frmImageEditor
            With mobjImagePreviewForm
                .Session = mobjSession
                .Mode = frmImageEditor.menmImageEditorMode.genmImageEditorMode_Preview
                ' Show is modeless, so the preview stays open while the user works in the main
                ' form.
                .Show()
            End With
        Else
            'The window is already open, so bring it to the front
            With mobjImagePreviewForm
                ' Focus alone does not restore a minimized window, so the window state is set back
                ' to Normal first.
                If .WindowState = FormWindowState.Minimized Then
                    .WindowState = FormWindowState.Normal
                End If
                .Focus()
            End With
        End If

        ' Runs on both branches, so the image target always refers to the helper of the live form.
        With mobjSession.Target.Target_Images
            .ImagePreviewPictureBoxHelper = mobjImagePreviewForm.EditorHelper
        End With


        'and...we are done
        On Error Resume Next
        Exit Sub

ErrorHandler:

        Dim errNumber As Integer = Err.Number
        Dim errText As String = Err.Description

        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, errNumber, errText)

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, errNumber, errText)
        Resume Next

    End Sub

    ''' <summary>
    ''' Works like DoCmd_ShowImagePreviewForm but uses its own field, Editor mode and
    ''' ImageViewerPictureBoxHelper, so the preview and the editor can be open at the same time.
    ''' </summary>
    Private Sub DoCmd_ShowImageEditorForm()

        '------------------------------------------------------------
        'Description: Show the Image Editor Form
        'Parameters: none
        '------------------------------------------------------------

        On Error GoTo ErrorHandler

        ' The same Nothing and IsDisposed test as for the preview decides whether to build a new
        ' editor form.
        If mobjImageEditorForm Is Nothing OrElse mobjImageEditorForm.IsDisposed = True Then
            'This is the first time we are loading the form
            mobjImageEditorForm = New frmImageEditor
            With mobjImageEditorForm
                .Session = mobjSession
                .Mode = frmImageEditor.menmImageEditorMode.genmImageEditorMode_Editor
                .Show()
            End With
        Else
            'The window is already open, so bring it to the front
            With mobjImageEditorForm
                ' Restored from minimized before Focus, so the existing editor window can be seen.
                If .WindowState = FormWindowState.Minimized Then
                    .WindowState = FormWindowState.Normal
                End If
                .Focus()
            End With
        End If

        ' The viewer helper is assigned again on every call, so it follows whichever editor
        ' instance is current.
        With mobjSession.Target.Target_Images
            .ImageViewerPictureBoxHelper = mobjImageEditorForm.EditorHelper
        End With

        'and...we are done
        On Error Resume Next
        Exit Sub

ErrorHandler:

        Dim errNumber As Integer = Err.Number
        Dim errText As String = Err.Description

        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, errNumber, errText)

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, errNumber, errText)
        Resume Next
    End Sub

    ''' <summary>
    ''' Picks one of two modal dialogs depending on whether the licence helper reports botflow
    ''' licensing. Both dialogs are closed and disposed once the chosen one returns.
    ''' mobjDeclairedBotflows is set to Nothing during that cleanup, so the botflows form only
    ''' exists while this call runs.
    ''' </summary>
    Private Sub DoCmd_ShowMyWebsitesForm()

        Dim formMyWebsites As frmMyDeclairedItems = Nothing
        ' Stays False when the session or its licence helper is missing, which routes to the
        ' declared-items form.
        Dim blnIsBotflowLicenseing As Boolean = False

        On Error GoTo ErrorHandler

        If Not mobjSession Is Nothing Then

            If mobjSession.LicenseActivationHelper Is Nothing = False Then

                If mobjSession.LicenseActivationHelper.BotflowLicenseing Then
                    blnIsBotflowLicenseing = True
                End If

            End If

            ' Botflow licensing shows the licence botflows form in AddNew mode, owned by this form
            ' and given diagnostics, core, images, language, licence data and theme.
            If blnIsBotflowLicenseing Then

                mobjDeclairedBotflows = New FOXLicenseControls.frmBotflows(FOXEnum.genmFormMode.genmFormMode_AddNew)

                With mobjDeclairedBotflows

                    .Diag = mobjDiag

                    .Core = mobjSession.Core

                    .ImageList = ilMain
                    .LanguagEngine = mobjLanguage
                    .ProductKeyinfo = mobjSession.LicenseActivationHelper.ProductKeyInfo

                    .LicenseActivation = mobjSession.LicenseActivationHelper.LicenseActivation
                    .Theme = mobjTheme

                    ' ShowDialog blocks until the user closes the form, so the cleanup below runs
                    ' only afterwards.
                    .ShowDialog(Me)

                End With

            Else
                'set up form object

                formMyWebsites = New FOXControls.frmMyDeclairedItems

                With formMyWebsites


                    ' This branch only runs when blnIsBotflowLicenseing is False, so BotFlow is
                    ' always set to False here.
                    .BotFlow = blnIsBotflowLicenseing

                    .Session = mobjSession

                    'show the form
                    .ShowDialog()

                End With

            End If

        End If

        ' Cleanup runs with errors ignored, so a failing Close still lets Dispose and the release
        ' of the other form go ahead.
        On Error Resume Next
        If Not formMyWebsites Is Nothing Then
            formMyWebsites.Close()
            If formMyWebsites Is Nothing = False Then
                formMyWebsites.Dispose()
                formMyWebsites = Nothing
            End If
        End If


        ' The field is cleared after Dispose, so the next call builds a fresh botflows form.
        If Not (mobjDeclairedBotflows Is Nothing) Then
            mobjDeclairedBotflows.Close()
            If mobjDeclairedBotflows Is Nothing = False Then
                mobjDeclairedBotflows.Dispose()
                mobjDeclairedBotflows = Nothing
            End If
        End If

        Exit Sub


ErrorHandler:

        Dim errNumber As Integer = Err.Number
        Dim errText As String = Err.Description

        If Not mobjDiag Is Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, errNumber, errText)

        MyPrintErr(System.Reflection.MethodBase.GetCurrentMethod, errNumber, errText)
        ' Execution resumes after the failing statement, which can lead back through the cleanup
        ' above before Exit Sub.
        Resume Next

    End Sub


#End Region


#End Region

End Class
