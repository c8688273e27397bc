Public Enum genmSearchCandidateType
   ''' <summary>
   ''' Unknown is 0, so an unset candidate matches none of the three types.
   ''' </summary>
   Unknown
   CHTMLDoc
   CHTMLTable
   IHTMLElement
   ' Aliases of the members above.
   ' (Candidates of cells, of a highlighted row and of element lists are elements; a column
   ' search collects tables. CSearchCandidates adds only documents, tables or elements.)
   CELLINHIGHLIGHTEDROW = IHTMLElement
   enmAC_MatchHTMLElems = IHTMLElement
   genmSearchCandidateTypeTableCell = IHTMLElement
   IHTMLElementCollection = IHTMLElement
   enmTableSrchCol = CHTMLTable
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
