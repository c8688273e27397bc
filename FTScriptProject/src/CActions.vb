' Wraps a base generic collection as a list of CAction objects and adds typed lookup by position,
' key and GUID. AddAction and AddActionWithKey refuse Nothing and actions whose type is
' genmActNoAction, and they report failures as False rather than raising. Copy rebuilds this
' collection from another one with newly created CAction objects, each handed the diagnostics
' object stored here. Diagnostics should therefore be set before Copy is called.
Imports EvlaRo
Imports GalvoTra
Imports Microsoft.VisualBasic.MsgBoxStyle

<ComClass()>
Public Class CActions
  Inherits FTCollection.CGeneric_Collection

#Region "Variables"
  '---Module Level Variables---
  Private mobjDiagnostics As CDiag


#End Region

#Region "Properties"
  ''' <summary>
  ''' Returns Nothing instead of raising when the position is out of range, the same as Item.
  ''' </summary>
  Public ReadOnly Property Action(ByVal intPositionIndex As Integer) As CAction
    Get
      If MyBase.ItemExists(intPositionIndex) Then
        Action = MyBase.ItemByIndex(intPositionIndex)
      Else
        Action = Nothing
      End If
    End Get
  End Property

  Public ReadOnly Property Action(strKey As String) As CAction
    Get
      If MyBase.ItemExists(strKey) Then
        Action = MyBase.ItemByKey(strKey)
      Else
        Action = Nothing
      End If
    End Get
  End Property

  Public Overrides ReadOnly Property Count() As Integer
    Get
      Count = MyBase.Count
    End Get
  End Property

  ''' <summary>
  ''' Write-only; the stored object is passed to each action that Copy creates and is used nowhere
  ''' else in this class.
  ''' </summary>
  Public WriteOnly Property Diagnostics() As CDiag
    Set(value As CDiag)
      mobjDiagnostics = value
    End Set
  End Property

  Public ReadOnly Property Item(ByVal intPositionIndex As Integer) As CAction
    Get
      If MyBase.ItemExists(intPositionIndex) Then
        Item = MyBase.ItemByIndex(intPositionIndex)
      Else
        Item = Nothing
      End If
    End Get
  End Property

  ''' <summary>
  ''' Scans the items in order and returns the first whose GUID equals the argument, or Nothing when
  ''' none match; the cost grows with the number of items.
  ''' </summary>
  Public ReadOnly Property ItemByGUID(ByVal strGUID As String) As CAction
    Get
      On Error GoTo PROC_ERR
      Dim objTestAction As CAction
      Dim objParmEnumerator As IEnumerator

      ItemByGUID = Nothing
      objParmEnumerator = GetEnumerator()
      Do While objParmEnumerator.MoveNext()
        objTestAction = objParmEnumerator.Current
        If objTestAction.GUID = strGUID Then
          ItemByGUID = objTestAction
          Exit Do
        End If
      Loop
      ' Disposal runs only on the normal path; an error jumps past it.
      If TypeOf objParmEnumerator Is IDisposable Then
        TryCast(objParmEnumerator, IDisposable).Dispose()
      End If

      On Error Resume Next
PROC_ERR:
    End Get
  End Property
#End Region

#Region "Methods"
  ''' <summary>
  ''' Built on ItemByGUID, so a miss costs a full scan.
  ''' </summary>
  Public Function ItemExistsByGuid(ByVal strGUID As String) As Boolean
    On Error GoTo PROC_ERR

    ItemExistsByGuid = False

    If (Me.ItemByGUID(strGUID) IsNot Nothing) Then
      ItemExistsByGuid = True
    Else
      ItemExistsByGuid = False
    End If

PROC_ERR:
  End Function

  Public Sub New()

  End Sub

  Public Function AddAction(ByRef objAction As CAction) As Boolean
    On Error GoTo PROC_ERR

    If objAction Is Nothing Then
      AddAction = False
      Exit Function
    End If

    ' Actions of this type are never stored.
    If objAction.ActionType = genmAction.genmActNoAction Then
      AddAction = False
      Exit Function
    End If

    MyBase.Add(objAction)
    AddAction = True
    Exit Function

PROC_ERR:
    AddAction = False
  End Function

  Public Function AddActionWithKey(ByRef objAction As CAction, ByVal strKey As String) As Boolean
    On Error GoTo PROC_ERR


    If objAction Is Nothing Then
      AddActionWithKey = False
      Exit Function
    End If

    If objAction.ActionType = genmAction.genmActNoAction Then
      AddActionWithKey = False
      Exit Function
    End If

    ' Any error raised by the base Add, such as one over the key, becomes a False return.
    MyBase.Add(objAction, strKey)
    AddActionWithKey = True
    Exit Function

PROC_ERR:
    AddActionWithKey = False
  End Function

  Public Overrides Sub Clear()

    Try
      MyBase.Clear()
    Catch ex As Exception
      'SWALLOW ERROR
    End Try
  End Sub

  Public Sub Copy(ByRef objSourceObjects As CActions)
    On Error GoTo PROC_ERR

    Dim objSource As CAction
    Dim objTarget As CAction
    Dim objEnum As IEnumerator

    ' The collection is emptied before the source is read, so if objSourceObjects is Nothing the
    ' enumerator call fails and this collection is left empty.
    Clear()

    objEnum = objSourceObjects.GetEnumerator()

    Do While objEnum.MoveNext()
      objSource = objEnum.Current
      ' A new CAction is created for each source item instead of storing the source object itself.
      objTarget = New CAction
      objTarget.Diagnostics = mobjDiagnostics
      objTarget.Copy(objSource, False, True, False)
      MyBase.Add(objTarget)
    Loop

    If TypeOf objEnum Is IDisposable Then
      TryCast(objEnum, IDisposable).Dispose()
    End If
PROC_EXIT:
    On Error Resume Next

    objSource = Nothing
    objTarget = Nothing
    Exit Sub

' After an error, copying stops at the first failure; the failed action is not added.
PROC_ERR:
    Resume PROC_EXIT
  End Sub

#End Region
End Class
