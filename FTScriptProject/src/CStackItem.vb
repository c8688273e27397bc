' Holds one stack entry, a task name plus an integer action pointer, and raises StackItemChanged
' whenever either one is updated so that an owning collection can react. The name can only be
' changed through SetTaskName, while ActionPointer can be set directly.
Option Strict Off
Option Explicit On

<ComClass()> Public Class CStackItem
	'@Folder("Classes.StackManagement.CStackItem")
	Private mstrTaskName As String
	Private mintActionPointer As Integer

    Public Delegate Sub StackItemChangedHandler()

    'Events that are exposed by the Class object.
    Public Event FTError(ByRef strMsg As String, ByRef strMsgTitle As String, ByVal intErrNum As Integer, ByVal intFlags As Integer)
    Public Event StackItemChanged As StackItemChangedHandler

    Public Property ActionPointer() As Integer
        Get
            ActionPointer = mintActionPointer
        End Get
        Set(ByVal Value As Integer)
            ' Because the value is compared first, assigning the same pointer again raises no
            ' event.
            If mintActionPointer <> Value Then
                mintActionPointer = Value
                RaiseEvent StackItemChanged()
            End If
        End Set
    End Property

    Public ReadOnly Property TaskName() As String
        Get
            TaskName = mstrTaskName
        End Get
    End Property

    ''' <summary>
    ''' Unlike ActionPointer, this raises StackItemChanged every time it is called, even when the
    ''' new name equals the current one.
    ''' </summary>
    Public Sub SetTaskName(ByVal strNewTaskName As String)
        On Error GoTo ErrHnd

        mstrTaskName = strNewTaskName
        RaiseEvent StackItemChanged()

ExitSub:

        Exit Sub

ErrHnd:
        Resume Next
    End Sub
End Class
