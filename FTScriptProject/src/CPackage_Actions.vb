' Keeps the ordered list of package actions and propagates shared Dirty and Diagnostics objects to
' each action it holds. Each action's Order is treated as its place in the list, from 1 for the
' first to Count for the last. AddPackageAction inserts by Order and raises the Order of the
' actions after it, while DeleteAction removes by index and lowers the Order of those after it.
' MoveUp and MoveDown combine the two: they copy the selected action, delete it, shift the copy's
' Order by one and add it back. Errors are traced through the Diagnostics object when tracing is
' on and are otherwise swallowed.
Option Explicit On

Imports FTCollection
Imports JalriRel
Imports EvlaRo
Imports GalvoTra

<ComClass()>
Public Class CPackage_Actions
    Inherits FTCollection.CGeneric_Collection

#Region "Class Variables"

    Private mobjDiagnostics As CDiag
    Private mobjDirty As CDirty

#End Region

#Region " CPackage_Actions Class Properties "
    ''' <remarks>Master as of 4/17/2018</remarks>
    Public Overrides ReadOnly Property Count() As Integer
        Get
            Return MyBase.Count
        End Get
    End Property


    ''' <summary>
    ''' Setting this also sets each contained action's Diagnostics, which in turn passes the value
    ''' on to that action's extension properties.
    ''' </summary>
    Public Property Diagnostics() As CDiag
        Set(value As CDiag)
            mobjDiagnostics = value
            ' Existing items get the new value here. Actions added later receive it when they
            ' are added.
            For Each objItem As CPackage_Action In Me
                objItem.Diagnostics = value
            Next
        End Set
        Get
            Diagnostics = mobjDiagnostics
        End Get
    End Property


    ''' <summary>
    ''' The stored value is applied to every action already held, and to each action that
    ''' AddPackageAction or AddPackageActionWithKey adds afterwards.
    ''' </summary>
    Public Property Dirty() As CDirty
        Get
            Dirty = mobjDirty
        End Get
        Set(value As CDirty)
            mobjDirty = value

            ' Existing items get the new value here. Actions added later receive it when they
            ' are added.
            For Each objItem As CPackage_Action In Me
                objItem.Dirty = value
            Next
        End Set
    End Property


    ''' <remarks>Master as of 3/16/2018</remarks>
    Default ReadOnly Property Item(intPositionIndex As Integer) As CPackage_Action
        Get
            ' A position that does not exist gives Nothing instead of raising an error.
            If MyBase.ItemExists(intPositionIndex) Then
                Return CType(MyBase.ItemByIndex(intPositionIndex), CPackage_Action)
            Else
                Return Nothing
            End If
        End Get
    End Property


    ReadOnly Property PackageAction(strKey As String) As CPackage_Action
        Get
            ' A failed lookup is traced when tracing is on and returns Nothing.
            On Error GoTo PROC_ERR
            PackageAction = Nothing

            If MyBase.ItemExists(strKey) Then
                Return CType(MyBase.ItemByKey(strKey), CPackage_Action)
            Else
                Return Nothing
            End If

PROC_EXIT:
            Exit Property

PROC_ERR:
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'")
                End If
            End If
            GoTo PROC_EXIT
        End Get
    End Property


    ''' <remarks>Master as of 3/16/2018</remarks>
    ReadOnly Property PackageActionByIndex(intPositionIndex As Integer) As CPackage_Action
        Get

            On Error GoTo PROC_ERR
            PackageActionByIndex = Nothing

            If MyBase.ItemExists(intPositionIndex) Then
                Return CType(MyBase.ItemByIndex(intPositionIndex), CPackage_Action)
            Else
                Return Nothing
            End If

PROC_EXIT:
            Exit Property

PROC_ERR:
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'")
                End If
            End If
            GoTo PROC_EXIT

        End Get
    End Property


    ''' <summary>
    ''' Returns the same value as the overridden Count.
    ''' </summary>
    ReadOnly Property ItemCount As Integer
        Get
            Return Count
        End Get
    End Property

#End Region

#Region "CPackage_Actions Class Methods"

    ''' <summary>
    ''' No setup happens here; Dirty and Diagnostics stay Nothing until a caller sets them.
    ''' </summary>
    Public Sub New()
        On Error GoTo PROC_ERR

PROC_EXIT:
        Exit Sub

PROC_ERR:
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'")
            End If
        End If
        Resume Next

    End Sub


    ''' <summary>
    ''' Adds the specified new Action to the CPackage_Actions collection object.
    ''' </summary>
    ''' <returns>Boolean</returns>
    ''' <remarks>Master as of 3/15/2018</remarks>
    Function AddPackageAction(ByRef objPackageAction As CPackage_Action) As Boolean
        ' Returns False for Nothing or for an action of type enmNone without changing the
        ' collection. The Boolean result also stays False if an error is raised.
        On Error GoTo PROC_ERR
        Dim objSavedAction As CPackage_Action

        If objPackageAction Is Nothing Then
            AddPackageAction = False
        Else
            If objPackageAction.PackageActionType = genmPackageActionTypes.enmNone Then
                AddPackageAction = False
            Else
                'Add Action to Collection
                If Count = 0 Then
                    MyBase.Add(objPackageAction)
                Else
                    ' The action's Order less one is passed to the base Add as its position, so
                    ' the caller must set Order before adding.
                    MyBase.Add(objPackageAction, objPackageAction.Order - 1)
                End If

                ' Worked example: adding an action with Order 2 to three actions makes Count 4.
                ' Since 4 > 2, the loop visits indexes 3 and 4 and raises each one's Order by one.
                ' An action added with Order equal to the new Count shifts nothing.
                If Count > objPackageAction.Order Then
                    For i As Integer = objPackageAction.Order + 1 To Count
                        objSavedAction = CType(MyBase.ItemByIndex(i), CPackage_Action)
                        objSavedAction.Order = objSavedAction.Order + 1
                    Next i
                End If

                ' The shared objects are applied only when they are set, so an action added before
                ' Dirty or Diagnostics is assigned keeps its own values.
                If Not mobjDirty Is Nothing Then objPackageAction.Dirty = mobjDirty
                If Not mobjDiagnostics Is Nothing Then objPackageAction.Diagnostics = mobjDiagnostics
                AddPackageAction = True
            End If
        End If

PROC_EXIT:
        On Error Resume Next
        objSavedAction = Nothing
        Exit Function

PROC_ERR:
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'")
            End If
        End If
        GoTo PROC_EXIT

    End Function


    ''' <summary>
    ''' Adds the specified new Action using the specified key to the CPackage_Actions collection object.
    ''' </summary>
    ''' <returns>Boolean</returns>
    ''' <remarks>Master as of 3/15/2018</remarks>
    Function AddPackageActionWithKey(ByRef objPackageAction As CPackage_Action, strKey As String) As Boolean
        ' Unlike AddPackageAction, this path neither reads nor shifts any Order values.
        On Error GoTo PROC_ERR
        AddPackageActionWithKey = False

        If objPackageAction Is Nothing Then
            AddPackageActionWithKey = False
        Else
            If objPackageAction.PackageActionType = genmPackageActionTypes.enmNone Then
                AddPackageActionWithKey = False
            Else
                'Add Action to Collection
                If Not Me.ItemExists(strKey) Then
                    MyBase.Add(objPackageAction, strKey)
                    If Not mobjDirty Is Nothing Then objPackageAction.Dirty = mobjDirty
                    If Not mobjDiagnostics Is Nothing Then objPackageAction.Diagnostics = mobjDiagnostics
                    AddPackageActionWithKey = True
                End If
            End If
        End If

PROC_EXIT:
        On Error Resume Next
        Exit Function

PROC_ERR:
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'")
            End If
        End If
        GoTo PROC_EXIT

    End Function


    ''' <summary>
    ''' Replaces the whole contents with fresh copies of the source actions. Each copy gets its own
    ''' new GUID unless blnCopyGUID is True.
    ''' </summary>
    Sub Copy(ByRef objSourcePackageActions As CPackage_Actions, Optional blnCopyGUID As Boolean = False)
        On Error GoTo PROC_ERR
        Dim objSourcePackageAction As CPackage_Action
        Dim objNewPackageAction As CPackage_Action

        Me.Clear()

        For Each objSourcePackageAction In objSourcePackageActions
            objNewPackageAction = New CPackage_Action
            objNewPackageAction.Copy(objSourcePackageAction, blnCopyGUID)
            ' Going through AddPackageAction means copies of enmNone actions are dropped. It also
            ' means each copy is placed by its Order and given this collection's Dirty and
            ' Diagnostics.
            AddPackageAction(objNewPackageAction)
        Next

PROC_EXIT:
        On Error Resume Next
        objSourcePackageAction = Nothing
        objNewPackageAction = Nothing
        Exit Sub

PROC_ERR:
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'")
            End If
        End If
        Resume Next

    End Sub


    ''' <summary>
    ''' Deletes the specified Action from the Actions collection
    ''' </summary>
    ''' <returns>Boolean</returns>
    ''' <remarks>Master as of 3/15/2018</remarks>
    Function DeleteAction(intItemIndexToDelete As Integer) As Boolean
        ' The result is False only when an error was raised; a failure inside the loop is traced
        ' and skipped by Resume Next.
        On Error GoTo PROC_ERR
        DeleteAction = False
        Dim blnReorder As Boolean
        Dim blnFailed As Boolean
        Dim objSavedAction As CPackage_Action

        ' The test uses Count before the removal. Worked example: deleting index 2 of 4 sets
        ' blnReorder; after removal Count is 3, and the loop lowers the Order of the items at
        ' indexes 2 and 3.
        If intItemIndexToDelete < Count Then
            blnReorder = True
        Else
            blnReorder = False
        End If

        'Remove the specified Action from the collection
        MyBase.RemoveAt(intItemIndexToDelete)

        If blnReorder Then
            For i As Integer = intItemIndexToDelete To Count
                objSavedAction = CType(MyBase.ItemByIndex(i), CPackage_Action)
                objSavedAction.Order = objSavedAction.Order - 1
            Next i
        End If

        DeleteAction = Not blnFailed

PROC_EXIT:
        On Error Resume Next
        objSavedAction = Nothing
        Exit Function

PROC_ERR:
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'")
            End If
        End If
        blnFailed = True
        Resume Next

    End Function


    ''' <summary>
    ''' Move selected Package Action item down by one position
    ''' </summary>
    ''' <remarks>Master as of 4/4/2018</remarks>
    Sub MoveDown(intItemIndexToMoveDown As Integer)
        On Error GoTo PROC_ERR
        ' The selected action is moved by reinserting a copy. Copy is called without blnCopyGUID,
        ' so the moved action ends up with a new GUID.
        Dim objTempAction As New CPackage_Action

        'Copy the selected Action to a temporary Action object
        With objTempAction
            .Copy(CType(MyBase.ItemByIndex(intItemIndexToMoveDown), CPackage_Action))       'Save copy of selected Action

            ' An Order of Count or more counts as last, so the list is left untouched.
            If .Order >= Count Then GoTo PROC_EXIT                                         'Already last, nothing to move
            ' DeleteAction must run before the Order change so that the shifts it makes line up
            ' with the copy's new position when AddPackageAction reinserts it.
            DeleteAction(intItemIndexToMoveDown)                                           'Remove selected Action from the Collection
            .Order = .Order + 1                                                            'Increment the Selected Action Order Property
            ' Worked example: with three actions, moving the one with Order 2 gives the copy Order
            ' 3. It is added at the end, so AddPackageAction shifts nothing.
            AddPackageAction(objTempAction)
        End With

PROC_EXIT:
        On Error Resume Next
        objTempAction = Nothing
        Exit Sub

PROC_ERR:
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'")
            End If
        End If
        Resume Next

    End Sub


    ''' <summary>
    ''' Move selected Package Action Item up by one position
    ''' </summary>
    ''' <remarks>Master as of 4/4/2018</remarks>
    Sub MoveUp(intItemIndexToMoveUp As Integer)
        On Error GoTo PROC_ERR
        Dim objTempAction As New CPackage_Action

        'Copy the selected Action to a temporary Action object
        With objTempAction
            .Copy(CType(MyBase.ItemByIndex(intItemIndexToMoveUp), CPackage_Action))         'Save copy of selected Action

            ' An Order of 1 or less counts as first, so the list is left untouched.
            If .Order <= 1 Then GoTo PROC_EXIT                                              'Already first, nothing to move
            DeleteAction(intItemIndexToMoveUp)                                              'Remove selected Action from the Collection
            .Order = .Order - 1                                                             'Decrement the Selected Action Order Property
            ' AddPackageAction inserts the copy at its decremented Order and raises the Order of
            ' the actions that follow it, restoring the sequence that DeleteAction had lowered.
            AddPackageAction(objTempAction)
        End With

PROC_EXIT:
        On Error Resume Next
        objTempAction = Nothing
        Exit Sub

PROC_ERR:
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'")
            End If
        End If
        Resume Next

    End Sub

#End Region

End Class
