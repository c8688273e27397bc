Public Enum genmSelectItemBehavior
   'Do not change the values of the Enum members since they are saved in the script file.
   enmSelect
   enmDeselect
   enmToggleSelection
   ''' <summary>
   ''' Values are implicit, enmSelect 0 through enmGoToItem 3, so new members go after this one.
   ''' </summary>
   enmGoToItem
   ' Aliases of the members above.
   genmSelectItemBehaviorDeselect = enmDeselect
   genmSelectItemBehaviorGoTo = enmGoToItem
   genmSelectItemBehaviorSelect = enmSelect
   genmSelectItemBehaviorToggleSelection = enmToggleSelection
End Enum
