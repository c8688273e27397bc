Public Enum genmSelectItem
   ''' <summary>
   ''' enmFirst is 0; reordering members changes the number each one carries.
   ''' </summary>
   enmFirst
   enmLast
   enmNext
   enmPrevious
   enmSpecific
End Enum
