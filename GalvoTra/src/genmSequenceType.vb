''' <summary>
''' Sequence types run from Unknown 0 to ITISearch 5, the explicit members 6 to 9 follow, and
''' enmSequenceType_Invalid equals Unknown.
''' </summary>
Public Enum genmSequenceType
   Unknown
   ITISendData
   ITISelectItem
   Mouse
   TransferData
   ITISearch
   eToggleUIFreeze = 6
   genmSeqDesktop = 7
   genmSeqDOS = 8
   genmSeqPocketPC = 9
   ' Aliases of the members above.
   gintSEQUENCETYPE_ITI_SEARCH = ITISearch
   ITI_SEARCH = ITISearch
   ITI_SENDDATA = ITISendData
   REG_SENDDATA = ITISendData
   enmSequenceType_Invalid = Unknown
End Enum
