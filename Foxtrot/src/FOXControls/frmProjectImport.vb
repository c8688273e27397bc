' Copies chosen tasks and variables from another botflow file into the session's open botflow.
' Setting ProjectFilePath runs ReadSource, which loads the file into a separate project and lists
' every task and variable as a checked item, each text prefixed with its kind. ImportChecked then
' reads the prefix of each checked item to copy tasks under a free name and add only variables the
' target lacks. Session must be set before ProjectFilePath, because ReadSource takes its settings
' and user from it and ImportChecked writes into its project.
Option Explicit On

Imports FTScriptProject
Imports FOXSession

Namespace Global.FOXControls

    ''' <summary>
    ''' Imports tasks and variables from another botflow file (ProjectFilePath) into the open botflow:
    ''' the file is read, its tasks and variables are listed, and the checked ones are copied in
    ''' (a task whose name is taken gets a new one; a variable that exists is left as it is).
    ''' </summary>
    Public Class frmProjectImport
        Inherits Form

        ''' <summary>
        ''' The items are plain strings: the prefix is the only record of whether an entry is a task
        ''' or a variable.
        ''' </summary>
        Private ReadOnly lstItems As New CheckedListBox
        Private ReadOnly lblSource As New Label
        Private WithEvents btnImport As New Button
        ''' <summary>
        ''' Stays Nothing until a file is read successfully, and ImportChecked copies nothing while
        ''' it is.
        ''' </summary>
        Private mobjSource As CScriptProject
        Private mstrProjectFilePath As String = String.Empty

        Private Const mstrTASK_PREFIX As String = "Task: "
        Private Const mstrVARIABLE_PREFIX As String = "Variable: "

        Public Sub New()
            Dim btnCancel As New Button With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel}
            Me.Text = "Import from a botflow"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterParent
            Me.MinimizeBox = False
            Me.MaximizeBox = False
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(380, 320)
            lblSource.SetBounds(10, 10, 360, 20)
            lstItems.Name = "lstItems"
            lstItems.CheckOnClick = True
            lstItems.SetBounds(10, 34, 360, 240)
            btnImport.Name = "btnImport"
            btnImport.Text = "Import"
            btnImport.SetBounds(214, 286, 75, 25)
            btnCancel.SetBounds(295, 286, 75, 25)
            Me.Controls.AddRange(New Control() {lblSource, lstItems, btnImport, btnCancel})
            Me.AcceptButton = btnImport
            Me.CancelButton = btnCancel
        End Sub

        ''' <summary>
        ''' Read by ReadSource for settings and user, and by ImportChecked as the target of the
        ''' copy.
        ''' </summary>
        Public Property Session As CSession

        ''' <summary>The botflow file to import from; setting it reads the file and lists what it holds.</summary>
        Public Property ProjectFilePath As String
            Get
                Return mstrProjectFilePath
            End Get
            Set(value As String)
                ' Nothing becomes "", which File.Exists reports as absent, so ReadSource shows the
                ' "not found" text.
                mstrProjectFilePath = If(value, String.Empty)
                Call ReadSource()
            End Set
        End Property

        Private Sub ReadSource()
            ' The list and source are cleared first, so a failed read leaves nothing from an
            ' earlier file to import.
            lstItems.Items.Clear()
            mobjSource = Nothing
            lblSource.Text = System.IO.Path.GetFileName(mstrProjectFilePath)
            If Not System.IO.File.Exists(mstrProjectFilePath) Then
                lblSource.Text = "The file could not be found."
                btnImport.Enabled = False
                Exit Sub
            End If
            ' The source gets its own new variable, lookup, template, stack and loop collections;
            ' only settings and user come from the session.
            Dim objSource As New CScriptProject
            With objSource
                .Variables = New JalriRel.CVariables
                .LookupLists = New JalriRel.CLookupLists
                .FileTemplates = New JalriRel.CFileTemplates
                .Stack = New CStack
                .LoopTrackers = New CLoopTrackers
                If Session IsNot Nothing Then
                    .SessionSettings = Session.SessionSettings
                    .CurrentUser = Session.CurrentUser
                End If
            End With
            ' On failure the list stays empty and Import stays disabled.
            If Not objSource.ReadScriptProject(mstrProjectFilePath, False, False, False, False) Then
                lblSource.Text = "The file could not be read as a botflow."
                btnImport.Enabled = False
                Exit Sub
            End If
            mobjSource = objSource
            For Each objGroup As CTaskGroup In objSource.TaskGroups
                For Each objTask As CTask In objGroup.Tasks
                    ' The True argument of Items.Add checks the entry, so by default everything
                    ' listed is imported.
                    lstItems.Items.Add(mstrTASK_PREFIX & objTask.TaskName, True)
                Next
            Next
            For Each objVariable As JalriRel.CVariable In objSource.Variables
                lstItems.Items.Add(mstrVARIABLE_PREFIX & objVariable.Name, True)
            Next
            ' Import is enabled only when the file held at least one task or variable.
            btnImport.Enabled = lstItems.Items.Count > 0
        End Sub

        ''' <summary>Copies the checked tasks and variables into the session's botflow; returns how many were copied.</summary>
        Public Function ImportChecked() As Integer
            Dim intCount As Integer = 0
            ' Without a read source or an open target project there is nothing to do, and 0 is
            ' returned.
            If mobjSource Is Nothing OrElse Session Is Nothing OrElse Session.Project Is Nothing Then Return 0
            Dim objTarget As CScriptProject = Session.Project
            For Each objItem As Object In lstItems.CheckedItems
                Dim strItem As String = CStr(objItem)
                If strItem.StartsWith(mstrTASK_PREFIX) Then
                    Dim strName As String = strItem.Substring(mstrTASK_PREFIX.Length)
                    Dim strNewName As String = strName
                    Dim intCopy As Integer = 1
                    ' The target is checked as it stands at each step: if "Login" and "Login (1)"
                    ' exist, the copy becomes "Login (2)".
                    Do While objTarget.TaskExists(strNewName)
                        strNewName = strName & " (" & CStr(intCopy) & ")"
                        intCopy += 1
                    Loop
                    ' The source task is looked up by its original name; only a successful
                    ' CopyTask is counted.
                    Dim objSourceTask As CTask = mobjSource.Task(strName)
                    ' An imported startup task comes in as a plain task: the botflow keeps its own.
                    If objTarget.CopyTask(objSourceTask, strNewName, FOXEnum.genmTaskType.Secondary, objSourceTask.TaskDescription, True, "", False, mobjSource) Then intCount += 1
                ElseIf strItem.StartsWith(mstrVARIABLE_PREFIX) Then
                    Dim strName As String = strItem.Substring(mstrVARIABLE_PREFIX.Length)
                    ' A target with no variable collection gets an empty one, so the checks below
                    ' have something to query.
                    If objTarget.Variables Is Nothing Then objTarget.Variables = New JalriRel.CVariables
                    ' An existing variable is skipped and not counted; its value in the target is
                    ' left unchanged.
                    If Not objTarget.Variables.VariableExists(strName) Then
                        Dim objVariable As JalriRel.CVariable = mobjSource.Variables.Variable(strName)
                        ' The new variable takes the source's data type and value; it is counted
                        ' only when the add succeeds.
                        If objTarget.Variables.AddVariableByName(strName, objVariable.DataType, objVariable.Value) Then intCount += 1
                    End If
                End If
            Next
            ' The botflow is marked changed only when something was actually copied.
            If intCount > 0 AndAlso objTarget.Dirty IsNot Nothing Then objTarget.Dirty.Dirty = True
            Return intCount
        End Function

        Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click
            ' The count comes from ImportChecked; the dialog closes with OK even when 0 items were
            ' imported.
            MsgBox(CStr(ImportChecked()) & " item(s) imported.", MsgBoxStyle.Information, Me.Text)
            Me.DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
