' A two-page wizard form: a welcome panel, then a data-source panel where the user picks a source
' type from a combo box and a file path. The Next and Back buttons both go through ChangeStep,
' which validates and saves only when moving forward, and then ShowStep records the new step and
' swaps the visible panel. The selected source type, held in mvenmSourceFileType, sets the file
' dialog filter and clears the path when it changes. Every Sub and the validation function traps
' errors with On Error GoTo, logs them through PrintDebugMessage and resumes at the next
' statement.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection

Public Class frmDataImportWizard
    ''' <summary>
    ''' Each value has one panel in ShowStep and one case in ChangeStep, so a new page needs both.
    ''' </summary>
    Private Enum menmSteps
        Welcome
        SelectDataSource
    End Enum

    ''' <summary>
    ''' Unknown is the zero value, so the field reads Unknown until a combo item is matched.
    ''' </summary>
    Private Enum menmSourceFileType
        Unknown
        CSV
        DBF
        FixedWidth
        MSAccess
        MSExcel
        MSSQLServer
    End Enum

    ''' <summary>
    ''' Each text is used three ways: as a combo item, as the key matched in
    ''' cboDataSource_SelectedValueChanged, and as a file dialog filter description. The texts must
    ''' stay distinct.
    ''' </summary>
    Private mstrDATATYPE_CSV As String = "Comma-Separated Value File (*.csv)"
    Private mstrDATATYPE_DBF As String = "dBase File (*.dbf)"
    Private mstrDATATYPE_FIXEDWIDTH As String = "Fixed-Width Text File (*.txt, *.prn, *.sdf)"
    Private mstrDATATYPE_MSACCESS As String = "Microsoft Access File (*.accdb, *.mdb)"
    Private mstrDATATYPE_MSEXCEL As String = "Microsoft Excel File (*.xlsx, *.xls)"
    Private mstrDATATYPE_MSSQLSERVER As String = "Microsoft SQL Server"

    ''' <summary>
    ''' Written only by ShowStep.
    ''' </summary>
    Private mvenmCurrentStep As menmSteps
    Private mvenmSourceFileType As menmSourceFileType
    Private mblnImportSuccessful As Boolean

    Private Sub frmDataImportWizard_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        On Error GoTo L0

        ' The list is cleared first so that a repeated Load does not add duplicate entries.
        With cboDataSource.Items
            .Clear()
            .Add(mstrDATATYPE_CSV)
            .Add(mstrDATATYPE_DBF)
            .Add(mstrDATATYPE_FIXEDWIDTH)
            .Add(mstrDATATYPE_MSACCESS)
            .Add(mstrDATATYPE_MSEXCEL)
            .Add(mstrDATATYPE_MSSQLSERVER)
        End With

        ' Sets the starting page so that only pnlWelcome is shown.
        ShowStep(menmSteps.Welcome)

        Exit Sub
L0:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Sub ChangeStep(ByVal blnMoveNext As Boolean)
        On Error GoTo L0

        ' Back skips validation, so the user can leave a page that is incomplete.
        If blnMoveNext Then
            If ValidateStep() = False Then Exit Sub
            SaveStep()
        End If

        ' Each page acts only in a direction that has a target page. Next on SelectDataSource
        ' still validates and saves but stays on that page, and Back on Welcome does nothing.
        Select Case mvenmCurrentStep
            Case menmSteps.Welcome
                If blnMoveNext Then
                    ShowStep(menmSteps.SelectDataSource)
                End If
            Case menmSteps.SelectDataSource
                If Not blnMoveNext Then
                    ShowStep(menmSteps.Welcome)
                End If
        End Select
        Exit Sub
L0:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Called only after ValidateStep has passed, so the current page's input can be assumed valid.
    ''' </summary>
    Private Sub SaveStep()
        On Error GoTo L0

        Select Case mvenmCurrentStep
            Case menmSteps.SelectDataSource

        End Select

        Exit Sub
L0:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub


    Private Sub ShowStep(ByVal venmNewStep As menmSteps)
        On Error GoTo L0

        ' This must be assigned before the comparisons below, because they read the field.
        mvenmCurrentStep = venmNewStep

        ' The panel is disabled as well as hidden, so its controls cannot take focus while another
        ' page shows.
        With pnlWelcome
            .Visible = (mvenmCurrentStep = menmSteps.Welcome)
            .Enabled = (mvenmCurrentStep = menmSteps.Welcome)
        End With

        With pnlDataSource
            .Visible = (mvenmCurrentStep = menmSteps.SelectDataSource)
            .Enabled = (mvenmCurrentStep = menmSteps.SelectDataSource)
        End With


        Exit Sub
L0:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Function ValidateStep() As Boolean
        On Error GoTo L1

        ' Starts False, so every jump to L0 returns a failure.
        ValidateStep = False

        Select Case mvenmCurrentStep
            Case menmSteps.SelectDataSource
                ' Welcome has no case here, so it always passes validation.
                If cboDataSource.Text = "" Then
                    MsgBox("Please select a source type.", MsgBoxStyle.Exclamation, "Warning")
                    GoTo L0
                End If
                ' File.Exists returns False for an empty or malformed path instead of throwing.
                If File.Exists(txtSourceFilePath.Text) = False Then
                    txtSourceFilePath.Focus()
                    MsgBox("Please select a valid source file before continuing.", MsgBoxStyle.Exclamation, "Warning")
                    GoTo L0
                End If
        End Select

        ValidateStep = True
' Both failure branches land here and skip the True assignment.
L0:
        On Error Resume Next
        Exit Function
L1:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Function


    Private Sub btnBrowseSourceFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowseSourceFile.Click
        On Error GoTo L0

        Dim drsrReturnCode As DialogResult

        With OpenFileDialog1
            ' Each known type gets one description|pattern pair, and several extensions are joined
            ' with semicolons.
            Select Case mvenmSourceFileType
                Case menmSourceFileType.CSV
                    .Filter = mstrDATATYPE_CSV & "|*.csv"
                Case menmSourceFileType.DBF
                    .Filter = mstrDATATYPE_DBF & "|*.dbf"
                Case menmSourceFileType.FixedWidth
                    .Filter = mstrDATATYPE_FIXEDWIDTH & "|*.txt;*.prn;*.sdf"
                Case menmSourceFileType.MSAccess
                    .Filter = mstrDATATYPE_MSACCESS & "|*.accdb;*.mdb"
                Case menmSourceFileType.MSExcel
                    .Filter = mstrDATATYPE_MSEXCEL & "|*.xlsx;*.xls"
                ' Unknown and MSSQLServer leave the filter empty.
                Case Else
                    .Filter = ""
            End Select
            ' The IIf result is an Object, hence ToString. For example, CSV gives "Comma-Separated
            ' Value File (*.csv)|*.csv|All Files (*.*)|*.*", and Unknown gives only "All Files
            ' (*.*)|*.*".
            .Filter = .Filter & IIf(.Filter <> "", "|", "").ToString & "All Files (*.*)|*.*"
            ' FilterIndex counts from 1, so the type-specific pair is preselected when there is
            ' one.
            .FilterIndex = 1
            .Multiselect = False

            drsrReturnCode = .ShowDialog()

            ' Cancelling the dialog leaves any earlier path in place.
            If drsrReturnCode = DialogResult.OK Then
                txtSourceFilePath.Text = .FileName
            End If
        End With

        Exit Sub
L0:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        On Error GoTo L0

        ' Hides the form instead of closing it, so the instance and its fields stay reachable.
        Me.Hide()

        Exit Sub
L0:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        On Error GoTo L0

        ChangeStep(True)

        Exit Sub
L0:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        On Error GoTo L0

        ChangeStep(False)

        Exit Sub
L0:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Maps the combo text back to the enum. Any text that matches no item becomes Unknown.
    ''' </summary>
    Private Sub cboDataSource_SelectedValueChanged(sender As Object, e As EventArgs) Handles cboDataSource.SelectedValueChanged
        On Error GoTo L0

        Dim venmNewType As menmSourceFileType

        Select Case cboDataSource.Text
            Case mstrDATATYPE_CSV
                venmNewType = menmSourceFileType.CSV
            Case mstrDATATYPE_DBF
                venmNewType = menmSourceFileType.DBF
            Case mstrDATATYPE_FIXEDWIDTH
                venmNewType = menmSourceFileType.FixedWidth
            Case mstrDATATYPE_MSACCESS
                venmNewType = menmSourceFileType.MSAccess
            Case mstrDATATYPE_MSEXCEL
                venmNewType = menmSourceFileType.MSExcel
            Case mstrDATATYPE_MSSQLSERVER
                venmNewType = menmSourceFileType.MSSQLServer
            Case Else
                venmNewType = menmSourceFileType.Unknown
        End Select

        ' The path is cleared only on a real change of type. Picking CSV again keeps the path, but
        ' switching from CSV to DBF clears a path that would not fit the new filter.
        If mvenmSourceFileType <> venmNewType Then
            mvenmSourceFileType = venmNewType
            txtSourceFilePath.Text = ""
        End If

        Exit Sub
L0:
        PrintDebugMessage(MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' A read-only view of mblnImportSuccessful.
    ''' </summary>
    Public ReadOnly Property ImportSuccessful() As Boolean
        Get
            Return mblnImportSuccessful
        End Get
    End Property

End Class
