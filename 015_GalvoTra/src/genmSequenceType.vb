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
End Enum
