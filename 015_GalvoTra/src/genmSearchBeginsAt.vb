Public Enum genmSearchBeginsAt
   ''' <summary>
   ''' FirstItem is 0 and so the default when the field is unset.
   ''' </summary>
   FirstItem
   SelectedItem
End Enum
