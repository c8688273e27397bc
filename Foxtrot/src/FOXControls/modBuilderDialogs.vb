' Gives builder code three modal prompts. Each one creates its dialog, shows it over an owner, and
' copies the user's input back through ByRef or array arguments only when the dialog ends with OK.
' AskText wraps frmAskText, ChooseFrom wraps frmChooseItem, and AskFields wraps frmAskFields. Each
' form is built entirely in its constructor and exposes its input through a read-only property.
' The Using blocks read those properties and then dispose the form, so callers never hold a form.
Option Explicit On

Namespace Global.FOXControls

    ''' <summary>
    ''' The small dialogs the builder controls ask with: a line (or a block) of text, and a choice
    ''' from a list. Plain WinForms, laid out in code; the controls carry names (txtValue,
    ''' lstChoices, btnOK, btnCancel) so that a test can fill them as a user would.
    ''' </summary>
    Friend Module modBuilderDialogs

        ''' <summary>Asks for a text; False when the user cancelled.</summary>
        Friend Function AskText(ByVal objOwner As IWin32Window, ByVal strTitle As String, ByVal strPrompt As String,
                                ByRef strValue As String, Optional ByVal blnMultiline As Boolean = False) As Boolean
            ' The current strValue becomes the starting text, so the call edits it rather than
            ' replacing it. On cancel, strValue is left as it was.
            Using frmAsk As New frmAskText(strTitle, strPrompt, strValue, blnMultiline)
                If frmAsk.ShowDialog(objOwner) <> DialogResult.OK Then Return False
                ' Value is read while the form is still alive, before the Using block disposes it.
                strValue = frmAsk.Value
                Return True
            End Using
        End Function

        ''' <summary>Asks the user to pick one of the items; False when cancelled or nothing was picked.</summary>
        Friend Function ChooseFrom(ByVal objOwner As IWin32Window, ByVal strTitle As String, ByVal strPrompt As String,
                                   ByVal lstItems As IList(Of String), ByRef strChosen As String) As Boolean
            Using frmChoose As New frmChooseItem(strTitle, strPrompt, lstItems, strChosen)
                ' Even after OK, an empty Chosen (nothing selected) counts as a cancel. strChosen
                ' is therefore only ever overwritten with an item of the list.
                If frmChoose.ShowDialog(objOwner) <> DialogResult.OK OrElse frmChoose.Chosen = "" Then Return False
                strChosen = frmChoose.Chosen
                Return True
            End Using
        End Function

        ''' <summary>Asks for several fields at once (one line each, named txtField1, txtField2 ...); False when cancelled.</summary>
        Friend Function AskFields(ByVal objOwner As IWin32Window, ByVal strTitle As String, ByVal aryNames() As String,
                                  ByVal aryValues() As String) As Boolean
            ' aryValues supplies the starting text and also receives the results, in place and
            ' index by index.
            Using frmAsk As New frmAskFields(strTitle, aryNames, aryValues)
                If frmAsk.ShowDialog(objOwner) <> DialogResult.OK Then Return False
                ' Copies exactly one value per name, so aryValues must be at least as long as
                ' aryNames. The array is written only after OK.
                For intIndex As Integer = 0 To aryNames.Length - 1
                    aryValues(intIndex) = frmAsk.FieldValue(intIndex)
                Next
                Return True
            End Using
        End Function

    End Module

    ''' <summary>Asks for the fields of a new item (a connection, a list, a log).</summary>
    Public Class frmAskFields
        Inherits Form

        ''' <summary>
        ''' One box per field, in the order of aryNames, so FieldValue(i) reads the box for name i.
        ''' </summary>
        Private ReadOnly mlstBoxes As New List(Of TextBox)

        Public Sub New(ByVal strTitle As String, ByVal aryNames() As String, ByVal aryValues() As String)
            Dim btnOK As New Button
            Dim btnCancel As New Button
            Me.Text = strTitle
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterParent
            Me.MinimizeBox = False
            Me.MaximizeBox = False
            Me.ShowInTaskbar = False
            ' The height grows 30 pixels per field plus 54 for the button strip. For example,
            ' three fields give 54 + 90 = 144.
            Me.ClientSize = New Size(380, 54 + 30 * aryNames.Length)
            For intIndex As Integer = 0 To aryNames.Length - 1
                Dim lblField As New Label With {.Text = aryNames(intIndex)}
                lblField.SetBounds(10, 13 + 30 * intIndex, 110, 20)
                ' Numbering starts at 1, so the first field is txtField1.
                Dim txtField As New TextBox With {.Name = "txtField" & CStr(intIndex + 1)}
                txtField.SetBounds(124, 10 + 30 * intIndex, 246, 22)
                ' A missing or shorter aryValues leaves the remaining boxes empty.
                If aryValues IsNot Nothing AndAlso intIndex < aryValues.Length Then txtField.Text = aryValues(intIndex)
                ' Any field whose name contains "password" in any case, such as "Proxy Password",
                ' is masked.
                If aryNames(intIndex).ToLower.Contains("password") Then txtField.UseSystemPasswordChar = True
                mlstBoxes.Add(txtField)
                Me.Controls.Add(lblField)
                Me.Controls.Add(txtField)
            Next
            btnOK.Name = "btnOK"
            btnOK.Text = "OK"
            btnOK.DialogResult = DialogResult.OK
            ' Buttons sit 34 pixels above the bottom, so they move down with the height computed
            ' from the field count.
            btnOK.SetBounds(214, Me.ClientSize.Height - 34, 75, 25)
            btnCancel.Name = "btnCancel"
            btnCancel.Text = "Cancel"
            btnCancel.DialogResult = DialogResult.Cancel
            btnCancel.SetBounds(295, Me.ClientSize.Height - 34, 75, 25)
            Me.Controls.Add(btnOK)
            Me.Controls.Add(btnCancel)
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
        End Sub

        Public ReadOnly Property FieldValue(ByVal intIndex As Integer) As String
            Get
                Return mlstBoxes(intIndex).Text
            End Get
        End Property

    End Class

    ''' <summary>Asks for one text (a name, a value, a note).</summary>
    Public Class frmAskText
        Inherits Form

        Private ReadOnly txtValue As New TextBox

        Public Sub New(ByVal strTitle As String, ByVal strPrompt As String, ByVal strValue As String, ByVal blnMultiline As Boolean)
            Dim lblPrompt As New Label
            Dim btnOK As New Button
            Dim btnCancel As New Button
            Me.Text = strTitle
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterParent
            Me.MinimizeBox = False
            Me.MaximizeBox = False
            Me.ShowInTaskbar = False
            ' Multi-line mode gives a 220-high dialog with a 140-high box; single-line mode gives
            ' 110 with one text line.
            Me.ClientSize = New Size(380, If(blnMultiline, 220, 110))
            lblPrompt.SetBounds(10, 10, 360, 20)
            lblPrompt.Text = strPrompt
            txtValue.Name = "txtValue"
            txtValue.Multiline = blnMultiline
            txtValue.ScrollBars = If(blnMultiline, ScrollBars.Vertical, ScrollBars.None)
            txtValue.SetBounds(10, 34, 360, If(blnMultiline, 140, 22))
            ' Nothing is shown as an empty box.
            txtValue.Text = If(strValue, String.Empty)
            btnOK.Name = "btnOK"
            btnOK.Text = "OK"
            btnOK.DialogResult = DialogResult.OK
            btnOK.SetBounds(214, Me.ClientSize.Height - 34, 75, 25)
            btnCancel.Name = "btnCancel"
            btnCancel.Text = "Cancel"
            btnCancel.DialogResult = DialogResult.Cancel
            btnCancel.SetBounds(295, Me.ClientSize.Height - 34, 75, 25)
            Me.Controls.AddRange(New Control() {lblPrompt, txtValue, btnOK, btnCancel})
            ' With no default button, Enter in a multi-line box starts a new line instead of
            ' pressing OK. Escape cancels in both modes.
            If Not blnMultiline Then Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
        End Sub

        Public ReadOnly Property Value As String
            Get
                Return txtValue.Text
            End Get
        End Property

    End Class

    ''' <summary>Asks the user to pick one item of a list (a connection letter, a table, a task).</summary>
    Public Class frmChooseItem
        Inherits Form

        Private ReadOnly lstChoices As New ListBox

        Public Sub New(ByVal strTitle As String, ByVal strPrompt As String, ByVal lstItems As IList(Of String), ByVal strChosen As String)
            Dim lblPrompt As New Label
            Dim btnOK As New Button
            Dim btnCancel As New Button
            Me.Text = strTitle
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterParent
            Me.MinimizeBox = False
            Me.MaximizeBox = False
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(300, 260)
            lblPrompt.SetBounds(10, 10, 280, 20)
            lblPrompt.Text = strPrompt
            lstChoices.Name = "lstChoices"
            lstChoices.SetBounds(10, 34, 280, 180)
            For Each strItem As String In lstItems
                lstChoices.Items.Add(strItem)
            Next
            ' Preselects the given item only when it is in the list. Otherwise nothing is
            ' selected, and OK alone then counts as a cancel in ChooseFrom.
            If strChosen <> "" AndAlso lstChoices.Items.Contains(strChosen) Then lstChoices.SelectedItem = strChosen
            ' Double-clicking the list closes the dialog with OK at once, taking whatever is
            ' selected at that moment.
            AddHandler lstChoices.DoubleClick, Sub() Me.DialogResult = DialogResult.OK
            btnOK.Name = "btnOK"
            btnOK.Text = "OK"
            btnOK.DialogResult = DialogResult.OK
            btnOK.SetBounds(134, 226, 75, 25)
            btnCancel.Name = "btnCancel"
            btnCancel.Text = "Cancel"
            btnCancel.DialogResult = DialogResult.Cancel
            btnCancel.SetBounds(215, 226, 75, 25)
            Me.Controls.AddRange(New Control() {lblPrompt, lstChoices, btnOK, btnCancel})
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
        End Sub

        Public ReadOnly Property Chosen As String
            Get
                ' Returns an empty string when nothing is selected, which ChooseFrom treats as no
                ' choice.
                Return If(lstChoices.SelectedItem Is Nothing, String.Empty, CStr(lstChoices.SelectedItem))
            End Get
        End Property

    End Class

End Namespace
