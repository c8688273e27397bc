''' <summary>
''' The procedures of this assembly that report an error through modDebugging.PrintDebugMessage.
''' PrintDebugMessage parses the reporting method's name into this enum, so every such procedure
''' is listed here by its exact name.
''' </summary>
Public Enum BaseProcedureName
   AddElemTraceItem
   AddElemTraceItem_Legacy
   AddHllapiItem
   AddTraceDivider
   AddTraceEnter
   AddTraceEnter_Legacy
   AddTraceErr
   AddTraceErr_Legacy
   AddTraceExit
   AddTraceExit_Legacy
   Clear
   Copy
   LimitTraceLength
   StopTrace
End Enum
