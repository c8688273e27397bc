''' <summary>
''' Values of the service transaction event type setting, as the parts name them.
''' </summary>
Public Enum genmServiceTransactionEventType
    TEVENT_GP_BOT_STARTED = 1
End Enum
