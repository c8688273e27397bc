''' <summary>
''' One event type at 1; other numbers, zero included, have no name.
''' </summary>
Public Enum genmServiceTransactionEventType
    TEVENT_GP_BOT_STARTED = 1
End Enum
