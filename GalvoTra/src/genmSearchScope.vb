Public Enum genmSearchScope
   ''' <summary>
   ''' AllCols is 0 and so the default when the field is unset.
   ''' </summary>
   AllCols
   SpecificCol
   ' Aliases of the members above.
   CurrentColumn = SpecificCol
End Enum
