''' <summary>
''' Holds only genmAccess at 1; zero and other codes are unnamed.
''' </summary>
Public Enum genmSystemErrorCodes
    genmAccess = 1
End Enum
