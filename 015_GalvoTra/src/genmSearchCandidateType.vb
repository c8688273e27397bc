Public Enum genmSearchCandidateType
   ''' <summary>
   ''' Unknown is 0, so an unset candidate matches none of the three types.
   ''' </summary>
   Unknown
   CHTMLDoc
   CHTMLTable
   IHTMLElement
   ' Meanings the parts name that the members above did not hold.
   CELLINHIGHLIGHTEDROW = 4
   enmAC_MatchHTMLElems = 5
   enmTableSrchCol = 6
   genmSearchCandidateTypeTableCell = 7
   IHTMLElementCollection = 8
   ' Other names the parts use for the members above; each reads back as that member.
   BROWSERDOC = CHTMLDoc
   HTMLDocCandidate = CHTMLDoc
   mprmHTMLDoc = CHTMLDoc
   sctHTMLDoc = CHTMLDoc
   genmHTMLTableElemCandidate = CHTMLTable
   HTMLTable = CHTMLTable
   HTMLTableCandidate = CHTMLTable
   mprmHTMLTable = CHTMLTable
   TABLE = CHTMLTable
   TableCandidates = CHTMLTable
   CT_ELEM = IHTMLElement
   eGetElement = IHTMLElement
   enmSearchCandidateType_HTMLElem = IHTMLElement
   genmSearchCandidateHTMLElement = IHTMLElement
   HTMLElemCandidate = IHTMLElement
   mprmHTMLElem = IHTMLElement
   mprmNothing = Unknown
   CandidateType_SearchResult_List = IHTMLElement
End Enum
