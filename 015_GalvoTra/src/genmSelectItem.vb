Public Enum genmSelectItem
   ''' <summary>
   ''' enmFirst is 0; reordering members changes the number each one carries.
   ''' </summary>
   enmFirst
   enmLast
   enmNext
   enmPrevious
   enmSpecific
   ' Meanings the parts name that the members above did not hold.
   genmSelectItemBy_INDEX = 5
   gintSELECTIT_DOWN = 6
   gintSELECTIT_NEXT = 7
   gintSELECTIT_OPTIONSELECT = 8
   gintSELECTIT_PREVIOUS = 9
   gintSELECTIT_UP = 10
   SpecificItem = 11
   ' Other names the parts use for the members above; each reads back as that member.
   First = enmFirst
   genmSelectItemFirst = enmFirst
   genmSelectItemLast = enmLast
   Last = enmLast
   genmSelectItemNext = enmNext
   [Next] = enmNext
   genmSelectItemPrevious = enmPrevious
   Previous = enmPrevious
   genmSelectItemSpecific = enmSpecific
End Enum
