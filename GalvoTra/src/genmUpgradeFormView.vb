''' <summary>
''' Names the upgrade form's view, from Checking 0 through ServerUnreachable 3.
''' </summary>
Public Enum genmUpgradeFormView
   Checking
   NoUpdates
   FoundUpdate
   ServerUnreachable
End Enum
