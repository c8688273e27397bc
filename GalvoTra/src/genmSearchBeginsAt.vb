Public Enum genmSearchBeginsAt
   ''' <summary>
   ''' FirstItem is 0 and so the default when the field is unset.
   ''' </summary>
   FirstItem
   SelectedItem
   ' Other names the parts use for the members above; each reads back as that member.
   First = FirstItem
   genmSearchBeginsAtTop = FirstItem
   Current = SelectedItem
End Enum
