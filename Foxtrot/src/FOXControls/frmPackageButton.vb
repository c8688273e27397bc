Option Explicit On

Namespace Global.FOXControls

    ''' <summary>
    ''' Adds or edits a button of the botflow's integration package, the button Foxtrot Extender
    ''' puts on a program's window: its text, the window it goes on (one of the open windows), an
    ''' optional menu item, and the task the button (or its menu item) runs (the items view's button
    ''' Add and Edit). The controls are named (txtText, cboWindow, txtMenuItem, cboTask, btnOK, btnCancel).
    ''' </summary>
    Public Class frmPackageButton
        Inherits Form

        Private ReadOnly txtText As New TextBox With {.Name = "txtText"}
        Private ReadOnly cboWindow As New ComboBox With {.Name = "cboWindow", .DropDownStyle = ComboBoxStyle.DropDownList}
        Private ReadOnly txtMenuItem As New TextBox With {.Name = "txtMenuItem"}
        Private ReadOnly cboTask As New ComboBox With {.Name = "cboTask", .DropDownStyle = ComboBoxStyle.DropDownList}
        Private WithEvents btnOK As New Button With {.Name = "btnOK", .Text = "OK"}

        ''' <summary>lstWindows: the captions of the windows the button may go on; lstTasks: the botflow's tasks.</summary>
        Public Sub New(ByVal lstWindows As IEnumerable(Of String), ByVal lstTasks As IEnumerable(Of String))
            Dim btnCancel As New Button With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel}
            frmVariable.LayOutFields(Me, "Button", New Size(360, 182), {Tuple.Create("Text", CType(txtText, Control)), Tuple.Create("Window", CType(cboWindow, Control)),
                                                                             Tuple.Create("Menu item", CType(txtMenuItem, Control)), Tuple.Create("Runs task", CType(cboTask, Control))})
            cboWindow.Items.AddRange(lstWindows.Cast(Of Object)().ToArray())
            cboTask.Items.Add("")
            cboTask.Items.AddRange(lstTasks.Cast(Of Object)().ToArray())
            btnOK.SetBounds(190, 146, 75, 25)
            btnCancel.SetBounds(271, 146, 75, 25)
            Me.Controls.Add(btnOK)
            Me.Controls.Add(btnCancel)
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
        End Sub

        Public Property ButtonText As String
            Get
                Return txtText.Text.Trim
            End Get
            Set(value As String)
                txtText.Text = value
            End Set
        End Property

        ''' <summary>The caption of the window chosen ("" when none).</summary>
        Public Property WindowCaption As String
            Get
                Return If(cboWindow.SelectedItem Is Nothing, String.Empty, CStr(cboWindow.SelectedItem))
            End Get
            Set(value As String)
                cboWindow.SelectedItem = value
            End Set
        End Property

        ''' <summary>The text of the button's menu item ("": a button without a menu, which runs the task itself).</summary>
        Public Property MenuItemText As String
            Get
                Return txtMenuItem.Text.Trim
            End Get
            Set(value As String)
                txtMenuItem.Text = value
            End Set
        End Property

        ''' <summary>The task run ("" when none).</summary>
        Public Property TaskName As String
            Get
                Return If(cboTask.SelectedItem Is Nothing, String.Empty, CStr(cboTask.SelectedItem))
            End Get
            Set(value As String)
                cboTask.SelectedItem = value
            End Set
        End Property

        Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
            If ButtonText = "" Then
                MsgBox("Please enter the button's text.", MsgBoxStyle.Exclamation, "Button")
                Exit Sub
            End If
            If WindowCaption = "" Then
                MsgBox("Please choose the window the button goes on.", MsgBoxStyle.Exclamation, "Button")
                Exit Sub
            End If
            Me.DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
