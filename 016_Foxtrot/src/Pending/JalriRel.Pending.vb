Option Explicit On

' PENDING (issues 12 and 13): these classes are declared with the members the main form calls, so
' that 016 compiles; their behaviour is not written yet (the members do nothing and return Nothing).

Namespace Global.JalriRel

    Public Class CCredential
        Public Property Unlocked As Boolean
    End Class

End Namespace
