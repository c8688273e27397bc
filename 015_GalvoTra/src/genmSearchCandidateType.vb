Public Enum genmSearchCandidateType
   ''' <summary>
   ''' Unknown is 0, so an unset candidate matches none of the three types.
   ''' </summary>
   Unknown
   CHTMLDoc
   CHTMLTable
   IHTMLElement
   ' Meanings the parts name that the members above did not hold.
   BROWSERDOC = 4
   CELLINHIGHLIGHTEDROW = 5
   CT_ELEM = 6
   eGetElement = 7
   enmAC_MatchHTMLElems = 8
   enmTableSrchCol = 9
   genmHTMLTableElemCandidate = 10
   genmSearchCandidateHTMLElement = 11
   genmSearchCandidateTypeTableCell = 12
   HTMLDocCandidate = 13
   HTMLElemCandidate = 14
   HTMLTable = 15
   HTMLTableCandidate = 16
   IHTMLElementCollection = 17
   mprmHTMLDoc = 18
   mprmHTMLElem = 19
   mprmNothing = 20
   TABLE = 21
   TableCandidates = 22
   ' Other names the parts use for the members above; each reads back as that member.
   mprmHTMLTable = HTMLTable
   sctHTMLDoc = mprmHTMLDoc
   enmSearchCandidateType_HTMLElem = mprmHTMLElem
End Enum
