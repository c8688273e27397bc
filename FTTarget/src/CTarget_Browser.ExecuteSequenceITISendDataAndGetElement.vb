Imports System.Collections.ObjectModel
Imports System.Windows.Forms
Imports mshtml
Imports FTBrowser
Imports JalriRel
Imports CyleNo
Imports FTTimer
Imports FTWin32
Imports EvlaRo
Imports GalvoTra
Imports FTScriptProject
Imports MiraRex
Imports QuaneRio
Imports FenreBex
Imports ZenviZa
Imports FTEncryption
Imports FTCollection
Imports MeltaRia
Imports FTSendInput

Partial Public Class CTarget_Browser
   Implements IDisposable

#Region "ACTION FUNCTIONS"


   ''' <summary>
   ''' Expects a two-step sequence. Step 1 is clicked to reveal the text box, and step 2 is that
   ''' text box, which receives the data. Every early exit returns False.
   ''' </summary>
   Private Function Execute_Sequence_ITISendData(ByRef objAction As FTScriptProject.CAction) As Boolean
      '***************************************************************
      'Description: This routine performs the Custom Sequence Action for 
      '             'ITI>>Send Data' action
      '
      'Parameters: objAction - action being evaluated
      '
      'Returns: Boolean - True => the action was PASSED; False => the action FAILED
      '
      'Date Created: 1/10/12
      'Date Last Modified: 8/23/18
      '***************************************************************
      Dim strError As String = ""
      ' With this handler, a runtime error is traced and execution resumes at the statement after
      ' the failing one, so an error does not by itself end the action.
      On Error GoTo ErrSection
      ' Defaults to failure, so every GoTo CleanUp before the final assignment returns False.
      Execute_Sequence_ITISendData = False
      If Not mobjDiagnostics Is Nothing Then
         If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod, 3, genmTraceLineColor.eTraceDefault)
      End If

      ' Only sequences that pass this type check go on. Anything else returns False without
      ' touching the browser.
      If objAction Is Nothing Then
         GoTo CleanUp
      ElseIf (objAction.ActionType <> genmAction.eITI_SendData) And (objAction.SequenceType <> genmSequenceType.eToggleUIFreeze) Then
         GoTo CleanUp
      End If

      ' Clicking and sending input to a locked workstation cannot work, so the action fails up
      ' front.
      If mobjFTWin32.IsWorkstationUnlocked() = False Then
         'The workstation is locked => Can NOT run the Action at this time!
         SetSLI(Nothing, "The '" & mobjActionDefs.RetrieveActionNameFromActionType(genmAction.eITI_Click) & "' Action failed because the workstation is locked.")
         GoTo CleanUp
      End If

      ' Sequence steps are indexed from 1. Step 1 is the element whose click makes the editable
      ' text box appear.
      Dim objIsAFont_Action As CAction = objAction.SequenceActions.Action(1)
      If objIsAFont_Action Is Nothing Then
         'NOTE: This should NEVER happen => It would have to be a MAJOR Application Error.
         SetSLI(Nothing, "")
         GoTo CleanUp
      End If

      'Find the ITI Dynamic Editable Textbox Elem 
      Dim objIsAFont_Elem As IHTMLElement
      Dim objBtn_Elem As IHTMLElement
      ' Table-based targets need different searches. A cell or table tag is found by its
      ' highlight, and any other tag is searched for inside the highlighted cell. Non-table
      ' targets use RetryGetElement.
      If objIsAFont_Action.TreatAsTable Then
         If objIsAFont_Action.ElemTagName = "TD" Or objIsAFont_Action.ElemTagName = "TH" Or objIsAFont_Action.ElemTagName = "TABLE" Then
            objIsAFont_Elem = FindTargetHighlight(objIsAFont_Action, True, strError, Nothing)
         Else
            objIsAFont_Elem = FindTargetElemInHighlightedCell(objIsAFont_Action, True, strError, Nothing)
         End If
      Else
         objIsAFont_Elem = RetryGetElement(objIsAFont_Action, True)
      End If

      ' SetSLI decides from the element and strError whether the action may continue. False ends
      ' the action as failed.
      If SetSLI(objIsAFont_Elem, strError) = False Then
         GoTo CleanUp
      End If

      ' Only the first element's tab is brought forward. The second element is then searched and
      ' used in that same tab state.
      If SwitchToTargetIEServerTab(objIsAFont_Elem, False, IntPtr.Zero, Nothing) = False Then
         GoTo CleanUp
      End If

      ' Step 2 is the text box that receives the data, and it is also what the wait loop below
      ' polls for visibility.
      Dim objBtn_Action As CAction = objAction.SequenceActions.Action(2)

      If objIsAFont_Action Is Nothing Then
         'NOTE: This should NEVER happen => It would have to be a MAJOR Application Error.
         SetSLI(Nothing, "")
         GoTo CleanUp
      End If

      'Find the Elem of the second Action of the Sequence
      If objBtn_Action.TreatAsTable Then
         If objBtn_Action.ElemTagName = "TD" Or objBtn_Action.ElemTagName = "TH" Or objBtn_Action.ElemTagName = "TABLE" Then
            objBtn_Elem = FindTargetHighlight(objBtn_Action, True, strError, Nothing)
         Else
            objBtn_Elem = FindTargetElemInHighlightedCell(objBtn_Action, True, strError, Nothing)
         End If
      Else
         objBtn_Elem = RetryGetElement(objBtn_Action, True)
      End If

      If SetSLI(objBtn_Elem, strError) = False Then
         GoTo CleanUp
      End If

      Dim booIsElemVisible As Boolean = False
      Dim objHighPTimer As CHighPerformanceTimer
      Dim objWaitTimer As CHighPerformanceTimer

      ' The click is only attempted when step 1's element is visible. Otherwise success depends on
      ' the text box already being visible, checked below.
      If mobjTargetBrowserHelper.IsElemVisible(objIsAFont_Elem) = True Then

         'The Editable Font type Dynamic Window/Table Cell ALREADY EXISTS!!!
         'Continue with the processing...

         If Execute_Click(objIsAFont_Action, genmBringTopMostBehavior.eWin32, IntPtr.Zero, objIsAFont_Elem) = True Then
            'Now wait for the Editable Textbox to become visible
            objHighPTimer = New CHighPerformanceTimer()
            ' One timer measures total elapsed time and the other provides the pause between
            ' polls.
            objWaitTimer = New CHighPerformanceTimer()
            objHighPTimer.StartTimer()
            Dim dblElapsedTime As Double = 0
            Dim intNumOfLoops As Integer = 1
            Do
               If Not mobjDiagnostics Is Nothing Then
                  If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Wait for Editable Textbox to become Visible -> RETRY LOOP # " & intNumOfLoops, 0, 0, False, genmTraceLineColor.eTraceDefault, True, False)
               End If
               ' The step 2 element was found before the click, so this polls that same element
               ' reference until it reports visible.
               If mobjTargetBrowserHelper.IsElemVisible(objBtn_Elem) = True Then
                  booIsElemVisible = True
                  Exit Do
               End If
               'DoEvents Version of a Sleep Routine.
               Call objWaitTimer.Pause(10, 0)
               dblElapsedTime = objHighPTimer.CalculateElapsedTime(False, "")
               ' Gives up once the timer reports more than 3000 since polling began. The action
               ' then fails with an empty message.
               If dblElapsedTime > 3000 Then
                  SetSLI(Nothing, "")
                  GoTo CleanUp
               End If
               ' Do Events
               Application.DoEvents()
               ' Check Break Status
               If mobjRunSettings.BreakButtonClicked = True Or mobjRunSettings.RunState = genmRunState.ePause Then
                  If Not mobjDiagnostics Is Nothing Then
                     If mobjDiagnostics.IsTraceOn = True Then
                        If mobjRunSettings.BreakButtonClicked = True Then
                           mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "User ABORTED the current execution by clicking the BREAK button!", 0, 0, False, genmTraceLineColor.eTraceDefault, True, False)
                        ElseIf mobjRunSettings.RunState = genmRunState.ePause Then
                           mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "User ABORTED the current execution by clicking the PAUSE button!", 0, 0, False, genmTraceLineColor.eTraceDefault, True, False)
                        Else
                           mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "User ABORTED the current execution!", 0, 0, False, genmTraceLineColor.eTraceDefault, True, False)
                        End If
                     End If
                  End If
                  Exit Do
               End If
               ' Only used to number the trace lines of each retry.
               intNumOfLoops = intNumOfLoops + 1
            Loop
         Else
            SetSLI(Nothing, "")
            GoTo CleanUp
         End If
      Else
         ' No click is made in this branch, so the text box must already be visible.
         booIsElemVisible = mobjTargetBrowserHelper.IsElemVisible(objBtn_Elem)
      End If
      ' Covers the timeout, Break/Pause and not-visible cases alike, since none of them set the
      ' flag to True.
      If booIsElemVisible = False Then
         SetSLI(Nothing, "")
         GoTo CleanUp
      End If

      'Send the passed data to the ITI Dynamic textbox
      Execute_Sequence_ITISendData = Execute_SendData(objBtn_Action, objBtn_Elem)
' Also reached on success. The result already assigned is kept, and the trace below reports it.
CleanUp:
      ' Errors during cleanup are ignored, so control never jumps back into ErrSection from here.
      On Error Resume Next
      objWaitTimer = Nothing
      objHighPTimer = Nothing
      objIsAFont_Elem = Nothing
      objBtn_Elem = Nothing
      objIsAFont_Action = Nothing
      objBtn_Action = Nothing

      If Not mobjDiagnostics Is Nothing Then
         If mobjDiagnostics.IsTraceOn = True Then
            If Execute_Sequence_ITISendData = False Then
               mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "FAILED to SEND DATA to ITI Dynamic Textbox!", 3, 0, False, genmTraceLineColor.eTraceDefault, True, False)
            Else
               mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "SUCCESSFULLY SENT DATA to ITI Dynamic Textbox.", 3, 0, False, genmTraceLineColor.eTraceDefault, True, False)
            End If
            mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod, 3, genmTraceLineColor.eTraceDefault)
         End If
      End If
      ' Keeps the normal path from falling through into the error handler.
      Exit Function
ErrSection:
      With Err()
         If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
               mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, .Number, .Description, 0, genmTraceLineColor.eTraceErr)
            End If
         End If
      End With
      ' Returns to the statement after the one that raised the error, which can be inside the main
      ' body or the cleanup.
      Resume Next
   End Function

   ''' <summary>
   ''' Only fills the two output collections and never creates them. In the newer path they are left
   ''' unchanged when nothing matches or matching fails.
   ''' </summary>
   Private Sub GetElement(ByRef objAction As CAction, _
                   ByVal objHTMLDoc As CHTMLDoc, _
                   ByRef objElemCandidates As CSearchCandidates, _
                   ByRef objElemCandidates_MatchObjs As CMatchCollection)
      '***************************************************************
      'Description: Search for the best HTMLElement that matches the Target Criterion
      '
      'Parameters: Input:  objAction -> CAction Class Module Object => Target Criterion
      '            Input:  objHTMLDoc -> CHTMLDoc Class Module Object => HTMLDoc to search for Target
      '            Output: objElemCandidates -> CSearchCandidates Class Module Object => search results Ptrs 
      '            Output: objElemCandidates_MatchObjs -> CMatchCollection Class Module Object => Metrics for Each Candidate
      '
      'Side-Effects: NONE
      '
      'Called from: Execute_DoesElemExist
      '             ClickAction
      '             DragAndDrop
      '             Execute_GetData
      '             Execute_SendData
      '             Execute_VerifyExists
      '             Execute_WaitFor - "Wait For Popup Element"
      '             Execute_WaitFor - "Wait for PROPERTY Value"
      '
      'Date Created: 02/24/04
      'Date Last Modified: 06/02/10
      '***************************************************************
      Dim objCandidates As CSearchCandidates = Nothing 'Returned search results Ptrs
      Dim objMatchObjs As CMatchCollection = Nothing 'Running tab of MatchCriterion Metrics for each of Candidates

      On Error GoTo ErrSection
      If Not mobjDiagnostics Is Nothing Then
         If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod, 2, genmTraceLineColor.eTraceDefault)
      End If

      ' All four parameters are required. The outputs must already exist, because results are
      ' added to them rather than returned.
      If objHTMLDoc Is Nothing Or objAction Is Nothing Or objElemCandidates Is Nothing Or objElemCandidates_MatchObjs Is Nothing Then
         If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Incoming Param Is Nothing! -> ABORT Function", 2, 0, False, genmTraceLineColor.eTraceDefault, True, False)
         End If
         GoTo CleanUp
      End If

      'VERSION CONTROL SUPPORT => 2 Cases for Target Element search criteria
      '  A. < Ver 6.7: Use Prior Routine that ONLY supports Source Index
      '  B. >= Ver 6.7: Match the Element Properties of the Target Criterion

      With objAction
         ' A True result routes to the older search, which only supports SourceIndex and produces
         ' no match metrics of its own.
         If .CompareVersion(genmActionVersion.eCurrentVer, 6, 7, 0, False) = True Then
            'ACTION VERSION 6.7 > Older => Call the older GetElement that ONLY supports SourceIndex
            Call GetElement_PreVer6_7(objAction, objHTMLDoc, objElemCandidates)
            'Copy over the GetElement_PreVer6_7 Candidates to our running tab of Candidates MatchObjs
            objElemCandidates_MatchObjs.ClearCollection(True)
            ' Indexes run from 1. With zero candidates no match objects are added and the
            ' collection stays empty.
            For intCnt As Integer = 1 To objElemCandidates.Count
               objElemCandidates_MatchObjs.AddMatchObjectByExtCollectionIndex(intCnt)
            Next
         Else
            ' Results go into temporary collections first and are copied to the outputs only when
            ' matching succeeded and found something.
            objCandidates = New CSearchCandidates(mobjDiagnostics, genmSearchCandidateType.eGetElement)
            objMatchObjs = New CMatchCollection
            objMatchObjs.Diagnostics = mobjDiagnostics
            If GetElement_MatchElemProperties(objAction, objHTMLDoc, objCandidates, objMatchObjs) = True Then
               If objCandidates.IsEmpty() = False Then
                  Call CopyMatchCollection_IHTMLElems(objCandidates, objMatchObjs, objElemCandidates, objElemCandidates_MatchObjs, False)
               End If
            End If
         End If
      End With

CleanUp:
      On Error Resume Next
      ' The temporaries are owned by this routine and disposed here. The output collections belong
      ' to the caller and are not disposed.
      If Not objCandidates Is Nothing Then
         objCandidates.Dispose()
         objCandidates = Nothing
      End If

      If Not objMatchObjs Is Nothing Then
         objMatchObjs.Dispose()
         objMatchObjs = Nothing
      End If

      If Not mobjDiagnostics Is Nothing Then
         If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod, 2, genmTraceLineColor.eTraceDefault)
      End If
      Exit Sub
ErrSection:
      With Err()
         If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
               mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, .Number, .Description, 0, genmTraceLineColor.eTraceErr)
            End If
         End If
      End With
      Resume Next
   End Sub

   ''' <summary>
   ''' Narrows candidates in two passes. The first keeps elements whose adjusted NAME equals the
   ''' target's adjusted name, and the second keeps those that also pass the older element test.
   ''' </summary>
   Private Sub GetElement_DynamicElemName(ByRef objAction As CAction, _
                                          ByRef objHTMLDoc As CHTMLDoc, _
                                          ByRef objElemCandidates As CSearchCandidates)
      '***************************************************************
      'Description: Dynamic Element (Elem) Name Version 6.6 ONLY version of Get Element
      '             Version 6.7 Replaced this with new MatchObjs CMatchCollection Version of GetElement
      '             Routine that supports MULTIPLE Target Element Search Criteria
      '
      'Diagnostics: traces on a report level of 1 or higher
      '
      'Parameters: Input:  objAction - CAction Class Module Object => Target Criterion
      '            Input:  objHTMLDoc - CHTMLDoc Class Module Object => HTMLDoc to search for Elem   
      '            Output: objElemCandidates - CSearchCandidates Class Module Object => search results Ptrs
      '
      'Side-Effects: NONE
      '
      'Called by: Get_Element
      '
      'Date Created: 5/13/10
      'Date Last Modified: 5/13/10
      '***************************************************************
      Dim objHTMLElems As IHTMLElementCollection = Nothing 'List of IHTMLElems that match the Tagname 
      'created by the objAction; objHTMLDoc search
      Dim objCandidates As CSearchCandidates = Nothing 'Returned search results Ptrs 
      Dim objElem As IHTMLElement = Nothing 'Current <tag> Elem that matches the Tagname 
      'in objHTMLElems collection
      Dim strActionName As String 'Target Action ACTION NAME
      Dim strElemDynamicValue As String 'Current <tag> DYNAMIC Elem VALUE that current <tag> 
      'Elem is being evaluated against
      Dim intCurrentCandidate As Integer = 0 '# of the<tag> Elem in the HTMLElem collection that matches 
      'the Tagname
      Dim strTemp_OrigElemName As String = "" 'For Trace DEBUG purposes to show the value of the ORIGINAL low-level 
      '   HTML Element Attrib Value, BEFORE it gets ADJUSTED
      On Error GoTo ErrSection
      If Not mobjDiagnostics Is Nothing Then
         If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod, 2, genmTraceLineColor.eTraceDefault)
      End If

      ' Returns with the output unchanged when either input is missing. The output itself is not
      ' checked here.
      If objHTMLDoc Is Nothing Or objAction Is Nothing Then
         GoTo CleanUp
      End If

      'Search for Elems that match Tagname  
      With objAction
         If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
               mobjDiagnostics.AddTraceDivider("-", 2, 100, genmTraceLineColor.eTraceDefault)
               mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Search for candidates that match Target Element's TAGNAME => '" & .ElemTagName & "'", 2, 0, False, genmTraceLineColor.eTraceDefault, True, False)
            End If
         End If

         'Element (Elem) Search Criteria => Tagname; 
         objHTMLElems = objHTMLDoc.HTMLDoc.getElementsByTagName(.ElemTagName)
         If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
               mobjDiagnostics.AddTraceDivider("*", 2, 100, genmTraceLineColor.eTraceDefault)
               If objHTMLElems Is Nothing Then
                  mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Did NOT find any Candidate Elems based on 'Matching Element TAGNAME' => ('" & .ElemTagName & "').", 3, 0, False, genmTraceLineColor.eTraceDefault, True, False)
               Else
                  mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "FOUND " & objHTMLElems.length & " Candidate Elems based on 'Matching Element TAGNAME' => ('" & .ElemTagName & "').", 3, 0, False, genmTraceLineColor.eTraceDefault, True, False)
                  ' The collection is indexed from 0, while the trace labels count from 1, so
                  ' Elem(1) is item(0).
                  For intCurrentCandidate = 0 To (objHTMLElems.length - 1)
                     objElem = objHTMLElems.item(intCurrentCandidate)
                     'Output ALL the Candidate List Elems to the ElemList Collection
                     mobjDiagnostics.AddElemTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Elem(" & intCurrentCandidate + 1 & ")", objElem, 3, genmTraceLineColor.eTraceDefault)
                  Next intCurrentCandidate
               End If
               mobjDiagnostics.AddTraceDivider("*", 2, 100, genmTraceLineColor.eTraceDefault)
            End If
         End If

         ' A missing collection ends the search with no candidates added.
         If objHTMLElems Is Nothing Then
            GoTo CleanUp
         End If

         ' With no elements of that tag, nothing is added to the output.
         If objHTMLElems.length > 0 Then
            'NOTE: A Dynamic Elem is ONE in which a unique value from the database is
            '      inserted into the NAME Attrib of the Elements <tag>
            'Ex: name = "OrderID1"
            '    NOTE: Dynamic_name = Fixed_name {Dynamic_Format} 
            '    => Fixed_name = OrderID = NAME TEXT
            '    => Dynamic_Format = 1 or #1# = NAME ENDING 

            'Adjust the Target Name so it can be compared with the ADJUSTED Elem Names
            strActionName = AdjustDynamicNameOrID(.ElemName)

            If Not mobjDiagnostics Is Nothing Then
               If mobjDiagnostics.IsTraceOn = True Then
                  mobjDiagnostics.AddTraceDivider("-", 2, 100, genmTraceLineColor.eTraceDefault)
                  mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, _
                                               "Trim candidates to Elems that match Target Element's 'ADJUSTED' NAME => Orig Target Name('" & _
                                                .ElemName & "'); Adjusted Target Name('" & strActionName & "'", _
                                                2, 0, False, genmTraceLineColor.eTraceDefault, True, False)
                  ' The counter is always 0 here. With tracing off the listing loop never ran, and
                  ' with tracing on it is reset after that loop.
                  intCurrentCandidate = 0 'Reset the Candidate Counter to ALWAYS start fresh with 0
               End If
            End If

            'Trim the returned Candidate List to what matches the Dynamic Elem Criterion
            'in the Target Action details
            objCandidates = New CSearchCandidates(mobjDiagnostics, genmSearchCandidateType.eGetElement)
            ' The counter is advanced first, so candidates are numbered from 1 in the trace.
            For Each objElem In objHTMLElems
               intCurrentCandidate = intCurrentCandidate + 1

               ' Only the NAME attribute takes part in this first pass. The ID attribute is not
               ' read.
               strElemDynamicValue = mobjTargetBrowserHelper.GetElemAttribute(objElem, _
                                                                              genmElemAttribute.eNameAttrib, Nothing)

               If Not mobjDiagnostics Is Nothing Then
                  If mobjDiagnostics.IsTraceOn = True Then strTemp_OrigElemName = strElemDynamicValue
               End If

               'Get the Dynamic Elem Value that we are using from the Elem; we will
               'next compare it to the Dynamic Value in the Target HTMLElem Criterion 
               'Value obtained from the Action Criterion data
               If strElemDynamicValue <> "" Then
                  strElemDynamicValue = AdjustDynamicNameOrID(strElemDynamicValue)
               End If

               If Not mobjDiagnostics Is Nothing Then
                  If mobjDiagnostics.IsTraceOn = True Then
                     mobjDiagnostics.AddElemTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, _
                                                      "Examine Candidate Elem(" & intCurrentCandidate & ")", _
                                                      objElem, 2, genmTraceLineColor.eTraceDefault)
                     mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, _
                                                  "-> Elem(" & intCurrentCandidate & _
                                                  "): ORIG Elem Name='" & strTemp_OrigElemName & _
                                                  "'; ADJUSTED Elem Name='" & strElemDynamicValue & _
                                                  "'", _
                                                  2, 0, False, genmTraceLineColor.eTraceDefault, True, False)
                  End If
               End If

               'BASIS => Match when IE Elem NameValue(1) EQUAL DBValue(1)
               If UCase$(strActionName) = UCase$(strElemDynamicValue) Then
                  ' Candidates are stored by browser key, document key and sourceIndex rather than
                  ' by element reference. Later code resolves them back to elements.
                  objCandidates.AddElemCandidate(objHTMLDoc.ParentBrowserKey, objHTMLDoc.Key, objElem.sourceIndex)
                  'We have a match, so Trace Report it
                  If Not mobjDiagnostics Is Nothing Then
                     If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceDivider("*", 2, 100, genmTraceLineColor.eTraceDefault)
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, _
                                                     "Elem(" & intCurrentCandidate & _
                                                     ") -> (SourceIndex=" & objElem.sourceIndex & _
                                                     ") MATCHES Target's ADJUSTED Elem NAME -> ADD Element to collection of Candidates!!", _
                                                     3, 0, False, genmTraceLineColor.eTraceDefault, True, False)
                        mobjDiagnostics.AddTraceDivider("*", 2, 100, genmTraceLineColor.eTraceDefault)
                     End If
                  End If
               Else
                  If Not mobjDiagnostics Is Nothing Then
                     If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, _
                                                     "Elem(" & intCurrentCandidate & _
                                                     ") -> (SourceIndex=" & objElem.sourceIndex & _
                                                     ") FAILED to match Target's ADJUSTED Elem NAME.", _
                                                     2, 0, False, genmTraceLineColor.eTraceDefault, True, False)
                     End If
                  End If
               End If
            Next
            If Not mobjDiagnostics Is Nothing Then
               If mobjDiagnostics.IsTraceOn = True Then
                  mobjDiagnostics.AddTraceDivider("-", 2, 100, genmTraceLineColor.eTraceDefault)
                  mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, _
                                               "Found " & objCandidates.Count & _
                                               " candidate(s) that Matched Target's ADJUSTED Elem NAME='" & strActionName & "'", _
                                               2, 0, False, genmTraceLineColor.eTraceDefault, True, False)
               End If
            End If
            'Copy over the Tentative Elems found at this point to the Elem Ptr Candidates Collection
            'ONLY using the ones that match the Target Elem
            Dim intNumOfBaseElemPtrs As Integer = objCandidates.Count
            For intCurrentCandidate = 1 To intNumOfBaseElemPtrs
               ' Each stored candidate is resolved back to its element so the older element test
               ' can check it.
               objElem = GetSearchCandidate_Elem(objCandidates.Item(intCurrentCandidate))
               If Not mobjDiagnostics Is Nothing Then
                  If mobjDiagnostics.IsTraceOn = True Then
                     mobjDiagnostics.AddElemTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, _
                                                      "Examine Candidate Elem(" & intCurrentCandidate & ")", _
                                                      objElem, 2, genmTraceLineColor.eTraceDefault)
                  End If
               End If
               ' Only elements that pass this second test reach the caller's collection, so name
               ' matches alone are not enough.
               If IsHTMLElem_PreVer6_7(objElem, objAction, False, True) = True Then
                  ' Added to the caller's collection with the same key form as the temporary list.
                  objElemCandidates.AddElemCandidate(objHTMLDoc.ParentBrowserKey, objHTMLDoc.Key, objElem.sourceIndex)
                  If Not mobjDiagnostics Is Nothing Then
                     If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceDivider("*", 2, 100, genmTraceLineColor.eTraceDefault)
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, _
                                                     "Elem(" & intCurrentCandidate & _
                                                     ") -> (SourceIndex=" & objElem.sourceIndex & _
                                                     ") MATCHES Target Elem > ADD Element to collection of Candidates!!", _
                                                     3, 0, False, genmTraceLineColor.eTraceDefault, True, False)
                        mobjDiagnostics.AddTraceDivider("*", 2, 100, genmTraceLineColor.eTraceDefault)
                     End If
                  End If
               Else
                  If Not mobjDiagnostics Is Nothing Then
                     If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, _
                                                     "Elem(" & intCurrentCandidate & _
                                                     ") -> (SourceIndex=" & objElem.sourceIndex & _
                                                     ") FAILED to match Target Elem.", _
                                                     2, 0, False, genmTraceLineColor.eTraceDefault, True, False)
                     End If
                  End If
               End If
            Next intCurrentCandidate
         End If
      End With
CleanUp:
      On Error Resume Next
      ' The temporary name-match list is disposed here. Only the caller's collection keeps the
      ' results.
      If Not objCandidates Is Nothing Then
         objCandidates.Dispose()
         objCandidates = Nothing
      End If

      objHTMLElems = Nothing
      objElem = Nothing
      If Not mobjDiagnostics Is Nothing Then
         If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod, 2, genmTraceLineColor.eTraceDefault)
      End If
      Exit Sub
ErrSection:
      With Err()
         If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
               mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, .Number, .Description, 0, genmTraceLineColor.eTraceErr)
            End If
         End If
      End With
      Resume Next
   End Sub

#End Region

End Class
