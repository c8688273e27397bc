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
End Enum
