''' <summary>
''' Values of the action error type setting, as the parts name them.
''' </summary>
Public Enum genmActionErrorType
    ActionNoError = 1
    ActionUnexpectedInternalError = 2
    AET_ActionProcessingError = 3
    DBFieldUnidentifiable = 4
    DBRecIsNothing = 5
    FieldNotExist = 6
    ftaErrType_NoDatabase = 7
    genmActionErrorTypeNO_RECORDSET_FOR_SPECIFIED_TABLE = 8
    genmActionErrorTypeUNRECOGNIZED_TOKEN = 9
    gintACTION_ERROR_SOFT = 10
    MissingVariable = 11
    NoCurrentActionDBRec = 12
    VariableNotExist = 13
    VariableUnidentifiable = 14
End Enum
