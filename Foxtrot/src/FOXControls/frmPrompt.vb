' Shows a prompt with a message and an answer box and checks the answer before it is accepted. The
' caller sets the plain properties before showing the form; OnLoad reads them once to lay the
' controls out from top to bottom. OK runs ValidationMessage and closes only when it returns "",
' so InputValue then holds an answer that passed every enabled check.
Option Explicit On

Imports FOXSession

Namespace Global.FOXControls

    ''' <summary>
    ''' The prompt a Show Prompt action shows while a botflow runs: a message and an answer the user
    ''' types (text or a number), with the checks the action sets (blank allowed, length, minimum,
    ''' maximum, typed twice). OK hands the answer back in InputValue.
    ''' </summary>
    Public Class frmPrompt
        Inherits Form

        Private ReadOnly lblMessage As New Label
        Private ReadOnly txtInput As New TextBox
        Private ReadOnly txtConfirm As New TextBox
        Private ReadOnly lblConfirm As New Label
        Private WithEvents btnOK As New Button
        ''' <summary>
        ''' It needs no Click handler: its DialogResult of Cancel closes the dialog.
        ''' </summary>
        Private ReadOnly btnCancel As New Button

        Public Sub New()
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.MinimizeBox = False
            Me.MaximizeBox = False
            Me.TopMost = True
            lblMessage.Name = "lblMessage"
            txtInput.Name = "txtInput"
            txtConfirm.Name = "txtConfirm"
            lblConfirm.Text = "Type it again:"
            btnOK.Name = "btnOK"
            btnOK.Text = "OK"
            btnCancel.Name = "btnCancel"
            btnCancel.Text = "Cancel"
            btnCancel.DialogResult = DialogResult.Cancel
            Me.Controls.AddRange(New Control() {lblMessage, txtInput, lblConfirm, txtConfirm, btnOK, btnCancel})
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
        End Sub

#Region "Properties"
        Public Property Session As CSession
        Public Property Title As String
        Public Property Message As String
        Public Property HideCancelButton As Boolean
        Public Property RequireConfirmation As Boolean
        Public Property MaskInput As Boolean
        Public Property ShowPromptFormat As FOXEnum.genmShowPromptFormat
        Public Property ShowDefaultValue As Boolean
        Public Property DefaultMessage As String
        Public Property Multiline As Boolean
        Public Property AllowBlank As Boolean
        Public Property LimitLength As Boolean
        ''' <summary>
        ''' LengthLimit, Min and Max are strings, and each is applied only when IsNumeric accepts
        ''' it.
        ''' </summary>
        Public Property LengthLimit As String
        Public Property EnforceMin As Boolean
        Public Property Min As String
        Public Property EnforceMax As Boolean
        Public Property Max As String
        Public Property Currency As Boolean

        ''' <summary>What the user typed (after OK).</summary>
        Public ReadOnly Property InputValue As String
            Get
                ' The raw text, untrimmed, with any currency signs still in it.
                Return txtInput.Text
            End Get
        End Property
#End Region

        Protected Overrides Sub OnLoad(e As EventArgs)
            Dim intTop As Integer
            Me.Text = If(Title, String.Empty)
            lblMessage.Text = If(Message, String.Empty)
            lblMessage.SetBounds(12, 12, 376, 60)
            txtInput.Multiline = Multiline
            txtInput.UseSystemPasswordChar = MaskInput
            txtInput.SetBounds(12, 78, 376, If(Multiline, 80, 22))
            If ShowDefaultValue Then txtInput.Text = If(DefaultMessage, String.Empty)
            ' MaxLength is at least 1 and CInt rounds: "0" gives 1, "12.5" gives 12, and a
            ' non-numeric limit sets none.
            If LimitLength AndAlso IsNumeric(LengthLimit) Then txtInput.MaxLength = Math.Max(1, CInt(LengthLimit))
            ' A running top edge: the box ends at 100, so intTop is 108; confirmation moves it to
            ' 138, buttons sit at 142 and the client height is 177 (147 without confirmation).
            intTop = txtInput.Bottom + 8
            lblConfirm.Visible = RequireConfirmation
            txtConfirm.Visible = RequireConfirmation
            txtConfirm.UseSystemPasswordChar = MaskInput
            If RequireConfirmation Then
                lblConfirm.SetBounds(12, intTop + 3, 100, 20)
                txtConfirm.SetBounds(116, intTop, 272, 22)
                intTop += 30
            End If
            btnOK.SetBounds(232, intTop + 4, 75, 25)
            btnCancel.SetBounds(313, intTop + 4, 75, 25)
            btnCancel.Visible = Not HideCancelButton
            ' With no accept button, Enter in a multiline answer is not taken as a click on OK.
            If Multiline Then Me.AcceptButton = Nothing
            Me.ClientSize = New Size(400, btnOK.Bottom + 10)
            ' The base OnLoad runs last, so Load handlers see the form already laid out.
            MyBase.OnLoad(e)
        End Sub

        ''' <summary>The answer breaks one of the prompt's checks: the reason, else "".</summary>
        Public Function ValidationMessage() As String
            ' The checks run in a fixed order (blank, confirmation, length, number), and the first
            ' one that fails gives the message.
            Dim strValue As String = txtInput.Text
            If Not AllowBlank AndAlso strValue.Trim = "" Then Return "Please enter a value."
            If RequireConfirmation AndAlso strValue <> txtConfirm.Text Then Return "The two entries are not the same."
            ' MaxLength limits only typing, so a longer default text set in code is caught here.
            If LimitLength AndAlso IsNumeric(LengthLimit) AndAlso strValue.Length > CInt(LengthLimit) Then Return "Please enter at most " & LengthLimit & " characters."
            ' A blank answer that was allowed skips the number checks.
            If ShowPromptFormat = FOXEnum.genmShowPromptFormat.Numeric AndAlso strValue.Trim <> "" Then
                ' With Currency, "$1,250" becomes "1250", which passes as a number and, against a
                ' Min of "1000", passes the minimum.
                Dim strNumber As String = If(Currency, strValue.Replace("$", "").Replace(",", ""), strValue)
                If Not IsNumeric(strNumber) Then Return "Please enter a number."
                If EnforceMin AndAlso IsNumeric(Min) AndAlso Val(strNumber) < Val(Min) Then Return "Please enter a number of at least " & Min & "."
                If EnforceMax AndAlso IsNumeric(Max) AndAlso Val(strNumber) > Val(Max) Then Return "Please enter a number of at most " & Max & "."
            End If
            Return String.Empty
        End Function

        Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
            Dim strMessage As String = ValidationMessage()
            If strMessage <> "" Then
                MsgBox(strMessage, MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            End If
            ' Reached only when ValidationMessage returns "", so the dialog never closes with OK
            ' on an invalid answer.
            Me.DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
