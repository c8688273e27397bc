Public Enum genmSearchCandidateType
   ''' <summary>
   ''' Unknown is 0, so an unset candidate matches none of the three types.
   ''' </summary>
   Unknown
   CHTMLDoc
   CHTMLTable
   IHTMLElement
End Enum
