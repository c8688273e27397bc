''' <summary>
''' Names that mean the same thing are aliases of one number, so a value set under one name reads
''' back under another.
''' </summary>
Public Enum genmBotRunState_Detail
    Unknown = 0
    BREAK_RequestedToStopOrRestart = 1
    BREAK_Terminating = 2
    Enterprise_Bot_Computer_CoreCount_Limit_Violation = 3
    ERR_ON_FAILED_LICENSE_STARTSESSION = 4
    Idle_Default = 5
    ' The licence checks stop the start with this name; the start reads it as BREAK_Terminating.
    Shutting_Down_ExpiredLicense = BREAK_Terminating
    Waiting_For_MsgBox_Response = 7
    ' Aliases of the members above.
    ebrsd_Unknown = Unknown
End Enum
