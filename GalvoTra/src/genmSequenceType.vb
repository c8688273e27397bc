Public Enum genmSequenceType
   ''' <summary>
   ''' Unknown is 0 and so the default; ITISearch is last at 5.
   ''' </summary>
   Unknown
   ITISendData
   ITISelectItem
   Mouse
   TransferData
   ITISearch
   ' Meanings the parts name that the members above did not hold.
   eToggleUIFreeze = 6
   genmSeqDesktop = 7
   genmSeqDOS = 8
   genmSeqPocketPC = 9
   ' Other names the parts use for the members above; each reads back as that member.
   gintSEQUENCETYPE_ITI_SEARCH = ITISearch
   ITI_SEARCH = ITISearch
   ITI_SENDDATA = ITISendData
   REG_SENDDATA = ITISendData
   enmSequenceType_Invalid = Unknown
End Enum
