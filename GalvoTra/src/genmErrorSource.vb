''' <summary>
''' Two sources numbered 1 and 2; zero, the default, matches neither member.
''' </summary>
Public Enum genmErrorSource
    Script = 1
    esCtrl = 2
End Enum
