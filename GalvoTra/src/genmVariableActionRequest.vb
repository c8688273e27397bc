''' <summary>
''' Values are implicit, so enmAdd is 0 and enmPaste is 7, and reordering the members would renumber
''' them.
''' </summary>
Public Enum genmVariableActionRequest
    enmAdd
    enmCopy
    enmClear
    enmClearAll
    enmDelete
    enmDuplicate
    enmEdit
    enmPaste
End Enum
