''' <summary>
''' Names which item to select: first 0, last 1, next 2, previous 3, or a specific one 4. Aliases
''' such as gintSELECTIT_DOWN and gintSELECTIT_UP map onto next and previous, so those names give
''' the same numbers.
''' </summary>
Public Enum genmSelectItem
   enmFirst
   enmLast
   enmNext
   enmPrevious
   enmSpecific
   ' Aliases of the members above.
   First = enmFirst
   genmSelectItemFirst = enmFirst
   genmSelectItemLast = enmLast
   Last = enmLast
   genmSelectItemNext = enmNext
   gintSELECTIT_DOWN = enmNext
   gintSELECTIT_NEXT = enmNext
   [Next] = enmNext
   genmSelectItemPrevious = enmPrevious
   gintSELECTIT_PREVIOUS = enmPrevious
   gintSELECTIT_UP = enmPrevious
   Previous = enmPrevious
   genmSelectItemBy_INDEX = enmSpecific
   genmSelectItemSpecific = enmSpecific
   gintSELECTIT_OPTIONSELECT = enmSpecific
   SpecificItem = enmSpecific
End Enum
