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
   enmSequenceType_Invalid = 6
   eToggleUIFreeze = 7
   genmSeqDesktop = 8
   genmSeqDOS = 9
   genmSeqPocketPC = 10
   REG_SENDDATA = 11
   ' Other names the parts use for the members above; each reads back as that member.
   gintSEQUENCETYPE_ITI_SEARCH = ITISearch
   ITI_SEARCH = ITISearch
   ITI_SENDDATA = ITISendData
End Enum
