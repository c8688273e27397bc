Public Enum genmSystemManagementInfo
   Unknown
   ''' <summary>
   ''' Values 1 to 3 differ from the same names in genmSpecialItems (2012 to 2014), so convert by
   ''' name.
   ''' </summary>
   NumberOfPhysicalProcessors
   NumberOfLogicalCores
   NumberOfPhysicalCores
End Enum
