Public Enum genmSearchScope
   ''' <summary>
   ''' AllCols is 0 and so the default when the field is unset.
   ''' </summary>
   AllCols
   SpecificCol
   ' Meanings the parts name that the members above did not hold.
   CurrentColumn = 2
End Enum
