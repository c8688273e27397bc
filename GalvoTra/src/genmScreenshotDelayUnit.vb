''' <summary>
''' Names the unit of a screenshot delay: Unknown 0, Seconds 1, Milliseconds 2.
''' </summary>
Public Enum genmScreenshotDelayUnit
   Unknown
   Seconds
   Milliseconds
End Enum
