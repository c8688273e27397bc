Public Enum genmScriptErrorResumeType
   ''' <summary>
   ''' Stop is bracketed because it is a Visual Basic keyword; it is 0 and so the default.
   ''' </summary>
   [Stop]
   ReturnToActionAndStop
   SkipTheAction
   RetryTheAction
   SkipToEnd
   GoToStart
   GoToLabel
   JumpToLabel
   ' Meanings the parts name that the members above did not hold.
   genmScriptErrGoToLabel = 8
   genmScriptErrGoToStart = 9
   genmScriptErrJumpLabel = 10
   genmScriptErrResumeNext = 11
   genmScriptErrResumeRetry = 12
   genmScriptErrResumeSkipToEnd = 13
End Enum
