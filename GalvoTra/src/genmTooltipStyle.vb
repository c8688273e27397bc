''' <summary>
''' Names a tooltip style: Standard 0 or Balloon 1.
''' </summary>
Public Enum genmTooltipStyle
   Standard
   Balloon
End Enum
