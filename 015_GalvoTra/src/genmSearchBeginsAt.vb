Public Enum genmSearchBeginsAt
   ''' <summary>
   ''' FirstItem is 0 and so the default when the field is unset.
   ''' </summary>
   FirstItem
   SelectedItem
   ' Meanings the parts name that the members above did not hold.
   Current = 2
   First = 3
   genmSearchBeginsAtTop = 4
End Enum
