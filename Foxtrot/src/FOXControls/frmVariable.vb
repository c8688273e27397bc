' Builds in code a dialog that edits one variable's name, kind, value and description, and closes
' with OK only once the name passes validation. The shared LayOutFields stacks label and control
' pairs 32 pixels apart. TypeName gives the display text for each kind, and the combo's index maps
' back into maryTypes in the same order. A caller fills the properties and SetExistingNames before
' ShowDialog and reads the properties after OK. btnOK_Click refuses blank names, names with
' reserved characters and names already in the list.
Option Explicit On

Namespace Global.FOXControls

    ''' <summary>
    ''' Adds or edits a variable of the botflow: its name, kind of value and value (the items view's
    ''' "add variable" and "edit variable"). The controls are named (txtName, cboType, txtValue,
    ''' txtDescription, btnOK, btnCancel).
    ''' </summary>
    Public Class frmVariable
        Inherits Form

        Private ReadOnly txtName As New TextBox
        Private ReadOnly cboType As New ComboBox
        Private ReadOnly txtValue As New TextBox
        Private ReadOnly txtDescription As New TextBox
        Private WithEvents btnOK As New Button
        ''' <summary>
        ''' Names the entered name must not match, compared ignoring case. It is empty until
        ''' SetExistingNames fills it, so any well-formed name passes by default.
        ''' </summary>
        Private ReadOnly mlstExistingNames As New List(Of String)

        ''' <summary>
        ''' Order of the kinds in the combo box: item i of cboType stands for maryTypes(i), and
        ''' VariableType relies on this in both directions.
        ''' </summary>
        Private Shared ReadOnly maryTypes() As FOXEnum.genmVariableDataType = {
            FOXEnum.genmVariableDataType.Str, FOXEnum.genmVariableDataType.Lng, FOXEnum.genmVariableDataType.Dbl,
            FOXEnum.genmVariableDataType.Dat, FOXEnum.genmVariableDataType.Bln}

        ''' <summary>The field dialogs' layout (variable, credential, button): a fixed dialog titled strTitle, each field under the last with its label beside it.</summary>
        Friend Shared Sub LayOutFields(ByVal frmDialog As Form, ByVal strTitle As String, ByVal objSize As Size, ByVal aryFields() As Tuple(Of String, Control))
            frmDialog.Text = strTitle
            frmDialog.FormBorderStyle = FormBorderStyle.FixedDialog
            frmDialog.StartPosition = FormStartPosition.CenterParent
            frmDialog.MinimizeBox = False
            frmDialog.MaximizeBox = False
            frmDialog.ShowInTaskbar = False
            frmDialog.ClientSize = objSize
            ' Fields start 12 pixels down and each row takes 32. For example, the fourth field's
            ' box is at 12 + 3 × 32 = 108, and its label is 3 pixels lower at 111.
            Dim intTop As Integer = 12
            For Each objPair In aryFields
                Dim lblField As New Label With {.Text = objPair.Item1}
                lblField.SetBounds(10, intTop + 3, 80, 20)
                ' Every control is set to 250 × 22 at left 96, whatever its own size was.
                objPair.Item2.SetBounds(96, intTop, 250, 22)
                frmDialog.Controls.Add(lblField)
                frmDialog.Controls.Add(objPair.Item2)
                intTop += 32
            Next
        End Sub

        Public Sub New()
            Dim btnCancel As New Button
            ' Four rows end at 108 + 22 = 130, which leaves room for the buttons at 154 in the
            ' 190-high client area.
            LayOutFields(Me, "Variable", New Size(360, 190), {Tuple.Create("Name", CType(txtName, Control)), Tuple.Create("Kind", CType(cboType, Control)),
                                                                                 Tuple.Create("Value", CType(txtValue, Control)), Tuple.Create("Description", CType(txtDescription, Control))})
            txtName.Name = "txtName"
            cboType.Name = "cboType"
            cboType.DropDownStyle = ComboBoxStyle.DropDownList
            For Each venmType In maryTypes
                ' The text comes from TypeName, so the list reads Text, Whole number, Number,
                ' Date, Yes/No.
                cboType.Items.Add(TypeName(venmType))
            Next
            ' Starts on the first kind (Str, shown as Text), so VariableType has a value even if
            ' it is never set.
            cboType.SelectedIndex = 0
            txtValue.Name = "txtValue"
            txtDescription.Name = "txtDescription"
            btnOK.Name = "btnOK"
            btnOK.Text = "OK"
            ' OK has no DialogResult of its own. A click or Enter runs btnOK_Click, and the dialog
            ' closes only when that handler sets DialogResult.OK.
            btnOK.SetBounds(190, 154, 75, 25)
            btnCancel.Name = "btnCancel"
            btnCancel.Text = "Cancel"
            btnCancel.DialogResult = DialogResult.Cancel
            btnCancel.SetBounds(271, 154, 75, 25)
            Me.Controls.Add(btnOK)
            Me.Controls.Add(btnCancel)
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
        End Sub

        Friend Shared Function TypeName(ByVal venmType As FOXEnum.genmVariableDataType) As String
            Select Case venmType
                Case FOXEnum.genmVariableDataType.Lng : Return "Whole number"
                Case FOXEnum.genmVariableDataType.Dbl : Return "Number"
                Case FOXEnum.genmVariableDataType.Dat : Return "Date"
                Case FOXEnum.genmVariableDataType.Bln : Return "Yes/No"
                ' Str, and any kind other than the four named above, shows as Text.
                Case Else : Return "Text"
            End Select
        End Function

        ''' <summary>The names already used (a new or renamed variable may not take one of them).</summary>
        Public Sub SetExistingNames(ByVal lstNames As IEnumerable(Of String))
            mlstExistingNames.Clear()
            ' Replaces the earlier list rather than adding to it. The names are copied into the
            ' list at this call.
            mlstExistingNames.AddRange(lstNames)
        End Sub

        Public Property VariableName As String
            Get
                ' Trimmed, so leading and trailing spaces are neither returned nor part of the
                ' checks in btnOK_Click.
                Return txtName.Text.Trim
            End Get
            Set(value As String)
                txtName.Text = value
            End Set
        End Property

        Public Property VariableType As FOXEnum.genmVariableDataType
            Get
                ' Math.Max turns a SelectedIndex of -1 (no selection) into 0, so the first kind is
                ' returned.
                Return maryTypes(Math.Max(0, cboType.SelectedIndex))
            End Get
            Set(value As FOXEnum.genmVariableDataType)
                Dim intIndex As Integer = Array.IndexOf(maryTypes, value)
                ' A kind not in maryTypes gives IndexOf -1, and the combo then falls back to the
                ' first kind, Text.
                cboType.SelectedIndex = Math.Max(0, intIndex)
            End Set
        End Property

        Public Property VariableValue As String
            Get
                Return txtValue.Text
            End Get
            Set(value As String)
                txtValue.Text = value
            End Set
        End Property

        Public Property VariableDescription As String
            Get
                Return txtDescription.Text
            End Get
            Set(value As String)
                txtDescription.Text = value
            End Set
        End Property

        Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
            Dim strName As String = VariableName
            ' A blank name, or one containing any of [ ] % ! * ^ # @, keeps the dialog open. For
            ' example, "Total#" is refused.
            If strName = "" OrElse strName.IndexOfAny("[]%!*^#@".ToCharArray()) >= 0 Then
                MsgBox("Please enter a name without the characters [ ] % ! * ^ # @.", MsgBoxStyle.Exclamation, "Variable")
                Exit Sub
            End If
            ' Ignores case, so with "Count" listed, "COUNT" is refused. A variable being edited
            ' keeps its own name only if the caller leaves that name out of SetExistingNames.
            If mlstExistingNames.Exists(Function(s) String.Equals(s, strName, StringComparison.OrdinalIgnoreCase)) Then
                MsgBox("There is already a variable named """ & strName & """.", MsgBoxStyle.Exclamation, "Variable")
                Exit Sub
            End If
            ' Setting DialogResult on a modal form closes it.
            Me.DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
