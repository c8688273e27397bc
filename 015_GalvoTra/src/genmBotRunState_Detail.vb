''' <summary>
''' Values of the bot run state detail setting, as the parts name them.
''' </summary>
Public Enum genmBotRunState_Detail
    ebrsd_Unknown = 0
    BREAK_RequestedToStopOrRestart = 1
    BREAK_Terminating = 2
    Enterprise_Bot_Computer_CoreCount_Limit_Violation = 3
    ERR_ON_FAILED_LICENSE_STARTSESSION = 4
    Idle_Default = 5
    Shutting_Down_ExpiredLicense = 6
    Waiting_For_MsgBox_Response = 7
End Enum
