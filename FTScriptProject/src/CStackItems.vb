' Keeps an ordered stack of CStackItem entries on top of a generic collection, where the top is
' the item at position Count. Each entry added through AddStackItem gets a handler, so a change on
' any entry is relayed as StackItemActionPtrChangedEvent. Clear, RemoveAt and RemoveTopStackItem
' each detach that handler before the base collection drops the item, which keeps the
' subscriptions matched to the contents.
Option Strict Off
Option Explicit On

<ComClass()> Public Class CStackItems
	Inherits FTCollection.CGeneric_Collection
	'@Folder("Classes.StackManagement.CStackItems")
	'Events that are exposed by the Class object.
    Public Event FTError(ByRef strMsg As String, ByRef strMsgTitle As String, ByVal intErrNum As Integer, ByVal intFlags As Integer)
    Public Event StackItemActionPtrChangedEvent()

	Public Overrides ReadOnly Property Count() As Integer
		Get
            Count = MyBase.Count
		End Get
	End Property

	'+++ VIP +++
	Default Public ReadOnly Property Item(ByVal intPositionIndex As Integer) As CStackItem
		Get
			' Returns Nothing instead of failing when the position holds no item, so callers must
			' test the result.
			If MyBase.ItemExists(intPositionIndex) Then
				Item = MyBase.ItemByIndex(intPositionIndex)
			Else
				Item = Nothing
			End If
		End Get
	End Property

	Public ReadOnly Property StackCount() As Integer
		Get
            StackCount = MyBase.Count
		End Get
	End Property

	'+++ VIP +++
    Public ReadOnly Property StackItem(ByVal intPositionIndex As Integer) As CStackItem
        Get
            If MyBase.ItemExists(intPositionIndex) Then
                StackItem = MyBase.ItemByIndex(intPositionIndex)
            Else
                StackItem = Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' This key-based lookup also returns Nothing for an unknown key.
    ''' </summary>
    Public ReadOnly Property StackItem(ByVal strKey As String) As CStackItem
        Get
            If MyBase.ItemExists(strKey) Then
                StackItem = MyBase.ItemByKey(strKey)
            Else
                StackItem = Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' The name and pointer are set before the handler is attached, so these first assignments
    ''' raise nothing at collection level. If an error occurs, Resume Next moves on to the following
    ''' statement.
    ''' </summary>
    Public Sub AddStackItem(ByVal strTaskName As String, ByVal intActionPointer As Integer)
        On Error GoTo ErrHnd

        Dim clsNewStackItem As CStackItem

        clsNewStackItem = New CStackItem
        With clsNewStackItem
            Call .SetTaskName(strTaskName)
            .ActionPointer = intActionPointer
        End With
        Call MyBase.Add((clsNewStackItem))
        AddHandler clsNewStackItem.StackItemChanged, AddressOf StackItemChangedEvent

ExitSub:
        On Error Resume Next

        Exit Sub

ErrHnd:
        Resume Next
    End Sub

    Public Overrides Sub Clear()
        Try
            ' Get rid of events first
            Dim clsStackItem As CStackItem
            ' Handlers are removed before the base clear, because the items can no longer be
            ' reached to unsubscribe once they are gone.
            For Each clsStackItem In Me
                RemoveHandler clsStackItem.StackItemChanged, AddressOf StackItemChangedEvent
            Next clsStackItem

            ' Base class method to avoid recursion
            Call MyBase.Clear()
        Catch ex As Exception

        End Try

    End Sub

    Public Sub ClearStack()
        On Error GoTo ErrHnd

        Call Clear()

ExitSub:

        Exit Sub

ErrHnd:
        Resume Next
    End Sub

    ''' <summary>
    ''' With three items the top is ItemByIndex(3), and an empty stack returns Nothing.
    ''' </summary>
    Public Function GetTopStackItem() As CStackItem
        On Error GoTo ErrHnd

        GetTopStackItem = Nothing
        If MyBase.Count > 0 Then
            GetTopStackItem = MyBase.ItemByIndex(MyBase.Count)
        End If

ExitFunction:
        On Error Resume Next

        Exit Function

ErrHnd:
        Resume Next

    End Function

    ''' <summary>
    ''' If the base call throws, the empty Catch lets the function end with its default value,
    ''' False.
    ''' </summary>
    Public Overrides Function IsEmpty() As Boolean
        Try
            Return MyBase.IsEmpty()
        Catch ex As Exception

        End Try

    End Function

    Public Overrides Function ItemExists(ByVal strKey As String) As Boolean
        Try
            Return MyBase.ItemExists(strKey)
        Catch ex As Exception

        End Try

    End Function

    Public Overrides Sub RemoveAt(ByVal intPositionIndex As Integer)
        Try
            RemoveHandler CType(MyBase.ItemByIndex(intPositionIndex), CStackItem).StackItemChanged, AddressOf Me.StackItemChangedEvent
            MyBase.RemoveAt(intPositionIndex)
        Catch ex As Exception

        End Try

    End Sub

    Public Sub RemoveTopStackItem()
        On Error GoTo ErrHnd

        If MyBase.Count > 0 Then
            ' The handler is detached while the item can still be reached at position Count,
            ' before it is removed.
            RemoveHandler CType(MyBase.ItemByIndex(MyBase.Count), CStackItem).StackItemChanged, AddressOf Me.StackItemChangedEvent
            Call MyBase.RemoveAt(MyBase.Count)
        End If

ExitSub:

        Exit Sub

ErrHnd:
        Resume Next
    End Sub

    ''' <summary>
    ''' Child items raise StackItemChanged for both pointer changes and task-name changes, so this
    ''' event fires for either one despite its name.
    ''' </summary>
    Public Sub StackItemChangedEvent()
        Try
            RaiseEvent StackItemActionPtrChangedEvent()
        Catch ex As Exception

        End Try

    End Sub

End Class
