Public Enum genmSearchScope
   ''' <summary>
   ''' AllCols is 0 and so the default when the field is unset.
   ''' </summary>
   AllCols
   SpecificCol
   ' Other names the parts use for the members above; each reads back as that member.
   CurrentColumn = SpecificCol
End Enum
