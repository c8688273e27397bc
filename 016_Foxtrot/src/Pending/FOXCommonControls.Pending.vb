Option Explicit On

' PENDING (issues 12 and 13): these classes are declared with the members the main form calls, so
' that 016 compiles; their behaviour is not written yet (the members do nothing and return Nothing).

Namespace Global.FOXCommonControls

    Public Class ccInfoPanel
        Inherits UserControl
        Public Event ExpandedStateChanged()
        Public ReadOnly Property RequiredHeight As Integer
        Public Sub UpdateStatusText(Optional ByVal strText As String = "", Optional ByVal blnBusy As Boolean = False, Optional ByVal objArg3 As Object = Nothing)
        End Sub
        Public Function ApplyExperienceLevel() As Object
            Return Nothing
        End Function
        Public Property AverageSpeed As Object
        Public Property BlackedOut As Object
        Public Function Collapse() As Object
            Return Nothing
        End Function
        Public Property CompletionTime As Object
        Public Function InitializeStats() As Object
            Return Nothing
        End Function
        Public Property PerMinute As Object
        Public Property Redraw As Object
        Public Property RunsCompleted As Object
        Public Property RunsRemaining As Object
        Public Property Session As Object
        Public Property TimeElapsed As Object
        Public Property TimeRemaining As Object
    End Class

End Namespace
