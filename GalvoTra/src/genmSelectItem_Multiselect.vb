Public Enum genmSelectItem_Multiselect
   'Do not change the values of the Enum members since they are saved in the script file.
   No
   ''' <summary>
   ''' No is 0 and Yes is 1; both are implicit, so their order fixes them.
   ''' </summary>
   Yes
End Enum
