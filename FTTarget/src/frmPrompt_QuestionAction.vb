' Shows a question, loaded as RTF with its tokens translated through the run settings, and one
' button per distinct answer, then records the text of the button chosen. InitializePrompt does
' all the setup and must run after RunSettings is set and before the form is shown. It builds the
' buttons in a centred bottom row, or in a scrolling list panel when there are more than five
' answers or the row is too wide, then loads the question and sizes the form. While the question
' loads, a shared flag lets ContentsResized grow the question box and keeps the selection and
' focus handlers from disturbing the token replacement; afterwards those handlers keep the
' read-only text unselectable and park focus on a hidden checkbox. Clicking a button, or closing
' while a cancel answer exists, stores the answer in FinalAnswer and sets DialogResult; without a
' cancel answer, closing is refused until an answer is picked.
Option Strict On
Option Explicit On 


Imports EvlaRo.CDiag
Imports GalvoTra
Imports MiraRex
Imports FTDefine
Imports FTWin32
Imports MeltaRia.CTokens


Public Class frmPrompt_QuestionAction
    
    ''' <summary>
    ''' Optional tracer. Every trace call below checks it for Nothing and for IsTraceOn first, so
    ''' leaving it unset simply turns tracing off.
    ''' </summary>
    Private mobjDiagnostics As EvlaRo.CDiag = Nothing

#Region " Properties"

    Public Property Diagnostics As EvlaRo.CDiag
        Get
            Diagnostics = Me.mobjDiagnostics
        End Get
        Set(ByVal Value As EvlaRo.CDiag)
            Me.mobjDiagnostics = Value
        End Set
    End Property

#End Region

#Region " Variables "

    ''' <summary>
    ''' Button whose text matched strDefaultAnswer; the Shown handler focuses it. It stays Nothing
    ''' when no answer matched.
    ''' </summary>
    Private mobjDefaultButton As Button = Nothing
    ''' <summary>
    ''' Button whose text matched strCancelAnswer. Whether it is set decides how FormClosing treats
    ''' a close without an answer.
    ''' </summary>
    Private mobjCancelButton As Button = Nothing
    ''' <summary>
    ''' Upper limit for the question box height. InitializePrompt computes it before loading the
    ''' question, and ContentsResized reads it.
    ''' </summary>
    Private mintMaxRichtextboxHeight As Integer
    ''' <summary>
    ''' True only while TranslateRichtextboxTokens loads the question. ContentsResized resizes only
    ''' while it is set, and the selection and focus handlers do nothing while it is set.
    ''' </summary>
    Private mblnInitRichTextBox As Boolean = False

    ''' <summary>
    ''' Text of the handled button. It stays empty until a button is handled, which is how
    ''' FormClosing tells whether an answer was picked.
    ''' </summary>
    Private mstrFinalAnswer As String = String.Empty

    ''' <summary>
    ''' Supplies the token translator and the error state used while loading the question, so it
    ''' must be set before InitializePrompt runs.
    ''' </summary>
    Private mobjRunSettings As JalriRel.CRunSettings

#End Region


    '////////////////////////////////////////////////////////////////////////////////////////////////
    '////////////////////////////////////////////////////////////////////////////////////////////////
    '//
    '//   P R O P E R T I E S   (PUBLIC)
    '//
    '////////////////////////////////////////////////////////////////////////////////////////////////
    '////////////////////////////////////////////////////////////////////////////////////////////////

    Public ReadOnly Property FinalAnswer() As String
        Get
            ' Returns the button text as displayed, so an answer given with " & " comes back with
            ' " && ".
            Return Me.mstrFinalAnswer
        End Get
    End Property


    Public WriteOnly Property RunSettings() As JalriRel.CRunSettings
        Set(ByVal value As JalriRel.CRunSettings)
            Me.mobjRunSettings = value
        End Set
    End Property

    '////////////////////////////////////////////////////////////////////////////////////////////////
    '////////////////////////////////////////////////////////////////////////////////////////////////
    '//
    '//    E V E N T S
    '//
    '////////////////////////////////////////////////////////////////////////////////////////////////
    '////////////////////////////////////////////////////////////////////////////////////////////////
    Private Sub frmPrompt_QuestionAction_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '---------------------------------------------------------------------------------------------------------
        ' PURPOSE:  This FORM-CLOSED event tests for a CANCEL procedure button. If a Cancel button was present
        '           on the Question screen, then the handler for Button_Click is called and the form exits.
        ' NOTE:     Invoked when the CANCEL Button 'X' on the Question window is clicked or if
        '           ESC key is pressed (treated as press of the CANCEL button).
        '---------------------------------------------------------------------------------------------------------

        On Error GoTo HandleError

        '---/// TRACE ///---
        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.BLACK)
        '---/// TRACE ///---

        If Me.mobjCancelButton Is Nothing Then
            ' Without a cancel button, the close is refused with a warning until some answer has
            ' been chosen.
            If CStr(Me.mstrFinalAnswer) = "" Then
                MsgBox("Please select an answer.", MsgBoxStyle.Exclamation, "Warning")
                e.Cancel = True
            End If

        Else
            If CStr(Me.mstrFinalAnswer) = "" Then
                ' With a cancel button, closing without an answer is treated as clicking that
                ' button, so FinalAnswer then holds the cancel answer's text.
                Me.HandleButtonClick(Me.mobjCancelButton, e)
            End If

        End If

        ' Switches to Resume Next before the exit trace, so a failure while tracing cannot jump
        ' back into the handler below.
        On Error Resume Next

        '---/// TRACE ///---
        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.BLACK)
        '---/// TRACE ///---

        Exit Sub

' Logs the error number and text to the trace in red, then Resume Next carries on with the
' statement after the failing one. Every handler in this form follows the same pattern.
HandleError:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.RED)
        Resume Next

    End Sub

    Private Sub frmPrompt_QuestionAction_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        '---------------------------------------------------------------------------------------------------------
        ' PURPOSE:  Hide the focus checkbox and set up the read-only question area.
        '---------------------------------------------------------------------------------------------------------

        On Error GoTo HandleError

        '---/// TRACE ///---
        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.BLACK)
        '---/// TRACE ///---

        Me.Text = "Question"

        ' The checkbox is parked off-screen with TabIndex 0, so it can take the initial focus
        ' without being seen. rtfQuestion_GotFocus also sends focus back here.
        With Me.chkFocus
            .Text = ""
            .Left = -1000
            .TabIndex = 0
        End With

        ' The question box sits 25 pixels in from the top-left corner, and that offset is reused
        ' as the margin in all the size sums in InitializePrompt. It blends with the form, has no
        ' border, and is read-only with vertical scrolling.
        With Me.rtfQuestion
            .Left = 25
            .Top = .Left
            .BackColor = Me.BackColor
            .BorderStyle = BorderStyle.None
            .ScrollBars = RichTextBoxScrollBars.Vertical
            .TabStop = False
            .MaxLength = 0
            .Multiline = True
            .Enabled = True
            .ReadOnly = True
        End With

        On Error Resume Next

        '---/// TRACE ///---
        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.BLACK)
        '---/// TRACE ///---

        Exit Sub

HandleError:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.RED)
        Resume Next

    End Sub


    Private Sub frmPrompt_QuestionAction_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        '---------------------------------------------------------------------------------------------------------
        ' PURPOSE: Set the default button as the 'default' control (activate a command button).
        '---------------------------------------------------------------------------------------------------------

        On Error GoTo HandleError

        '---/// TRACE ///---
        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.BLACK)
        '---/// TRACE ///---

        If Not Me.mobjDefaultButton Is Nothing Then
            ' Runs after InitializePrompt has created the buttons. If no button text matched
            ' strDefaultAnswer, focus stays with the hidden checkbox.
            Me.mobjDefaultButton.Focus()
        End If

        On Error Resume Next

        '---/// TRACE ///---
        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.BLACK)
        '---/// TRACE ///---

        Exit Sub

HandleError:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.RED)
        Resume Next

    End Sub


    '////////////////////////////////////////////////////////////////////////////////////////////////
    '////////////////////////////////////////////////////////////////////////////////////////////////
    '//
    '//   M E T H O D S   (PUBLIC)
    '//
    '////////////////////////////////////////////////////////////////////////////////////////////////
    '////////////////////////////////////////////////////////////////////////////////////////////////

    Public Sub InitializePrompt(strQuestion As String, strAnswers As String, strDefaultAnswer As String, strCancelAnswer As String)
        '---------------------------------------------------------------------------------------------------------
        ' PURPOSE:  Show a question constraint and allow the user to select the answer
        ' PARAMS:   strQuestion - RTF text of the question (may hold tokens)
        '           strAnswers - comma separated list of answers
        '           strDefaultAnswer - answer whose button gets the focus
        '           strCancelAnswer - answer whose button acts as the CANCEL button
        '---------------------------------------------------------------------------------------------------------

        Dim arrayAnswers() As String = Nothing
        Dim arrayButtonText() As String = Nothing
        Dim intButtonIndex As Integer
        Dim intButtonWidth As Integer

        Dim strButtonText As String
        Dim objButton As Button = Nothing

        Dim intButtonStart As Integer
        Dim i As Integer
        Dim intFrmHeight As Integer
        Dim intFrmWidth As Integer
        Dim intTotalButtonWidth As Integer
        Dim intNewFrmHeight As Integer
        Dim intNewFrmWidth As Integer

        Dim intPreferredFormWidth As Integer
        Dim intPreferredFormHeight As Integer

        Dim strAnswer As String
        Dim blnDuplicateExpectedValue As Boolean
        Dim blnUseListboxMode As Boolean
        Dim intMaxButtonWidth As Integer = 0

        On Error GoTo HandleError

        '---/// TRACE ///---
        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.BLACK)
        '---/// TRACE ///---

        intPreferredFormWidth = CInt(My.Computer.Screen.Bounds.Width * 0.8)
        ' The form may grow to 80% of the screen in each direction, for example 1536 by 864 on a
        ' 1920 by 1080 screen. The floor is 700 wide and 100 high.
        intPreferredFormHeight = CInt(My.Computer.Screen.Bounds.Height * 0.8)
        intFrmWidth = 700
        intFrmHeight = 100

        ' Splits on every comma, so an answer cannot itself contain a comma.
        Dim arrCustomAnswers As String() = strAnswers.Split(Convert.ToChar(","))
        For intButtonIndex = 0 To arrCustomAnswers.GetUpperBound(0)
            strAnswer = arrCustomAnswers(intButtonIndex).Trim()
            ' A single & would turn the next letter into a mnemonic on a button, and doubling it
            ' shows it literally. Only an & with a space on both sides is changed.
            strAnswer = strAnswer.Replace(" & ", " && ")
            blnDuplicateExpectedValue = False

            ' Empty entries, such as the middle of "Yes,,No", are skipped the same way as
            ' duplicates.
            If strAnswer = "" Then
                blnDuplicateExpectedValue = True
            ElseIf Not arrayAnswers Is Nothing Then
                '-------------------------------------------------------------------
                ' Case-Sensitive
                '-------------------------------------------------------------------
                For i = 0 To arrayAnswers.GetUpperBound(0)
                    ' Compares after trimming and & doubling, case-sensitively, so "Yes" and "yes"
                    ' each get their own button.
                    If strAnswer = arrayAnswers(i).Trim Then
                        blnDuplicateExpectedValue = True
                        Exit For
                    End If
                Next i
            End If

            If Not blnDuplicateExpectedValue Then
                '-----------------------------------------------------------------------------------------------
                ' Add a button for this answer
                '-----------------------------------------------------------------------------------------------
                If arrayAnswers Is Nothing Then
                    ' The two arrays grow together, one slot per kept answer, so an index into one
                    ' matches the other and, later, the button's Tag.
                    ReDim arrayAnswers(0)
                    ReDim arrayButtonText(0)
                Else
                    ReDim Preserve arrayAnswers(arrayAnswers.GetUpperBound(0) + 1)
                    ReDim Preserve arrayButtonText(arrayButtonText.GetUpperBound(0) + 1)
                End If
                arrayAnswers(arrayAnswers.GetUpperBound(0)) = strAnswer

                Dim objGraphics As Graphics = Me.CreateGraphics
                Dim objSize As SizeF = objGraphics.MeasureString(strAnswer, Me.Font)
                objGraphics.Dispose()
                ' The width is the measured text plus a 24-pixel margin, with a minimum of 73.
                ' Text measuring 40 gives 64, which is raised to 73; text measuring 90 gives 114.
                intButtonWidth = CInt(objSize.Width) + 24
                intButtonWidth = Math.Max(73, intButtonWidth)
                arrayButtonText(arrayAnswers.GetUpperBound(0)) = intButtonWidth.ToString

                ' The total counts a 5-pixel gap before every button except the first. Widths 73,
                ' 114 and 73 give 73+5+114+5+73 = 270.
                If arrayButtonText.GetUpperBound(0) > 0 Then intTotalButtonWidth += 5
                intTotalButtonWidth += intButtonWidth

            End If

        Next intButtonIndex

        ' More than five answers (an upper bound of 5 or more), or a total at least as wide as the
        ' preferred form width, switches to a vertical list inside a scrolling panel.
        If arrayAnswers.GetUpperBound(0) > 4 Then
            '--- Change to listbox mode
            blnUseListboxMode = True
        Else
            If intTotalButtonWidth < intPreferredFormWidth Then
                blnUseListboxMode = False
            Else
                blnUseListboxMode = True
            End If
        End If

        If blnUseListboxMode Then

            ' In list mode every button gets the widest measured width, capped at 200, so the
            ' column is even. Longer text is clipped on the button but shown in full in its
            ' tooltip.
            For intButtonIndex = 0 To arrayButtonText.GetUpperBound(0)
                intMaxButtonWidth = Math.Max(intMaxButtonWidth, CType(arrayButtonText(intButtonIndex), Int32))
            Next intButtonIndex

            intMaxButtonWidth = Math.Min(intMaxButtonWidth, 200)

            For intButtonIndex = 0 To arrayButtonText.GetUpperBound(0)
                arrayButtonText(intButtonIndex) = CType(intMaxButtonWidth, String)
            Next intButtonIndex

        End If

        With Me.pnlButtonList
            .Visible = blnUseListboxMode
            .Enabled = blnUseListboxMode
            If blnUseListboxMode Then
                .Padding = New System.Windows.Forms.Padding(0, 0, 25, 0)
                ' The scroll height allows 26 per button, 5 per gap plus 1, and 34 extra, so six
                ' answers give 156 + 26 + 34 = 216. The 25-pixel right padding is added to the
                ' panel width beside the buttons.
                .AutoScrollMinSize = New Size(0, ((26 * (arrayAnswers.GetUpperBound(0) + 1)) + ((5 * arrayAnswers.GetUpperBound(0)) + 1)) + 34)
                .Width = intMaxButtonWidth + .Padding.Right
            End If

        End With

        '-----------------------------------------------------------------------------------------------
        ' Position the 'action' buttons, at the bottom of the form.
        '-----------------------------------------------------------------------------------------------
        If Not blnUseListboxMode Then
            ' Centres the row. A client width of 684 and a total of 270 give a start of 207.
            intButtonStart = CInt((Me.ClientSize.Width - intTotalButtonWidth) / 2)
        Else
            intButtonStart = 0
        End If

        For intButtonIndex = 0 To arrayAnswers.GetUpperBound(0)

            strButtonText = arrayAnswers(intButtonIndex)
            objButton = New Button()
            '-----------------------------------------------------------------------------------------------
            ' Add a message handler for the Answer Button's Click event.
            '-----------------------------------------------------------------------------------------------
            AddHandler objButton.Click, AddressOf Me.HandleButtonClick

            With objButton
                .Text = strButtonText
                ' Tag holds the answer's index in arrayAnswers and arrayButtonText.
                .Tag = intButtonIndex

                .Height = 26
                .Width = CInt(arrayButtonText(intButtonIndex))

                .Font = New Font("Tahoma", 8.5!)

                '--- Hide the button until it's placed correctly
                .Visible = False
            End With
            
            '--- Add it to the form's heirarchy of controls
            If Not blnUseListboxMode Then
                ' In row mode the button goes straight on the form; in list mode it goes into the
                ' panel, with a tooltip showing its full text.
                Me.Controls.Add(objButton)
            Else
                Me.pnlButtonList.Controls.Add(objButton)
                Me.ToolTip1.SetToolTip(objButton, strButtonText)
            End If
            

            '--- Now that the button has been added to the form, position it
            With objButton
                If Not blnUseListboxMode Then
                    ' Form height minus the border part equals ClientSize.Height, so the button's
                    ' bottom ends 15 pixels above the client bottom; a client height of 200 puts
                    ' Top at 159. Bottom anchoring keeps the row there when the form height
                    ' changes below.
                    .Top = Me.Height - .Height - (Me.Height - Me.ClientSize.Height) - 15
                    .Left = intButtonStart
                    intButtonStart += (.Width + 5)
                    .Anchor = AnchorStyles.Bottom
                Else
                    ' List rows step down 31 pixels from 17, so index 0 is at 17 and index 5 at
                    ' 172.
                    .Top = 17 + (intButtonIndex * (.Height + 5))
                    .Left = 0
                End If

                '--- Show the button in it's correct location
                .Visible = True

            End With

            ' Matches against the final button text, so the default and cancel answers must be
            ' given already trimmed and with any " & " doubled. Setting the form's CancelButton
            ' makes Esc click the cancel button.
            If (strButtonText = strDefaultAnswer) Then Me.mobjDefaultButton = objButton
            If (strButtonText = strCancelAnswer) Then
                Me.mobjCancelButton = objButton
                Me.CancelButton = Me.mobjCancelButton
            End If
        Next intButtonIndex


        If Not blnUseListboxMode Then
            ' Space left for the question. In row mode it is the preferred height minus the top
            ' margin, the strip below the button tops and the bottom margin: with 864, 25, a
            ' client height of 200 and tops at 159, that is 864-25-41-25 = 773. In list mode it is
            ' 864-50 = 814. It must be set before the question is loaded, because ContentsResized
            ' reads it.
            Me.mintMaxRichtextboxHeight = (intPreferredFormHeight - Me.rtfQuestion.Top) - (Me.ClientSize.Height - objButton.Top) - Me.rtfQuestion.Top
        Else
            Me.mintMaxRichtextboxHeight = (intPreferredFormHeight) - (2 * Me.rtfQuestion.Top)
        End If

        ' Loading the question fires ContentsResized, which sizes rtfQuestion to fit its content.
        Me.TranslateRichtextboxTokens(strQuestion)

        If blnUseListboxMode Then
            ' In list mode the form is made tall enough for either the whole button list or the
            ' question with its margins, whichever is taller.
            intNewFrmHeight = Me.pnlButtonList.AutoScrollMinSize.Height + (Me.Height - Me.ClientSize.Height)
            intNewFrmHeight = Math.Max(intNewFrmHeight, (2 * Me.rtfQuestion.Top) + Me.rtfQuestion.Height + (Me.Size.Height - Me.ClientSize.Height))
        Else
            ' In row mode the height is the question with its top and bottom margins, plus the
            ' title bar and borders, plus the strip from the button tops to the client bottom.
            intNewFrmHeight = (2 * Me.rtfQuestion.Top) + Me.rtfQuestion.Height + (Me.Size.Height - Me.ClientSize.Height) + (Me.ClientSize.Height - objButton.Top)
        End If

        ' Clamps the height to between 100 and 80% of the screen height.
        intNewFrmHeight = Math.Max(intNewFrmHeight, intFrmHeight)
        intNewFrmHeight = Math.Min(intNewFrmHeight, intPreferredFormHeight)
        Me.Height = intNewFrmHeight

        ' In list mode the width is still 0 here, so it becomes the 700 minimum. In row mode it is
        ' the buttons plus 40 pixels: 270 gives 310, raised to 700, and 1000 gives 1040.
        If Not blnUseListboxMode Then intNewFrmWidth = intTotalButtonWidth + 40

        intNewFrmWidth = CInt(Math.Max(intNewFrmWidth, intFrmWidth))
        intNewFrmWidth = CInt(Math.Min(intNewFrmWidth, intPreferredFormWidth))
        Me.Width = intNewFrmWidth

        '-- Adjust RichtextBox width
        If blnUseListboxMode Then
            ' The question box fills the width left of the button panel, less a 25-pixel margin on
            ' each side.
            Me.rtfQuestion.Width = Me.ClientSize.Width - Me.pnlButtonList.Width - (2 * Me.rtfQuestion.Left)
        Else
            Me.rtfQuestion.Width = Me.ClientSize.Width - (2 * Me.rtfQuestion.Left)
        End If

        On Error Resume Next
        objButton = Nothing

        '---/// TRACE ///---
        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.BLACK)
        '---/// TRACE ///---

        Exit Sub

HandleError:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.RED)
        Resume Next

    End Sub

    '////////////////////////////////////////////////////////////////////////////////////////////////
    '////////////////////////////////////////////////////////////////////////////////////////////////
    '//
    '//    M E T H O D S   (PRIVATE)
    '//
    '////////////////////////////////////////////////////////////////////////////////////////////////
    '////////////////////////////////////////////////////////////////////////////////////////////////

    Private Sub HandleButtonClick(sender As System.Object, e As EventArgs)
        '---------------------------------------------------------------------------------------------------------
        ' NOTE:     This is called when an answer button is clicked - or - when the form is closed
        '           without an answer while a CANCEL button is present
        '---------------------------------------------------------------------------------------------------------

        On Error GoTo HandleError

        '---/// TRACE ///---
        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.BLACK)
        '---/// TRACE ///---

        '---------------------------------------------------------------------------------------------------------
        ' Get the Answer selected
        '---------------------------------------------------------------------------------------------------------
        Me.mstrFinalAnswer = CType(sender, Button).Text
        ' Ends ShowDialog as the Cancel answer does, giving the owner back; FinalAnswer stays readable afterwards.
        Me.DialogResult = DialogResult.OK

        On Error Resume Next

        '---/// TRACE ///---
        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.BLACK)
        '---/// TRACE ///---

        Exit Sub

HandleError:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.RED)
        Resume Next

    End Sub

    ''' <summary>
    ''' Loads the RTF question, then repeatedly asks Core for the next token in the box's plain text
    ''' and overwrites that token's range with its translation. Each pass scans text that earlier
    ''' passes have already changed.
    ''' </summary>
    Private Sub TranslateRichtextboxTokens(strQuestion As String)

        Dim strAction As String = String.Empty
        Dim strValue As String = String.Empty
        Dim lngStart As Integer = 0
        Dim lngLength As Integer = 0

        On Error GoTo HandleError

        '---/// TRACE ///---
        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.GRAY)
        '---/// TRACE ///---

        Me.mblnInitRichTextBox = True

        ' The init flag, set just before this, keeps the selection and focus handlers idle while
        ' selections are used for replacement, and lets ContentsResized grow the box.
        Me.rtfQuestion.Rtf = strQuestion

        With Me.mobjRunSettings.Core
            While .TranslateNextTokenOnly(Me.rtfQuestion.Text, strAction, strValue, lngStart, lngLength)
                With Me.rtfQuestion
                    ' The token start is reduced by one before becoming SelectionStart, so the
                    ' translator's positions are treated as one-based.
                    .SelectionStart = lngStart - 1
                    .SelectionLength = lngLength

                    ' An action whose first two characters match the SEN_IMAGE constant names an
                    ' image file. The image is pasted over the selected token, or a missing-image
                    ' note replaces the token if the paste fails.
                    If strAction.Substring(0, 2) = Me.mobjRunSettings.Core.Constants.GetConst(CConstants.genm.SEN_IMAGE).ToString Then
                        If Not Me.InsertImage(strValue) Then
                            .SelectedText = "[MISSING IMAGE:  " + strValue + "]"
                        End If

                    Else
                        ' When the run settings report an error, the current token is removed and
                        ' translation stops, leaving any later tokens as they are.
                        If Me.mobjRunSettings.Error_Action.ErrorOccurred Then
                            .SelectedText = ""
                            GoTo Terminate
                        End If
                        .SelectedText = strValue
                    End If

                End With
            End While

        End With

' Reached both at the normal end and by the error stop. Clearing the flag lets the selection and
' focus handlers act again and stops any further auto-sizing.
Terminate:
        On Error Resume Next
        Me.mblnInitRichTextBox = False

        '---/// TRACE ///---
        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.GRAY)
        '---/// TRACE ///---

        Exit Sub

HandleError:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.RED)
        Resume Next

    End Sub

    ''' <summary>
    ''' Returns True only once the paste has run; a missing file or any error before that point
    ''' leaves it False.
    ''' </summary>
    Private Function InsertImage(ByVal strFile As String) As Boolean
        '--- Gets the name of a file to use as a bitmap image and then 
        '--- adds the bitmap to a RichTextBox control.

        On Error GoTo HandleError

        InsertImage = False

        If Not FileIO.FileSystem.FileExists(strFile) Then
            Exit Function
        End If

        Dim objImage As Image = Nothing
        Dim objSavedData As DataObject = Nothing
        objImage = Image.FromFile(strFile)

        '--- Keep the user's clipboard contents so they can be put back after the paste.
        On Error Resume Next
        ' Each clipboard format is copied under Resume Next, so a format that cannot be read is
        ' skipped rather than aborting the insert.
        Dim objClipData As IDataObject = Clipboard.GetDataObject()
        objSavedData = New DataObject
        If objClipData IsNot Nothing Then
            For Each strFormat As String In objClipData.GetFormats(False)
                objSavedData.SetData(strFormat, objClipData.GetData(strFormat, False))
            Next
        End If
        ' Restores normal error handling for placing the bitmap on the clipboard and pasting it
        ' over the current selection, which TranslateRichtextboxTokens set to the token's range.
        On Error GoTo HandleError

        '--- Copy the bitmap to the clipboard.
        Clipboard.SetImage(objImage)

        '--- Paste the bitmap into the RichTextBox.
        rtfQuestion.Paste()

        InsertImage = True
        
        GoTo Terminate

' Errors are not traced here; they fall through to the same cleanup as success.
HandleError:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

Terminate:
        On Error Resume Next
        If objImage IsNot Nothing Then objImage.Dispose()
        objImage = Nothing
        ' Puts the saved clipboard contents back. The True argument keeps them on the clipboard
        ' after the application exits.
        If objSavedData IsNot Nothing Then Clipboard.SetDataObject(objSavedData, True)

    End Function


    ''' <summary>
    ''' Win32 call that returns the scroll box position of one scrollbar of a window; nBar takes
    ''' SB_HORZ or SB_VERT.
    ''' </summary>
    Public Declare Function GetScrollPos _
        Lib "user32.dll" ( _
            ByVal hWnd As IntPtr, _
            ByVal nBar As Int32 _
        ) As Int32

    Private Const SB_HORZ As Integer = 0
    Private Const SB_VERT As Integer = 1


    '////////////////////////////////////////////////////////////////////////////////////////////////
    '////////////////////////////////////////////////////////////////////////////////////////////////
    '//
    '//    V I S U A L   E V E N T S
    '//
    '////////////////////////////////////////////////////////////////////////////////////////////////
    '////////////////////////////////////////////////////////////////////////////////////////////////


    Private Sub rtfQuestion_ContentsResized(sender As Object, e As ContentsResizedEventArgs) Handles rtfQuestion.ContentsResized
        '------------------------------------------------------------------------------------------------------------------------
        '       PURPOSE: Automatically sets the richtexbox height after new textbox paragraph lines are added
        '       NOTE: The height is only adjusted while the question text is being loaded, and is limited to the
        '             maximum height available for the richtextbox.
        '------------------------------------------------------------------------------------------------------------------------

        Dim objRichtext As RichTextBox = Nothing
        Dim intContentHeight As Integer = 0

        On Error GoTo HandleError

        ' Outside question loading, content changes leave the box height alone.
        If Not Me.mblnInitRichTextBox Then Exit Sub

        objRichtext = CType(sender, RichTextBox)

        ' The new height is the content height, at least one line of the font and at most the
        ' limit less 10 and the box's top. With a limit of 773 and a top of 25, that is at most
        ' 738.
        intContentHeight = e.NewRectangle.Height
        intContentHeight = Math.Max(intContentHeight, objRichtext.Font.Height)
        intContentHeight = Math.Min(intContentHeight, Me.mintMaxRichtextboxHeight - 10 - objRichtext.Top)

        ' Adds the border thickness (outer height minus client height) plus one, so the content
        ' area rather than the outer box gets that height. Longer text scrolls.
        intContentHeight = intContentHeight + objRichtext.Height - objRichtext.ClientSize.Height + 1

        objRichtext.Height = intContentHeight

        On Error Resume Next
        objRichtext = Nothing

        Exit Sub

HandleError:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.RED)
        Resume Next

    End Sub

    Private Sub rtfQuestion_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtfQuestion.GotFocus
        ' PURPOSE: Capture focus since the cursor is not allowed to lose focus to the user

        On Error GoTo HandleError

        ' While loading, focus is left alone so the replacement selections keep working.
        If Me.mblnInitRichTextBox Then Exit Sub

        ' Moves focus off the read-only text, so the user never gets a caret in the question.
        Me.chkFocus.Focus()
        ' NOTE: A hidden checkbox is used at form start since a default button must be set

        On Error Resume Next

        Exit Sub

HandleError:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.RED)
        Resume Next

    End Sub

    Private Sub rtfQuestion_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtfQuestion.SelectionChanged
        On Error GoTo HandleError

        If Me.mblnInitRichTextBox Then Exit Sub

        ' Outside loading, any selection is collapsed at once, so the question text cannot be
        ' highlighted.
        Me.rtfQuestion.SelectionLength = 0

        On Error Resume Next

        Exit Sub

HandleError:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.RED)
        Resume Next

    End Sub

    Private Sub rtfQuestion_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtfQuestion.TextChanged
    End Sub

    ''' <summary>
    ''' The hidden checkbox only needs to take part in tabbing until it first loses focus. After
    ''' that it leaves the tab order, so Tab moves only among the answer buttons.
    ''' </summary>
    Private Sub chkFocus_LostFocus(sender As Object, e As System.EventArgs) Handles chkFocus.LostFocus
        On Error GoTo HandleError

        '---/// TRACE ///---
        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.BLACK)
        '---/// TRACE ///---

        Me.chkFocus.TabStop = False

        On Error Resume Next

        '---/// TRACE ///---
        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.BLACK)
        '---/// TRACE ///---

        Exit Sub

HandleError:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.RED)
        Resume Next

    End Sub


End Class
