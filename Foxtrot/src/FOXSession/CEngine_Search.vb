' StartSearch starts a search: it replaces the result collection, stores the search text, and
' hands off to the walkers for tasks, variables, lookup lists and data. Every walker tests text
' through Matches, which reads the stored text, and appends hits through AddResult. For AllItems
' the walkers run in the order tasks, variables, lists, data, so hits come back grouped that way.
' SearchData moves the data source's current record while it scans and puts it back afterwards.
Option Explicit On

Namespace Global.FOXSession

    ''' <summary>
    ''' Searches the open botflow for a text: task names and the actions of every task (or of the
    ''' current task only), variables, lookup lists and the fields of the open data source. The hits
    ''' come back in SearchResults in the order the main window walks them: task by task and, within
    ''' a task, by action line; records by record number.
    ''' </summary>
    Public Class CEngine_Search

#Region "Private members"
        Private mobjSession As CSession
        Private mobjSearchResults As FOXSession.CSearchResults
        ''' <summary>
        ''' Read by Matches on every comparison, so it must be set before any walker runs.
        ''' </summary>
        Private mstrLastSearch As String = String.Empty
#End Region

        Public Sub New(ByVal objSession As CSession)
            mobjSession = objSession
            mobjSearchResults = New FOXSession.CSearchResults
        End Sub

        ''' <summary>The hits of the last search (Nothing before the first one).</summary>
        Public ReadOnly Property SearchResults As FOXSession.CSearchResults
            Get
                ' The constructor already creates an empty collection, so this returns that before
                ' the first search.
                Return mobjSearchResults
            End Get
        End Property

        Public ReadOnly Property LastSearch As String
            Get
                Return mstrLastSearch
            End Get
        End Property

        ''' <summary>Searches for strText (no case) in the items venmItemsToSearch names; returns the number of hits.</summary>
        Public Function StartSearch(ByVal strText As String, ByVal venmItemsToSearch As FOXEnum.genmItemsToSearch) As Integer
            ' A new collection on each call, so a collection a caller got earlier keeps the older
            ' hits.
            mobjSearchResults = New FOXSession.CSearchResults
            mstrLastSearch = If(strText, String.Empty)
            ' Empty text returns 0 with empty results, though LastSearch is still updated.
            If mstrLastSearch = "" OrElse mobjSession Is Nothing OrElse mobjSession.Project Is Nothing Then Return 0

            ' Several enum values share one walker; a value with no Case here searches nothing and
            ' returns 0.
            Select Case venmItemsToSearch
                Case FOXEnum.genmItemsToSearch.gintCURRENT_TASK
                    ' False leaves the task's own name out, so only its actions are searched.
                    Call SearchTask(mobjSession.Project.CurrentTask, False)
                Case FOXEnum.genmItemsToSearch.gintTASKS, FOXEnum.genmItemsToSearch.Actions
                    Call SearchTasks()
                Case FOXEnum.genmItemsToSearch.gintVARIABLES, FOXEnum.genmItemsToSearch.genmItemsToSearch_ItemNames
                    Call SearchVariables()
                Case FOXEnum.genmItemsToSearch.Data, FOXEnum.genmItemsToSearch.gintDATA_TABLE_FIELDS
                    Call SearchData()
                Case FOXEnum.genmItemsToSearch.Lists
                    Call SearchLists()
                Case FOXEnum.genmItemsToSearch.AllItems
                    Call SearchTasks()
                    Call SearchVariables()
                    Call SearchLists()
                    Call SearchData()
            End Select
            Return mobjSearchResults.Count
        End Function

#Region "Searches"
        Private Function Matches(ByVal strValue As String) As Boolean
            ' Case-insensitive substring test; for example "cust" matches "Customer", and a
            ' Nothing value never matches.
            Return strValue IsNot Nothing AndAlso strValue.IndexOf(mstrLastSearch, StringComparison.OrdinalIgnoreCase) >= 0
        End Function

        Private Sub AddResult(ByVal venmType As FOXEnum.genmSearchItemType, ByVal strGUID As String, ByVal strName As String,
                              Optional ByVal strParentTaskGUID As String = "", Optional ByVal intLine As Integer = 0, Optional ByVal strDetails As String = "")
            Dim objResult As New FOXSession.CSearchResult
            With objResult
                .ItemType = venmType
                .ItemGUID = strGUID
                .ItemName = strName
                .ParentTaskGUID = strParentTaskGUID
                .ActionLineNo = intLine
                .Details = strDetails
            End With
            mobjSearchResults.Add(objResult)
        End Sub

        Private Sub SearchTasks()
            ' Group by group and task by task, so action hits stay grouped under their task.
            For Each objGroup As FTScriptProject.CTaskGroup In mobjSession.Project.TaskGroups
                For Each objTask As FTScriptProject.CTask In objGroup.Tasks
                    Call SearchTask(objTask, True)
                Next
            Next
        End Sub

        ''' <summary>The task's name (when asked) and each action's name, caption lines and note.</summary>
        Private Sub SearchTask(ByVal objTask As FTScriptProject.CTask, ByVal blnIncludeTaskName As Boolean)
            If objTask Is Nothing Then Exit Sub
            If blnIncludeTaskName AndAlso Matches(objTask.TaskName) Then
                Call AddResult(FOXEnum.genmSearchItemType.TaskName, objTask.TaskGUID, objTask.TaskName)
            End If
            ' Actions are numbered from 1, and that number becomes the hit's line.
            For intLine As Integer = 1 To objTask.ActionCount
                Dim objAction As FTScriptProject.CAction = objTask.Action(intLine)
                Dim strText As String = ActionText(objAction)
                ' At most one hit per action, however many of its parts match; the hit's name is
                ' the whole joined text.
                If Matches(strText) Then
                    Call AddResult(FOXEnum.genmSearchItemType.Action, objAction.GUID, strText, objTask.TaskGUID, intLine)
                End If
            Next
        End Sub

        ''' <summary>All the text the task editor shows for an action, one line after the other.</summary>
        Public Function ActionText(ByVal objAction As FTScriptProject.CAction) As String
            Dim objText As New System.Text.StringBuilder
            Dim intLines As Integer = 1
            ' Without action definitions there is no action name and only the first detail line is
            ' read.
            If mobjSession.ActionDefs IsNot Nothing Then
                objText.Append(mobjSession.ActionDefs.RetrieveActionNameFromActionType(objAction.ActionType))
                ' At least one detail line is read even when the definition reports 0.
                intLines = Math.Max(1, mobjSession.ActionDefs.RetrieveDetailLineCountFromActionType(objAction.ActionType))
            End If
            For intDetail As Integer = 1 To intLines
                Dim strLine As String = String.Empty
                ' A caption that throws is treated as an empty line and skipped.
                Try
                    strLine = objAction.GetDetailLineCaption(intDetail)
                Catch ex As Exception
                End Try
                ' Parts are joined with " | ", for example "Click | Button1 | check total".
                If strLine <> "" Then objText.Append(" | ").Append(strLine)
            Next
            ' A Nothing note equals "" in Visual Basic, so it is skipped too.
            If objAction.Notes <> "" Then objText.Append(" | ").Append(objAction.Notes)
            Return objText.ToString
        End Function

        Private Sub SearchVariables()
            Dim objVariables As JalriRel.CVariables = mobjSession.Project.Variables
            If objVariables Is Nothing Then Exit Sub
            For Each objVariable As JalriRel.CVariable In objVariables
                Dim strValue As String = String.Empty
                Try
                    ' When the value cannot become a string it stays empty, so only the name or
                    ' description can match.
                    strValue = CStr(objVariable.Value)
                Catch ex As Exception
                End Try
                If Matches(objVariable.Name) OrElse Matches(strValue) OrElse Matches(objVariable.Description) Then
                    ' The variable's name serves as its id.
                    Call AddResult(FOXEnum.genmSearchItemType.Variable, objVariable.Name, objVariable.Name)
                End If
            Next
        End Sub

        Private Sub SearchLists()
            Dim objLists As JalriRel.CLookupLists = mobjSession.Project.LookupLists
            If objLists Is Nothing Then Exit Sub
            For Each objList As JalriRel.CLookupList In objLists
                ' Only list names are searched, not their entries.
                If Matches(objList.Name) Then
                    Call AddResult(FOXEnum.genmSearchItemType.LookupList, objList.Name, objList.Name)
                End If
            Next
        End Sub

        ''' <summary>Every field of every record of the open data source; the record number is the hit's line.</summary>
        Private Sub SearchData()
            Dim objData As JalriRel.CEngine_Database = mobjSession.DataEng
            If objData Is Nothing OrElse Not objData.IsOpen Then Exit Sub
            ' Saved so the scan below can put the data source back where the user left it.
            Dim intCurrent As Integer = objData.CurRecPtr
            For intRecord As Integer = 1 To objData.RecordCount
                objData.SetCurrentRec(intRecord)
                For intField As Integer = 0 To objData.FieldCount - 1
                    Dim strField As String = objData.FieldName(intField)
                    ' Null fields are skipped before CStr, which would otherwise see a null value.
                    If objData.FieldValIsNull(strField) Then Continue For
                    If Matches(CStr(objData.FieldVal(strField))) Then
                        ' The id joins record and field, for example "3:City"; the matched value
                        ' is the name and the field name goes in the details.
                        Call AddResult(FOXEnum.genmSearchItemType.DataTable, CStr(intRecord) & ":" & strField, CStr(objData.FieldVal(strField)), "", intRecord, strField)
                    End If
                Next
            Next
            ' When the saved pointer was 0 or below, the data source is left on the last record
            ' scanned.
            If intCurrent > 0 Then objData.SetCurrentRec(intCurrent)
        End Sub
#End Region

    End Class

End Namespace
