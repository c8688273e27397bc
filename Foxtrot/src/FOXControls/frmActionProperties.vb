Option Explicit On

Imports FTScriptProject
Imports FOXSession

Namespace Global.FOXControls

    ''' <summary>
    ''' Edits an action: its caption and its extended properties (name / value), the values the run
    ''' reads (VARIABLE and VALUE of a Set Variable, ITEMA / OPERATOR / ITEMB of an If, LOOPTYPE and
    ''' LOOPENDVALUE of a loop ...). A new row adds a property. With ReadOnlyView the form only
    ''' shows them (the task editor's "details"). A text property (text takes tokens) can be built in
    ''' the expression builder (Expression...), which writes the expression back into its row.
    ''' </summary>
    Public Class frmActionProperties
        Inherits Form

        Private WithEvents txtCaption As New TextBox
        Private WithEvents grdProperties As New DataGridView
        Private WithEvents btnOK As New Button
        Private WithEvents btnCancel As New Button
        Private WithEvents btnExpression As New Button
        Private ReadOnly lblCaption As New Label
        Private ReadOnly lblTitle As New Label
        Private mobjAction As CAction
        Private mblnReadOnly As Boolean

        Public Sub New()
            Me.Text = "Action"
            Me.FormBorderStyle = FormBorderStyle.Sizable
            Me.StartPosition = FormStartPosition.CenterParent
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(460, 360)
            lblTitle.SetBounds(10, 8, 440, 20)
            lblTitle.Font = New Font(Me.Font, FontStyle.Bold)
            lblCaption.SetBounds(10, 34, 60, 20)
            lblCaption.Text = "Caption"
            txtCaption.Name = "txtCaption"
            txtCaption.SetBounds(74, 32, 376, 22)
            txtCaption.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
            With grdProperties
                .SetBounds(10, 62, 440, 250)
                .Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Bottom
                .Name = "grdProperties"
                .Columns.Add("colName", "Property")
                .Columns.Add("colValue", "Value")
                .Columns(0).Width = 150
                .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .RowHeadersVisible = False
                .AllowUserToDeleteRows = False
            End With
            btnOK.Name = "btnOK"
            btnOK.Text = "OK"
            btnOK.SetBounds(294, 324, 75, 25)
            btnOK.Anchor = AnchorStyles.Right Or AnchorStyles.Bottom
            btnCancel.Name = "btnCancel"
            btnCancel.Text = "Cancel"
            btnCancel.DialogResult = DialogResult.Cancel
            btnCancel.SetBounds(375, 324, 75, 25)
            btnCancel.Anchor = AnchorStyles.Right Or AnchorStyles.Bottom
            btnExpression.Name = "btnExpression"
            btnExpression.Text = "Expression..."
            btnExpression.Enabled = False
            btnExpression.SetBounds(10, 324, 100, 25)
            btnExpression.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
            Me.Controls.AddRange(New Control() {lblTitle, lblCaption, txtCaption, grdProperties, btnOK, btnCancel, btnExpression})
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
        End Sub

        ''' <summary>The session whose main window shows the expression builder (none: no Expression...).</summary>
        Public Property Session As CSession

        ''' <summary>The action shown; set before ShowDialog (with its kind's name as the title).</summary>
        Public Sub SetAction(ByVal objAction As CAction, ByVal strActionName As String, Optional ByVal blnReadOnly As Boolean = False)
            mobjAction = objAction
            mblnReadOnly = blnReadOnly
            lblTitle.Text = strActionName
            Me.Text = strActionName
            txtCaption.Text = objAction.Caption
            txtCaption.ReadOnly = blnReadOnly
            grdProperties.Rows.Clear()
            For Each objProperty As JalriRel.CProperty In objAction.ExtProp
                Dim strValue As String = String.Empty
                If objProperty.Value IsNot Nothing AndAlso Not IsDBNull(objProperty.Value) Then strValue = CStr(objProperty.Value)
                grdProperties.Rows.Add(objProperty.Name, strValue)
            Next
            grdProperties.ReadOnly = blnReadOnly
            grdProperties.AllowUserToAddRows = Not blnReadOnly
            btnCancel.Visible = Not blnReadOnly
            btnExpression.Visible = Not blnReadOnly
        End Sub

        ''' <summary>Writes the caption and the property rows back to the action (the caller does it after OK).</summary>
        Public Sub ApplyToAction()
            mobjAction.Caption = txtCaption.Text
            For Each objRow As DataGridViewRow In grdProperties.Rows
                If objRow.IsNewRow Then Continue For
                Dim strName As String = CStr(objRow.Cells(0).Value)
                If strName Is Nothing OrElse strName.Trim = "" Then Continue For
                strName = strName.Trim.ToUpper
                Dim strValue As String = If(CStr(objRow.Cells(1).Value), String.Empty)
                If Not mobjAction.ExtProp.PropertyExists(strName) Then
                    ' The run reads the kinds as their enums: a new whole number is a number, the rest text.
                    Dim intNumber As Integer
                    Dim blnNumber As Boolean = Integer.TryParse(strValue, intNumber) AndAlso CStr(intNumber) = strValue
                    mobjAction.ExtProp.CreateProperty(strName, If(blnNumber, FOXEnum.genmPropertyDataType.genmEnmType, FOXEnum.genmPropertyDataType.genmStrType), FOXEnum.genmPropertyType.genmPropTypeExternal)
                End If
                mobjAction.ExtProp.SetValue(strName, strValue)
            Next
        End Sub

        Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
            grdProperties.EndEdit()
            Me.DialogResult = DialogResult.OK
        End Sub

        ''' <summary>The property of the current row when it is one of the action's text properties (text takes tokens), else "".</summary>
        Private Function TokenProperty() As String
            If mblnReadOnly OrElse Session Is Nothing OrElse grdProperties.CurrentRow Is Nothing OrElse grdProperties.CurrentRow.IsNewRow Then Return String.Empty
            Dim strName As String = If(CStr(grdProperties.CurrentRow.Cells(0).Value), String.Empty)
            If Not mobjAction.ExtProp.PropertyExists(strName) OrElse mobjAction.ExtProp.ItemByPropertyName(strName).DataType <> FOXEnum.genmPropertyDataType.Str Then Return String.Empty
            Return strName
        End Function

        Private Sub grdProperties_CurrentCellChanged(sender As Object, e As EventArgs) Handles grdProperties.CurrentCellChanged
            btnExpression.Enabled = TokenProperty() <> ""
        End Sub

        ''' <summary>Builds the current row's value in the expression builder; OK there puts the expression in the row.</summary>
        Private Sub btnExpression_Click(sender As Object, e As EventArgs) Handles btnExpression.Click
            Dim strName As String = TokenProperty()
            If strName = "" Then Exit Sub
            grdProperties.EndEdit()
            Dim objArgs As New CExpBldrArgs With {.Title = strName, .Expression = If(CStr(grdProperties.CurrentRow.Cells(1).Value), String.Empty)}
            If Session.RequestExpressionBuilder(objArgs) Then grdProperties.CurrentRow.Cells(1).Value = objArgs.Expression
        End Sub

    End Class

End Namespace
