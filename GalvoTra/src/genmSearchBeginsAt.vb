Public Enum genmSearchBeginsAt
   ''' <summary>
   ''' FirstItem is 0 and so the default when the field is unset.
   ''' </summary>
   FirstItem
   SelectedItem
   ' Aliases of the members above.
   First = FirstItem
   genmSearchBeginsAtTop = FirstItem
   Current = SelectedItem
End Enum
