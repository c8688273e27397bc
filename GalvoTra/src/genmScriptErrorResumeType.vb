''' <summary>
''' Lists the ways to resume after a script error, from Stop at 0 through JumpToLabel at 7, and each
''' alias shares one of those numbers.
''' </summary>
Public Enum genmScriptErrorResumeType
   [Stop]
   ReturnToActionAndStop
   SkipTheAction
   RetryTheAction
   SkipToEnd
   GoToStart
   GoToLabel
   JumpToLabel
   ' Aliases of the members above.
   genmScriptErrGoToLabel = GoToLabel
   genmScriptErrGoToStart = GoToStart
   genmScriptErrJumpLabel = JumpToLabel
   genmScriptErrResumeRetry = RetryTheAction
   genmScriptErrResumeNext = SkipTheAction
   genmScriptErrResumeSkipToEnd = SkipToEnd
End Enum
