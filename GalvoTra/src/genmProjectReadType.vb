''' <summary>
''' Two read kinds numbered 1 and 2; zero names no member.
''' </summary>
Public Enum genmProjectReadType
    gintFSP = 1
    ProjectDefaultBot = 2
End Enum
