' Shows a fixed dialog that either sends one declaration request to the licence server or, in the
' two limit modes, only explains that none are left. The caller sets Session, IsEmbeddedBrowser,
' NameToDeclare, SignatureToDeclare and FormMode before the form loads, because OnLoad reads them
' once to choose the title, the message and which controls show. Pressing Declare calls
' DeclareItem. Success sets DeclarationAddedSuccessfully and closes with OK. A refusal rewrites
' the message and disables Declare, so the form can then only be closed.
Option Explicit On

Imports System.Reflection

Namespace Global.FOXControls

    ''' <summary>
    ''' Declares a site or application (Normal mode) or a botflow (BotFlow mode) to the licence
    ''' through the licence server, or tells that no more can be declared (LimitReached modes). A
    ''' declared botflow takes the ID the server gave it (Session.Project.Publish.CurrentBotflowID).
    ''' A refusal of the server is shown in the form.
    ''' </summary>
    Public Class frmDeclare
        Inherits Form

        Private ReadOnly mlblMessage As Label
        Private ReadOnly mtxtName As TextBox
        Private ReadOnly mbtnDeclare As Button
        Private ReadOnly mbtnClose As Button

        Private mobjSession As FOXSession.CSession
        Private mblnIsEmbeddedBrowser As Boolean
        ''' <summary>
        ''' Starts empty, and the setter turns Nothing into empty, so the text box, the messages and
        ''' the trace lines never concatenate Nothing.
        ''' </summary>
        Private mstrNameToDeclare As String = String.Empty
        Private mstrSignatureToDeclare As String = String.Empty
        Private mvenmFormMode As genmDeclareFormMode = genmDeclareFormMode.Normal
        ''' <summary>
        ''' Set only after DeclareItem returns True; it stays False on a refusal, on cancel, or when
        ''' no licence is active.
        ''' </summary>
        Private mblnDeclarationAddedSuccessfully As Boolean

        Public Sub New()
            Me.Text = "Declare"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            Me.StartPosition = FormStartPosition.CenterParent
            Me.ClientSize = New Size(460, 210)

            mlblMessage = New Label With {.Name = "lblMessage", .Location = New Point(16, 16), .Size = New Size(428, 96), .AutoSize = False}
            mtxtName = New TextBox With {.Name = "txtName", .Location = New Point(16, 118), .Size = New Size(428, 23), .ReadOnly = True}
            mbtnDeclare = New Button With {.Name = "btnDeclare", .Text = "Declare", .Location = New Point(256, 164), .Size = New Size(90, 30)}
            ' With ShowDialog, the Cancel result closes the dialog without a handler, and as
            ' CancelButton this button also answers Esc; it keeps that result when relabelled OK
            ' or Close.
            mbtnClose = New Button With {.Name = "btnClose", .Text = "Cancel", .Location = New Point(354, 164), .Size = New Size(90, 30), .DialogResult = DialogResult.Cancel}
            AddHandler mbtnDeclare.Click, AddressOf btnDeclare_Click
            Me.Controls.AddRange(New Control() {mlblMessage, mtxtName, mbtnDeclare, mbtnClose})
            Me.AcceptButton = mbtnDeclare
            Me.CancelButton = mbtnClose
        End Sub

#Region "Properties"
        Public Property Session As FOXSession.CSession
            Get
                Return mobjSession
            End Get
            Set(value As FOXSession.CSession)
                mobjSession = value
            End Set
        End Property

        Public Property IsEmbeddedBrowser As Boolean
            Get
                Return mblnIsEmbeddedBrowser
            End Get
            Set(value As Boolean)
                mblnIsEmbeddedBrowser = value
            End Set
        End Property

        ''' <summary>The site, application or botflow to declare.</summary>
        Public Property NameToDeclare As String
            Get
                Return mstrNameToDeclare
            End Get
            Set(value As String)
                ' A Nothing name is stored as an empty string.
                mstrNameToDeclare = If(value, String.Empty)
            End Set
        End Property

        ''' <summary>The botflow's signature (BotFlow mode).</summary>
        Public Property SignatureToDeclare As String
            Get
                Return mstrSignatureToDeclare
            End Get
            Set(value As String)
                mstrSignatureToDeclare = If(value, String.Empty)
            End Set
        End Property

        Public Property FormMode As genmDeclareFormMode
            Get
                Return mvenmFormMode
            End Get
            Set(value As genmDeclareFormMode)
                mvenmFormMode = value
            End Set
        End Property

        ''' <summary>True once the licence server accepted the declaration.</summary>
        Public ReadOnly Property DeclarationAddedSuccessfully As Boolean
            Get
                Return mblnDeclarationAddedSuccessfully
            End Get
        End Property
#End Region

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            ' The properties are read here, not in the constructor, so they must be set before the
            ' form is shown; later changes do not update the controls.
            mtxtName.Text = mstrNameToDeclare
            ' Normal is handled by Case Else, so any mode not listed gets the site wording.
            Select Case mvenmFormMode
                Case genmDeclareFormMode.BotFlow
                    Me.Text = "Declare Botflow"
                    mlblMessage.Text = "A botflow is declared to your licence before it is published. Declare this botflow?"
                Case genmDeclareFormMode.LimitReached
                    Me.Text = "Declared Sites"
                    mlblMessage.Text = "Your licence has no declarations left for sites and applications. Remove one under My Declared Items, or extend your licence."
                Case genmDeclareFormMode.BotFlow_ItemLimitReached
                    Me.Text = "Declared Botflows"
                    mlblMessage.Text = "Your licence has no declarations left for botflows. Remove one under My Botflows, or extend your licence."
                Case Else
                    Me.Text = "Declare Site"
                    ' Example: with IsEmbeddedBrowser True the question ends "Declare this site?",
                    ' otherwise "Declare this site or application?".
                    mlblMessage.Text = "Each site or application an automation uses is declared to your licence. Declare this " & If(mblnIsEmbeddedBrowser, "site", "site or application") & "?"
            End Select
            ' Both limit modes leave only the close button, relabelled OK, so nothing can be
            ' declared from this form.
            If IsLimitReachedMode() Then
                mtxtName.Visible = False
                mbtnDeclare.Visible = False
                mbtnClose.Text = "OK"
            End If
            If mobjSession IsNot Nothing AndAlso mobjSession.MainForm IsNot Nothing Then Me.Icon = mobjSession.MainForm.Icon
        End Sub

        Private Function IsLimitReachedMode() As Boolean
            Return mvenmFormMode = genmDeclareFormMode.LimitReached OrElse mvenmFormMode = genmDeclareFormMode.BotFlow_ItemLimitReached
        End Function

        Private Sub btnDeclare_Click(sender As Object, e As EventArgs)
            Dim intItemID As Integer = 0
            Dim intErrNo As Integer = 0
            Dim strErrDesc As String = String.Empty
            ' Only BotFlow mode declares a botflow; Normal mode declares a site or application.
            Dim blnIsBotflow As Boolean = (mvenmFormMode = genmDeclareFormMode.BotFlow)

            ' Checked before the wait cursor is set, so this early exit leaves the cursor
            ' untouched.
            If mobjSession Is Nothing OrElse mobjSession.LicenseActivationHelper Is Nothing Then
                ShowRefusal("No licence is active.")
                Exit Sub
            End If

            Me.Cursor = Cursors.WaitCursor
            Try
                ' After the call, the ID, error number and description are read from the three
                ' variables passed here. The signature is sent in every mode and is empty unless
                ' the caller set it.
                If mobjSession.LicenseActivationHelper.LicenseActivation.DeclareItem(mstrNameToDeclare, mstrSignatureToDeclare, blnIsBotflow, mblnIsEmbeddedBrowser, intItemID, intErrNo, strErrDesc) Then
                    mblnDeclarationAddedSuccessfully = True
                    ' Only a botflow declaration stores the server's ID, and only when the session
                    ' has a project with a Publish object.
                    If blnIsBotflow AndAlso mobjSession.Project IsNot Nothing AndAlso mobjSession.Project.Publish IsNot Nothing Then
                        mobjSession.Project.Publish.CurrentBotflowID = intItemID
                    End If
                    Trace("'" & mstrNameToDeclare & "' declared, ID " & intItemID)
                    Me.DialogResult = DialogResult.OK
                    Me.Close()
                Else
                    Trace("'" & mstrNameToDeclare & "' refused: (" & intErrNo & ") " & strErrDesc)
                    ' The form stays open after a refusal so that the reason can be read.
                    ShowRefusal(strErrDesc)
                End If
            Finally
                ' Finally restores the cursor even if DeclareItem throws; the exception itself is
                ' not caught here.
                Me.Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>Shows why the declaration was refused; the form then only closes.</summary>
        Private Sub ShowRefusal(ByVal strReason As String)
            mlblMessage.ForeColor = Color.Firebrick
            ' Example: a refusal for 'Orders' with reason R shows "'Orders' could not be
            ' declared.", a blank line, then R.
            mlblMessage.Text = "'" & mstrNameToDeclare & "' could not be declared." & vbCrLf & vbCrLf & strReason
            ' Declare stays disabled from now on, so a refused form cannot retry.
            mbtnDeclare.Enabled = False
            mbtnClose.Text = "Close"
        End Sub

        Private Sub Trace(ByVal strText As String)
            ' Text is written only when the session has diagnostics with tracing on; otherwise it
            ' is dropped. GetCurrentMethod here reports Trace itself, not its caller.
            If mobjSession IsNot Nothing AndAlso mobjSession.Diag IsNot Nothing AndAlso mobjSession.Diag.IsTraceOn Then mobjSession.Diag.AddTraceItem(MethodBase.GetCurrentMethod(), strText)
        End Sub

    End Class

End Namespace
