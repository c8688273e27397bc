' Lets the user edit an expression next to a live view of the botflow's variables, and hands the
' edited text back through the same CExpBldrArgs object the caller passed in. The caller sets
' Session, which binds the variables view, and ExpBldrArgs, which fills the title and the text
' box. The user then double-clicks variables to insert tokens, and may press Evaluate to see the
' translated result. OK copies the text back into the args, and Cancel leaves them as they were.
Option Explicit On

Imports FOXSession

Namespace Global.FOXControls

    ''' <summary>What the expression builder edits: an expression (text with tokens) and its title.</summary>
    Public Class CExpBldrArgs
        Public Property Title As String = "Expression"
        ''' <summary>The expression (in: what the field holds; out: what the user built, after OK).</summary>
        Public Property Expression As String = String.Empty
    End Class

    ''' <summary>
    ''' The expression builder: the expression being built, the botflow's variables (double-click
    ''' puts a variable's token [%Name] at the cursor) and what the expression comes to now. The
    ''' main window shows the variables' menu for it (ShowContextMenu) and uses its variables view
    ''' for the menu's commands (SetContext).
    ''' </summary>
    Public Class frmExpressionBuilder
        Inherits Form

        ''' <summary>
        ''' Raised after SetContext, so the main window's menu commands already act on this form's
        ''' variables view when the menu appears. The view reported is always Variables.
        ''' </summary>
        Public Event ShowContextMenu(ByVal pntMouseLoc As Point, ByVal venmView As FOXEnum.genmExpressionBuilderView)
        ''' <summary>
        ''' Hands the variables view to the main window. It is raised on each activation and before
        ''' each context menu.
        ''' </summary>
        Public Event SetContext(ByRef objItemsView As ucItemsView)

        Private ReadOnly txtExpression As New TextBox
        Private ReadOnly txtResult As New TextBox
        Private WithEvents ucVariables As New ucItemsView
        Private WithEvents btnEvaluate As New Button
        Private WithEvents btnOK As New Button
        Private mobjSession As CSession
        ''' <summary>
        ''' Starts as a default instance, so the getter and btnOK_Click never see Nothing even if
        ''' the caller never sets ExpBldrArgs.
        ''' </summary>
        Private mobjArgs As New CExpBldrArgs

        Public Sub New()
            Dim lblResult As New Label With {.Text = "Comes to:"}
            Dim btnCancel As New Button With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel}
            Me.Text = "Expression"
            Me.FormBorderStyle = FormBorderStyle.Sizable
            Me.StartPosition = FormStartPosition.CenterParent
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(520, 400)
            txtExpression.Name = "txtExpression"
            txtExpression.Multiline = True
            txtExpression.SetBounds(10, 10, 500, 70)
            txtExpression.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
            ucVariables.Name = "ucVariables"
            ucVariables.ItemsViewType = ucItemsView.menmItemsViewType.PickerView
            ucVariables.SetBounds(10, 88, 500, 220)
            ucVariables.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Bottom
            btnEvaluate.Name = "btnEvaluate"
            btnEvaluate.Text = "Evaluate"
            btnEvaluate.SetBounds(10, 318, 80, 25)
            btnEvaluate.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
            lblResult.SetBounds(96, 322, 64, 20)
            lblResult.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
            txtResult.Name = "txtResult"
            txtResult.ReadOnly = True
            txtResult.SetBounds(164, 319, 346, 22)
            txtResult.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom Or AnchorStyles.Right
            btnOK.Name = "btnOK"
            btnOK.Text = "OK"
            btnOK.SetBounds(354, 364, 75, 25)
            btnOK.Anchor = AnchorStyles.Right Or AnchorStyles.Bottom
            btnCancel.SetBounds(435, 364, 75, 25)
            btnCancel.Anchor = AnchorStyles.Right Or AnchorStyles.Bottom
            Me.Controls.AddRange(New Control() {txtExpression, ucVariables, btnEvaluate, lblResult, txtResult, btnOK, btnCancel})
            ' Escape closes the form through btnCancel, whose DialogResult is Cancel, without
            ' touching mobjArgs. OK has no DialogResult of its own and sets one in its handler
            ' after copying the text.
            Me.CancelButton = btnCancel
        End Sub

        Public Property Session As CSession
            Get
                Return mobjSession
            End Get
            Set(value As CSession)
                mobjSession = value
                ucVariables.Session = value
                ucVariables.SwitchView(FOXEnum.genmViewCenterView.Variables, True)
            End Set
        End Property

        Public Property ExpBldrArgs As CExpBldrArgs
            Get
                Return mobjArgs
            End Get
            Set(value As CExpBldrArgs)
                ' Nothing is replaced by a fresh default object, so the title falls back to
                ' "Expression" and the text box is cleared. Any other object is kept as given, so
                ' OK later writes into the caller's instance.
                mobjArgs = If(value, New CExpBldrArgs)
                Me.Text = mobjArgs.Title
                txtExpression.Text = mobjArgs.Expression
            End Set
        End Property

        ''' <summary>What the expression comes to with the variables' values now (tokens translated).</summary>
        Public Function Evaluate() As String
            ' Without a session or core nothing can be translated, so the text comes back
            ' unchanged, tokens included.
            If mobjSession Is Nothing OrElse mobjSession.Core Is Nothing Then Return txtExpression.Text
            Return mobjSession.Core.TranslateEntireString(txtExpression.Text)
        End Function

        Protected Overrides Sub OnActivated(e As EventArgs)
            MyBase.OnActivated(e)
            ' Sent again on every activation, so after another window was active the main window's
            ' commands once more act on this variables view.
            RaiseEvent SetContext(ucVariables)
        End Sub

        Private Sub ucVariables_ShowContextMenu(ByVal pntMouseLoc As Point, ByVal venmCurrentView As FOXEnum.genmViewCenterView) Handles ucVariables.ShowContextMenu
            RaiseEvent SetContext(ucVariables)
            RaiseEvent ShowContextMenu(pntMouseLoc, FOXEnum.genmExpressionBuilderView.Variables)
        End Sub

        Private Sub ucVariables_ItemPicked(ByVal strKey As String) Handles ucVariables.ItemPicked
            Call InsertVariableToken()
        End Sub

        ''' <summary>Puts the selected variable's token at the cursor of the expression.</summary>
        Public Sub InsertVariableToken()
            If ucVariables.Grid.CurrentRow Is Nothing Then Exit Sub
            ' The first cell of the current row is taken as the variable's name and wrapped as
            ' [%Name].
            Dim strToken As String = "[%" & CStr(ucVariables.Grid.CurrentRow.Cells(0).Value) & "]"
            Dim intAt As Integer = txtExpression.SelectionStart
            ' The token goes in at the cursor and does not replace any selected text. Example:
            ' text "a+b" with the cursor at 2 and the variable Total gives "a+[%Total]b".
            txtExpression.Text = txtExpression.Text.Insert(intAt, strToken)
            ' Assigning Text moves the cursor, so it is put back just after the token: 2 + 8 = 10
            ' in the example above.
            txtExpression.SelectionStart = intAt + strToken.Length
        End Sub

        Private Sub btnEvaluate_Click(sender As Object, e As EventArgs) Handles btnEvaluate.Click
            txtResult.Text = Evaluate()
        End Sub

        Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
            ' Writes into the args object the caller supplied, which is how the caller reads the
            ' result after the dialog returns OK.
            mobjArgs.Expression = txtExpression.Text
            Me.DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
