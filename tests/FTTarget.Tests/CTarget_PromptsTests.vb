' Executes the question action through the target's prompts part while a timer plays the user.
' Once the question form shows a visible Paris button, the timer moves the real cursor to the
' button's centre and clicks. The question, answers, default answer and cancel answer are added as
' properties named by the constants. The timer's ticks run only while messages are processed, and
' the open prompt does that during Execute_Question.
Option Strict Off
Option Explicit On

Imports FTScriptProject
Imports GalvoTra
Imports MiraRex.CConstants
Imports Xunit

''' <summary>
''' The question action executed through the session's target: the prompt shows the question with
''' one button per answer, and the answer whose button the user clicks comes back.
''' </summary>
Public Class CTarget_PromptsTests
    Implements IDisposable

    ''' <summary>
    ''' Flags for mouse_event: a left button down followed by a left button up makes one click.
    ''' </summary>
    Private Const MOUSEEVENTF_LEFTDOWN As Integer = &H2
    Private Const MOUSEEVENTF_LEFTUP As Integer = &H4
    Private Declare Function SetCursorPos Lib "user32.dll" (ByVal x As Integer, ByVal y As Integer) As Boolean
    Private Declare Sub mouse_event Lib "user32.dll" (ByVal dwFlags As Integer, ByVal dx As Integer, ByVal dy As Integer, ByVal dwData As Integer, ByVal dwExtraInfo As IntPtr)

    Private ReadOnly mobjTarget As FTTarget.CTarget = NewTarget()

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjTarget.Dispose()
    End Sub

    <Fact>
    Public Sub QuestionReturnsTheAnswerWhoseButtonIsClicked()
        Dim objAction As New CAction With {.ActionType = genmAction.Question}
        With mobjTarget.Target_Prompts
            For Each objProp In {New Object() {genm.strQUESTIONPLAINTEXT, "Which city?"}, New Object() {genm.strQUESTION, "{\rtf1 Which city?}"},
                                 New Object() {genm.strANSWERS, "Oslo, Paris, Rome"}, New Object() {genm.strDEFAULTANSWER, "Oslo"},
                                 New Object() {genm.strCANCELANSWER, "Rome"}}
                AddProp(objAction, New MiraRex.CConstants().GetConst(CType(objProp(0), genm)).ToString, objProp(1))
            Next
        End With

        ' The user clicks "Paris" once the prompt is up.
        Dim tmrUser As New Timer With {.Interval = 300}
        AddHandler tmrUser.Tick,
            Sub()
                ' Buttons may sit inside containers, so every control is walked, and only a
                ' visible button whose text is Paris counts.
                Dim objButton As Button = Application.OpenForms.OfType(Of FTTarget.frmPrompt_QuestionAction)().SelectMany(Function(f) AllControls(f)).OfType(Of Button)().FirstOrDefault(Function(b) b.Text = "Paris" AndAlso b.Visible)
                If objButton Is Nothing Then Exit Sub
                ' Stopping the timer first prevents a second click on a later tick.
                tmrUser.Stop()
                ' SetCursorPos takes screen coordinates, so the button's centre is converted from
                ' client to screen coordinates.
                Dim pntCentre As Point = objButton.PointToScreen(New Point(objButton.Width \ 2, objButton.Height \ 2))
                SetCursorPos(pntCentre.X, pntCentre.Y)
                mouse_event(MOUSEEVENTF_LEFTDOWN, 0, 0, 0, IntPtr.Zero)
                mouse_event(MOUSEEVENTF_LEFTUP, 0, 0, 0, IntPtr.Zero)
            End Sub
        tmrUser.Start()

        Dim strAnswer As String = "", strErrMsg As String = ""
        Assert.True(mobjTarget.Target_Prompts.Execute_Question(AsCurrentAction(mobjTarget, objAction), strAnswer, strErrMsg), strErrMsg)
        ' The timer is disposed once the prompt has returned, before the answer is checked.
        tmrUser.Dispose()
        Assert.Equal("Paris", strAnswer)
    End Sub

    ''' <summary>
    ''' Walks the tree depth first, yielding each child before that child's own children.
    ''' </summary>
    Private Shared Iterator Function AllControls(ByVal objParent As Control) As IEnumerable(Of Control)
        For Each objChild As Control In objParent.Controls
            Yield objChild
            For Each objGrandChild As Control In AllControls(objChild)
                Yield objGrandChild
            Next
        Next
    End Function

End Class
