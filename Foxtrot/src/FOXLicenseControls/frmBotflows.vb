' A dialog listing the botflows a licence holds and letting the user unpublish or remove one. The
' caller sets LicenseActivation, ProductKeyinfo, Theme, ImageList and Diag before showing it,
' because OnLoad reads them once: it applies the theme and button images, writes the header, then
' LoadBotflows fills the list from GetDeclaredItems. Selecting a row drives UpdateButtons. Each
' action sends one request and, on success, raises BotflowUnPublished and reloads the list from
' the server. On a refusal it traces the error and shows the server's reason in the status label,
' leaving the list as it was.
Option Explicit On

Imports System.Reflection

Namespace Global.FOXLicenseControls

    ''' <summary>
    ''' The botflows declared to a botflow licence, as the licence server lists them, with the
    ''' product key's count. A selected botflow can be unpublished or removed from the licence;
    ''' either raises BotflowUnPublished with its ID (the main form then marks its open botflow as
    ''' needing publishing when it is that one). A refusal of the server is shown in the form.
    ''' </summary>
    Public Class frmBotflows
        Inherits Form

        ''' <summary>A botflow of the licence was unpublished (or removed) through this form.</summary>
        Public Event BotflowUnPublished(ByVal blnPublish As Boolean, ByVal blnNewProject As Boolean, ByVal intBotflowID As Integer)

        ''' <summary>
        ''' Fixed at construction; in the shown code it only picks the window title (ManageWebsites
        ''' gives "Manage Botflows", any other mode "My Botflows").
        ''' </summary>
        Private ReadOnly mvenmFormMode As genmFormMode
        Private ReadOnly mlblHeader As Label
        Private ReadOnly mlvwBotflows As ListView
        Private ReadOnly mlblStatus As Label
        Private ReadOnly mbtnUnpublish As Button
        Private ReadOnly mbtnRemove As Button
        Private ReadOnly mbtnClose As Button

        Private mobjDiag As CDiag
        Private mobjCore As JalriRel.CCore
        Private mobjImageList As ImageList
        Private mobjLanguageEngine As FOXLanguage.CLang
        Private mobjProductKeyInfo As JalriRel.CProductKeyInfo
        Private mobjLicenseActivation As FOXClientLicense.CLicense
        Private mobjTheme As FOXThemes.CTheme

        Public Sub New(ByVal venmFormMode As genmFormMode)
            mvenmFormMode = venmFormMode
            Me.Text = If(venmFormMode = genmFormMode.ManageWebsites, "Manage Botflows", "My Botflows")
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            Me.StartPosition = FormStartPosition.CenterParent
            ' Controls are laid out by hand for this 620 by 400 client area with a 12-pixel
            ' margin, e.g. the Close button ends at 518 + 90 = 608 = 620 - 12.
            Me.ClientSize = New Size(620, 400)

            mlblHeader = New Label With {.Name = "lblHeader", .Location = New Point(12, 12), .Size = New Size(596, 22), .AutoSize = False}
            ' MultiSelect False means at most one row is selected, so SelectedBotflow only ever
            ' reads item 0. HideSelection False keeps that row highlighted while a button has the
            ' focus.
            mlvwBotflows = New ListView With {.Name = "lvwBotflows", .Location = New Point(12, 40), .Size = New Size(596, 250), .View = View.Details, .FullRowSelect = True, .MultiSelect = False, .HideSelection = False}
            mlvwBotflows.Columns.Add("Botflow", 180)
            mlvwBotflows.Columns.Add("Published", 70)
            mlvwBotflows.Columns.Add("Computer", 110)
            mlvwBotflows.Columns.Add("Last changed", 90)
            mlvwBotflows.Columns.Add("Path", 140)
            mlblStatus = New Label With {.Name = "lblStatus", .Location = New Point(12, 296), .Size = New Size(596, 56), .AutoSize = False}
            ' Both action buttons start disabled; only UpdateButtons enables them, once a row is
            ' selected.
            mbtnUnpublish = New Button With {.Name = "btnUnpublish", .Text = "Unpublish", .Location = New Point(314, 358), .Size = New Size(90, 30), .Enabled = False}
            mbtnRemove = New Button With {.Name = "btnRemove", .Text = "Remove", .Location = New Point(416, 358), .Size = New Size(90, 30), .Enabled = False}
            ' Close carries DialogResult Cancel and is also the CancelButton, so clicking it or
            ' pressing Esc closes a modal showing with Cancel.
            mbtnClose = New Button With {.Name = "btnClose", .Text = "Close", .Location = New Point(518, 358), .Size = New Size(90, 30), .DialogResult = DialogResult.Cancel}
            AddHandler mbtnUnpublish.Click, AddressOf btnUnpublish_Click
            AddHandler mbtnRemove.Click, AddressOf btnRemove_Click
            AddHandler mlvwBotflows.SelectedIndexChanged, AddressOf lvwBotflows_SelectedIndexChanged
            Me.Controls.AddRange(New Control() {mlblHeader, mlvwBotflows, mlblStatus, mbtnUnpublish, mbtnRemove, mbtnClose})
            Me.CancelButton = mbtnClose
        End Sub

#Region "Properties"
        Public ReadOnly Property FormMode As genmFormMode
            Get
                Return mvenmFormMode
            End Get
        End Property

        Public Property Diag As CDiag
            Get
                Return mobjDiag
            End Get
            Set(value As CDiag)
                mobjDiag = value
            End Set
        End Property

        Public Property Core As JalriRel.CCore
            Get
                Return mobjCore
            End Get
            Set(value As JalriRel.CCore)
                mobjCore = value
            End Set
        End Property

        ''' <summary>The main form's images (the form's buttons take theirs from it).</summary>
        Public Property ImageList As ImageList
            Get
                Return mobjImageList
            End Get
            Set(value As ImageList)
                mobjImageList = value
            End Set
        End Property

        Public Property LanguagEngine As FOXLanguage.CLang
            Get
                Return mobjLanguageEngine
            End Get
            Set(value As FOXLanguage.CLang)
                mobjLanguageEngine = value
            End Set
        End Property

        ''' <summary>The licence's product key (its botflow count shows in the header; Nothing while unlicensed).</summary>
        Public Property ProductKeyinfo As JalriRel.CProductKeyInfo
            Get
                Return mobjProductKeyInfo
            End Get
            Set(value As JalriRel.CProductKeyInfo)
                mobjProductKeyInfo = value
            End Set
        End Property

        ''' <summary>The licence server the botflows are asked of.</summary>
        Public Property LicenseActivation As FOXClientLicense.CLicense
            Get
                Return mobjLicenseActivation
            End Get
            Set(value As FOXClientLicense.CLicense)
                mobjLicenseActivation = value
            End Set
        End Property

        Public Property Theme As FOXThemes.CTheme
            Get
                Return mobjTheme
            End Get
            Set(value As FOXThemes.CTheme)
                mobjTheme = value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Runs after the caller's property setters, so theme, images and product key take effect
        ''' only when set before the form is shown.
        ''' </summary>
        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            If mobjTheme IsNot Nothing Then
                Me.BackColor = mobjTheme.BackgroundColor_Enabled
                Me.ForeColor = mobjTheme.ForegroundColor_Enabled
                mlblHeader.BackColor = mobjTheme.SecondaryHeaderBackcolor
            End If
            If mobjImageList IsNot Nothing Then
                mbtnUnpublish.ImageList = mobjImageList
                mbtnRemove.ImageList = mobjImageList
                ' A key missing from the image list leaves that button showing text only.
                If mobjImageList.Images.ContainsKey("UPGRADE_LIGHT") Then mbtnUnpublish.ImageKey = "UPGRADE_LIGHT"
                If mobjImageList.Images.ContainsKey("DELETE_LIGHT") Then mbtnRemove.ImageKey = "DELETE_LIGHT"
                mbtnUnpublish.TextImageRelation = TextImageRelation.ImageBeforeText
                mbtnRemove.TextImageRelation = TextImageRelation.ImageBeforeText
            End If
            If mobjProductKeyInfo Is Nothing Then
                mlblHeader.Text = "No botflow licence is active."
            Else
                ' With ProductKey "ABC", TotalUsed 3 and TotalLicenses 5 this reads "Product key
                ' ABC:  3 of 5 botflows declared."
                mlblHeader.Text = "Product key " & mobjProductKeyInfo.ProductKey & ":  " & mobjProductKeyInfo.TotalUsed & " of " & mobjProductKeyInfo.TotalLicenses & " botflows declared."
            End If
            LoadBotflows()
        End Sub

        ''' <summary>Asks the licence server for the declared botflows and lists them.</summary>
        Private Sub LoadBotflows()
            Dim lstItems As List(Of FOXClientLicense.CDeclaredItem) = Nothing
            Dim intErrNo As Integer = 0
            Dim strErrDesc As String = String.Empty

            ' Clearing the rows first removes any selection, so the UpdateButtons call disables
            ' both buttons until the reloaded list gets a new selection.
            mlvwBotflows.Items.Clear()
            UpdateButtons()
            If mobjLicenseActivation Is Nothing Then
                ShowStatus("No licence is active.", True)
                Exit Sub
            End If
            ' True asks for botflows rather than sites or applications. On a refusal the list
            ' stays empty and only the reason is shown.
            If Not mobjLicenseActivation.GetDeclaredItems(True, lstItems, intErrNo, strErrDesc) Then
                Trace("GetDeclaredItems refused: (" & intErrNo & ") " & strErrDesc)
                ShowStatus(strErrDesc, True)
                Exit Sub
            End If
            For Each objItem As FOXClientLicense.CDeclaredItem In lstItems
                ' The item itself rides in the row's Tag, so the buttons act on the server's ID,
                ' path and machine without asking the server again.
                Dim objRow As New ListViewItem(objItem.Name) With {.Tag = objItem}
                objRow.SubItems.AddRange(New String() {If(objItem.Published, "Yes", "No"), objItem.MachineName, objItem.LastChanged, objItem.ProjectPath})
                mlvwBotflows.Items.Add(objRow)
            Next
            ' Singular only for exactly one: 1 gives "1 botflow declared.", while 0 or 2 give
            ' "botflows".
            ShowStatus(lstItems.Count & If(lstItems.Count = 1, " botflow", " botflows") & " declared.", False)
        End Sub

        Private Function SelectedBotflow() As FOXClientLicense.CDeclaredItem
            If mlvwBotflows.SelectedItems.Count = 0 Then Return Nothing
            ' Every row is added by LoadBotflows with a CDeclaredItem Tag, which is what this cast
            ' relies on.
            Return CType(mlvwBotflows.SelectedItems(0).Tag, FOXClientLicense.CDeclaredItem)
        End Function

        Private Sub UpdateButtons()
            Dim objItem As FOXClientLicense.CDeclaredItem = SelectedBotflow()
            ' Unpublish makes sense only for a published botflow; Remove works on any selected
            ' one.
            mbtnUnpublish.Enabled = objItem IsNot Nothing AndAlso objItem.Published
            mbtnRemove.Enabled = objItem IsNot Nothing
        End Sub

        Private Sub lvwBotflows_SelectedIndexChanged(sender As Object, e As EventArgs)
            UpdateButtons()
        End Sub

        Private Sub btnUnpublish_Click(sender As Object, e As EventArgs)
            Dim intErrNo As Integer = 0
            Dim strErrDesc As String = String.Empty
            Dim objItem As FOXClientLicense.CDeclaredItem = SelectedBotflow()
            If objItem Is Nothing Then Exit Sub
            ' Unpublishes with an empty signature and today's date as an en-US short date. It
            ' takes the row's own path and machine, but the domain comes from this computer's
            ' licence, and publish is False.
            If mobjLicenseActivation.UpdateBotflow(objItem.ItemID, objItem.ProjectPath, Now.ToString("d", Globalization.CultureInfo.GetCultureInfo("en-US")), String.Empty,
                                                   objItem.MachineName, mobjLicenseActivation.LocalDomainName, False, intErrNo, strErrDesc) Then
                ' Arguments are publish False, new project False and the botflow ID. The reload
                ' then shows the server's updated Published value and disables the buttons again.
                RaiseEvent BotflowUnPublished(False, False, objItem.ItemID)
                LoadBotflows()
            Else
                Trace("UpdateBotflow refused: (" & intErrNo & ") " & strErrDesc)
                ShowStatus("'" & objItem.Name & "' could not be unpublished. " & strErrDesc, True)
            End If
        End Sub

        Private Sub btnRemove_Click(sender As Object, e As EventArgs)
            Dim intErrNo As Integer = 0
            Dim strErrDesc As String = String.Empty
            Dim objItem As FOXClientLicense.CDeclaredItem = SelectedBotflow()
            If objItem Is Nothing Then Exit Sub
            ' Any answer but Yes returns before a request is sent.
            If MsgBox("Remove the botflow '" & objItem.Name & "' from your licence?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Me.Text) <> MsgBoxResult.Yes Then Exit Sub
            If mobjLicenseActivation.RemoveDeclaredItem(True, objItem.ItemID, intErrNo, strErrDesc) Then
                ' Removal raises the same event with the same arguments as unpublishing, so a
                ' listener cannot tell the two apart and handles a removed botflow as unpublished.
                RaiseEvent BotflowUnPublished(False, False, objItem.ItemID)
                LoadBotflows()
            Else
                Trace("RemoveDeclaredItem refused: (" & intErrNo & ") " & strErrDesc)
                ShowStatus("'" & objItem.Name & "' could not be removed. " & strErrDesc, True)
            End If
        End Sub

        Private Sub ShowStatus(ByVal strText As String, ByVal blnError As Boolean)
            ' Errors show in Firebrick. Other messages use the form's fore colour, which OnLoad
            ' may already have taken from the theme.
            mlblStatus.ForeColor = If(blnError, Color.Firebrick, Me.ForeColor)
            mlblStatus.Text = strText
        End Sub

        ''' <summary>
        ''' Records nothing unless a Diag is set and its trace is on.
        ''' </summary>
        Private Sub Trace(ByVal strText As String)
            If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(MethodBase.GetCurrentMethod(), strText)
        End Sub

    End Class

End Namespace
