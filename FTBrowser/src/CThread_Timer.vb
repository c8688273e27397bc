''' <summary>
''' The type of CBrowsers' browser timer field. Nothing in the program creates or starts that
''' timer, so the class holds no members.
''' </summary>
Public Class CThread_Timer
End Class
