''' <summary>
''' No member is zero, so an unset value matches neither wait type.
''' </summary>
Public Enum genmWaitForTextWaitType
    WaitForTextToAppear = 1
    WaitForTextToDisappear = 2
End Enum
