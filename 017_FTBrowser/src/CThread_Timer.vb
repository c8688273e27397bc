''' <summary>
''' A timer whose Tick event is raised on a thread-pool thread every Interval milliseconds
''' between StartTimer and StopTimer.
''' </summary>
Public Class CThread_Timer
    Implements IDisposable

    Private mobjTimer As System.Threading.Timer
    Private mintInterval As Integer = 1000

    Public Event Tick()

    Public Property Interval() As Integer
        Get
            Return mintInterval
        End Get
        Set(ByVal value As Integer)
            mintInterval = value
        End Set
    End Property

    Public Sub StartTimer()
        StopTimer()
        mobjTimer = New System.Threading.Timer(Sub(objState) RaiseEvent Tick(), Nothing, mintInterval, mintInterval)
    End Sub

    Public Sub StopTimer()
        If mobjTimer IsNot Nothing Then
            mobjTimer.Dispose()
            mobjTimer = Nothing
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        StopTimer()
    End Sub

End Class
