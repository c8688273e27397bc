Option Strict On
Option Explicit On

''' <summary>
''' The dirty (unsaved changes) flag shared by a project and its objects. While LockDirtyFlag is
''' True the flag keeps its value whatever is assigned. A change of the flag raises DirtyChanged
''' when RaiseDirtyChangedEventOn is True; RaiseDirtyChangedEvent raises it on request.
''' </summary>
<ComClass()>
Public Class CDirty

    Public Event DirtyChanged(ByVal blnDirty As Boolean)

    Private mblnDirty As Boolean = False
    Private mblnLockDirtyFlag As Boolean = False
    Private mblnRaiseDirtyChangedEventOn As Boolean = True

    Public Property Dirty() As Boolean
        Get
            Return mblnDirty
        End Get
        Set(ByVal Value As Boolean)
            If mblnLockDirtyFlag Then Exit Property
            If mblnDirty <> Value Then
                mblnDirty = Value
                If mblnRaiseDirtyChangedEventOn Then RaiseEvent DirtyChanged(mblnDirty)
            End If
        End Set
    End Property

    Public Property LockDirtyFlag() As Boolean
        Get
            Return mblnLockDirtyFlag
        End Get
        Set(ByVal Value As Boolean)
            mblnLockDirtyFlag = Value
        End Set
    End Property

    Public Property RaiseDirtyChangedEventOn() As Boolean
        Get
            Return mblnRaiseDirtyChangedEventOn
        End Get
        Set(ByVal Value As Boolean)
            mblnRaiseDirtyChangedEventOn = Value
        End Set
    End Property

    Public Sub New()
    End Sub

    ''' <summary>Raises DirtyChanged with the current value, whatever RaiseDirtyChangedEventOn says.</summary>
    Public Sub RaiseDirtyChangedEvent()
        RaiseEvent DirtyChanged(mblnDirty)
    End Sub

End Class
