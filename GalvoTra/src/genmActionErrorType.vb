''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmActionErrorType
    ActionNoError = 0
    ActionUnexpectedInternalError = 1
    AET_ActionProcessingError = 2
    DBFieldUnidentifiable = 3
    DBRecIsNothing = 4
    FieldNotExist = 5
    ftaErrType_NoDatabase = 6
    genmActionErrorTypeNO_RECORDSET_FOR_SPECIFIED_TABLE = 7
    genmActionErrorTypeUNRECOGNIZED_TOKEN = 8
    gintACTION_ERROR_SOFT = 9
    VariableNotExist = 10
    VariableUnidentifiable = 11
    ' Aliases of the members above.
    NoCurrentActionDBRec = DBRecIsNothing
    MissingVariable = VariableNotExist
    ftaErrType_UndefinedVariable = VariableNotExist
    ftaErrType_NoField = FieldNotExist
End Enum
