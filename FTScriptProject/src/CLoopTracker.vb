' Holds the state of one loop, namely its start, increment, current and total iterations, stack
' level, hit count, infinite flag and identifier. Listeners are notified through
' ChangeLoopTracker, which passes the tracker itself, but only when Iteration or TotalIterations
' is assigned. All other setters store their value silently.
Option Explicit On

Imports EvlaRo

''' <summary>
''' ComClass exposes the public properties and the event to COM clients.
''' </summary>
<ComClass()>
Public Class CLoopTracker

#Region "CLoopTracker Event Declarations"
    ''' <summary>
    ''' The handler receives the whole tracker, so a listener can read every property after a
    ''' change.
    ''' </summary>
    Public Delegate Sub ChangeLoopTrackerHandler(ByVal objLoopTracker As CLoopTracker)
    Public Event ChangeLoopTracker As ChangeLoopTrackerHandler
#End Region

    ''' <summary>
    ''' This is never set by the constructor, so it stays Nothing until a caller assigns
    ''' Diagnostics.
    ''' </summary>
    Private mobjDiagnostics As EvlaRo.CDiag

    Private mblnIsInfiniteLoop As Boolean
    Private mintHitCount As Integer
    Private mintIteration As Integer
    Private mintIncrement As Integer
    Private mintStackLevel As Integer
    Private mintStart As Integer
    Private mintTotalIterations As Integer
    Private mstrGUID As String

    Property Diagnostics As EvlaRo.CDiag
        Get
            Return Me.mobjDiagnostics
        End Get
        Set(value As EvlaRo.CDiag)
            Me.mobjDiagnostics = value
        End Set
    End Property

    Property GUID As String
        Get
            Return Me.mstrGUID
        End Get
        Set(Value As String)
            Me.mstrGUID = Value
        End Set
    End Property

    Property IsInfinite As Boolean
        Get
            Return Me.mblnIsInfiniteLoop
        End Get
        Set(ByVal Value As Boolean)
            Me.mblnIsInfiniteLoop = Value
        End Set
    End Property

    Property Increment As Integer
        Get
            Return Me.mintIncrement
        End Get
        Set(ByVal value As Integer)
            Me.mintIncrement = value
        End Set
    End Property

    Property Iteration As Integer
        Get
            Return Me.mintIteration
        End Get
        Set(Value As Integer)
            Me.mintIteration = Value
            ' The event fires on every assignment, even an unchanged one. Setting Iteration to 3
            ' twice raises it twice.
            RaiseEvent ChangeLoopTracker(Me)
        End Set
    End Property

    Property LoopHitCount As Integer
        Get
            Return Me.mintHitCount
        End Get
        Set(ByVal Value As Integer)
            Me.mintHitCount = Value
        End Set
    End Property

    Property StackLevel As Integer
        Get
            Return Me.mintStackLevel
        End Get
        Set(Value As Integer)
            Me.mintStackLevel = Value
        End Set
    End Property

    Property Start As Integer
        Get
            Return Me.mintStart
        End Get
        Set(Value As Integer)
            Me.mintStart = Value
        End Set
    End Property

    Property TotalIterations As Integer
        Get
            Return Me.mintTotalIterations
        End Get
        Set(Value As Integer)
            Me.mintTotalIterations = Value
            ' This raises the same event as Iteration, so listeners cannot tell which of the two
            ' properties changed.
            RaiseEvent ChangeLoopTracker(Me)
        End Set
    End Property

    ''' <summary>
    ''' Start is not reset here and keeps the Integer default of 0.
    ''' </summary>
    Public Sub New()

        Try

            Me.mblnIsInfiniteLoop = False
            Me.mintHitCount = 0
            Me.mintIncrement = 0
            Me.mintIteration = 0
            Me.mintStackLevel = 0
            Me.mintTotalIterations = 0
            ' GUID starts as String.Empty rather than Nothing.
            Me.mstrGUID = String.Empty
        Catch excep As Exception

        End Try

    End Sub

End Class
