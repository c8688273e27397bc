''' <summary>
''' The texts CDiag writes for the entry to and the exit from a traced method. With a detail the
''' line reads, for example, "ENTER -> (detail)".
''' </summary>
Public Module modConstants_Strings

   Public Const gstrENTER_TEXT As String = "ENTER"
   Public Const gstrENTER_TEXT_BEG As String = "ENTER -> ("
   Public Const gstrENTER_TEXT_END As String = ")"

   Public Const gstrEXIT_TEXT As String = "EXIT"
   Public Const gstrEXIT_TEXT_BEG As String = "EXIT -> ("
   Public Const gstrEXIT_TEXT_END As String = ")"

End Module
