Public Enum genmStackType
   ''' <summary>
   ''' LiveStack is 0 and so the default when the field is unset.
   ''' </summary>
   LiveStack
   TestStack
End Enum
