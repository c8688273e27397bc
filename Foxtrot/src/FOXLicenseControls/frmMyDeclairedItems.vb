' Lists the items declared to the licence in a details view and lets the user remove them one at a
' time. The caller sets Session and BotFlow before showing the form. OnLoad builds the columns for
' that choice and calls LoadItems, which asks the licence server for the list and refills the
' view. Remove asks for confirmation, then calls RemoveDeclaredItem with the item stored on the
' selected row, and on success reloads the whole list from the server. Refusals appear in red on
' the status label, and the item count appears in the normal text colour.
Option Explicit On

Imports System.Reflection

Namespace Global.FOXControls

    ''' <summary>
    ''' My Declared Items: the sites and applications (or, with BotFlow, the botflows) declared to
    ''' the licence, as the licence server lists them; a selected one can be removed. A refusal of
    ''' the server is shown in the form's status line.
    ''' </summary>
    Public Class frmMyDeclairedItems
        Inherits Form

        Private ReadOnly mlvwItems As ListView
        Private ReadOnly mlblStatus As Label
        Private ReadOnly mbtnRemove As Button
        Private ReadOnly mbtnClose As Button

        Private mobjSession As FOXSession.CSession
        Private mblnBotFlow As Boolean

        Public Sub New()
            Me.Text = "My Declared Items"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            Me.StartPosition = FormStartPosition.CenterParent
            Me.ClientSize = New Size(560, 360)

            ' MultiSelect False keeps at most one row selected, so Remove only acts on
            ' SelectedItems(0). HideSelection False keeps that row highlighted while the
            ' confirmation box has focus.
            mlvwItems = New ListView With {.Name = "lvwItems", .Location = New Point(12, 12), .Size = New Size(536, 250), .View = View.Details, .FullRowSelect = True, .MultiSelect = False, .HideSelection = False}
            mlblStatus = New Label With {.Name = "lblStatus", .Location = New Point(12, 268), .Size = New Size(536, 44), .AutoSize = False}
            ' Starts disabled until a row is selected.
            mbtnRemove = New Button With {.Name = "btnRemove", .Text = "Remove", .Location = New Point(356, 318), .Size = New Size(90, 30), .Enabled = False}
            mbtnClose = New Button With {.Name = "btnClose", .Text = "Close", .Location = New Point(458, 318), .Size = New Size(90, 30), .DialogResult = DialogResult.Cancel}
            AddHandler mbtnRemove.Click, AddressOf btnRemove_Click
            ' Re-evaluated on each selection change, so losing the selection disables Remove;
            ' LoadItems also disables it after clearing the list.
            AddHandler mlvwItems.SelectedIndexChanged, Sub() mbtnRemove.Enabled = (mlvwItems.SelectedItems.Count > 0)
            Me.Controls.AddRange(New Control() {mlvwItems, mlblStatus, mbtnRemove, mbtnClose})
            Me.CancelButton = mbtnClose
        End Sub

        Public Property Session As FOXSession.CSession
            Get
                Return mobjSession
            End Get
            Set(value As FOXSession.CSession)
                mobjSession = value
            End Set
        End Property

        ''' <summary>True lists the declared botflows, False the declared sites and applications.</summary>
        Public Property BotFlow As Boolean
            Get
                Return mblnBotFlow
            End Get
            Set(value As Boolean)
                mblnBotFlow = value
            End Set
        End Property

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            Me.Text = If(mblnBotFlow, "My Botflows", "My Declared Items")
            ' Cleared first so the columns depend only on BotFlow: one name column for sites, four
            ' columns for botflows.
            mlvwItems.Columns.Clear()
            mlvwItems.Columns.Add(If(mblnBotFlow, "Botflow", "Site or application"), 200)
            If mblnBotFlow Then
                mlvwItems.Columns.Add("Published", 70)
                mlvwItems.Columns.Add("Computer", 110)
                mlvwItems.Columns.Add("Path", 150)
            End If
            If mobjSession IsNot Nothing AndAlso mobjSession.MainForm IsNot Nothing Then Me.Icon = mobjSession.MainForm.Icon
            LoadItems()
        End Sub

        ''' <summary>Asks the licence server for the declared items and lists them.</summary>
        Private Sub LoadItems()
            Dim lstItems As List(Of FOXClientLicense.CDeclaredItem) = Nothing
            Dim intErrNo As Integer = 0
            Dim strErrDesc As String = String.Empty

            ' Cleared before any check, so a failure leaves an empty list with only the status
            ' message.
            mlvwItems.Items.Clear()
            mbtnRemove.Enabled = False
            If mobjSession Is Nothing OrElse mobjSession.LicenseActivationHelper Is Nothing Then
                ShowStatus("No licence is active.", True)
                Exit Sub
            End If
            ' On False the list stays empty and the server's description is shown; lstItems is
            ' only read after success.
            If Not mobjSession.LicenseActivationHelper.LicenseActivation.GetDeclaredItems(mblnBotFlow, lstItems, intErrNo, strErrDesc) Then
                Trace("GetDeclaredItems refused: (" & intErrNo & ") " & strErrDesc)
                ShowStatus(strErrDesc, True)
                Exit Sub
            End If
            For Each objItem As FOXClientLicense.CDeclaredItem In lstItems
                ' The item object is kept in Tag so Remove can read its Name and ItemID directly.
                Dim objRow As New ListViewItem(objItem.Name) With {.Tag = objItem}
                ' The sub-items follow the column order set in OnLoad: Published as Yes or No,
                ' then Computer, then Path.
                If mblnBotFlow Then objRow.SubItems.AddRange(New String() {If(objItem.Published, "Yes", "No"), objItem.MachineName, objItem.ProjectPath})
                mlvwItems.Items.Add(objRow)
            Next
            ' Example: a count of 1 gives "1 item declared.", while 0 or 3 give "0 items
            ' declared." and "3 items declared.".
            ShowStatus(lstItems.Count & If(lstItems.Count = 1, " item", " items") & " declared.", False)
        End Sub

        Private Sub btnRemove_Click(sender As Object, e As EventArgs)
            Dim intErrNo As Integer = 0
            Dim strErrDesc As String = String.Empty
            If mlvwItems.SelectedItems.Count = 0 Then Exit Sub
            Dim objItem As FOXClientLicense.CDeclaredItem = CType(mlvwItems.SelectedItems(0).Tag, FOXClientLicense.CDeclaredItem)
            ' Any answer but Yes leaves the item declared.
            If MsgBox("Remove '" & objItem.Name & "' from your licence?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Me.Text) <> MsgBoxResult.Yes Then Exit Sub
            ' The server is asked by the BotFlow flag and the ItemID. Success reloads the list
            ' instead of removing the row, so the rows and the count match what the server now
            ' holds.
            If mobjSession.LicenseActivationHelper.LicenseActivation.RemoveDeclaredItem(mblnBotFlow, objItem.ItemID, intErrNo, strErrDesc) Then
                LoadItems()
            Else
                Trace("RemoveDeclaredItem refused: (" & intErrNo & ") " & strErrDesc)
                ' On a refusal the list is left as it was and the status line names the item.
                ShowStatus("'" & objItem.Name & "' could not be removed. " & strErrDesc, True)
            End If
        End Sub

        Private Sub ShowStatus(ByVal strText As String, ByVal blnError As Boolean)
            ' Errors show in red and other messages in the system text colour, so one label serves
            ' both.
            mlblStatus.ForeColor = If(blnError, Color.Firebrick, SystemColors.ControlText)
            mlblStatus.Text = strText
        End Sub

        Private Sub Trace(ByVal strText As String)
            ' Text is written only when the session has diagnostics with tracing on; the method
            ' reported is Trace itself.
            If mobjSession IsNot Nothing AndAlso mobjSession.Diag IsNot Nothing AndAlso mobjSession.Diag.IsTraceOn Then mobjSession.Diag.AddTraceItem(MethodBase.GetCurrentMethod(), strText)
        End Sub

    End Class

End Namespace
