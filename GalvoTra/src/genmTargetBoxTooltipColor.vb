Public Enum genmTargetBoxTooltipColor
   'Do not change the values of the Enum members since they are saved in the script file.
   Blue
   Red
   Orange
   Green
   ''' <summary>
   ''' Implicit values run from Blue at 0 to Black at 4; new colours go after Black.
   ''' </summary>
   Black
End Enum
