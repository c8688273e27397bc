Public Enum genmSystemManagementInfo
   Unknown
   ''' <summary>
   ''' Values 1 to 3 differ from the same names in genmSpecialItems (2012 to 2014), so convert by
   ''' name.
   ''' </summary>
   NumberOfPhysicalProcessors
   NumberOfLogicalCores
   NumberOfPhysicalCores
   ' Meanings the parts name that the members above did not hold.
   genmSystemManagementInfo_OS_Major_Version = 4
   genmSystemManagementInfo_SerialNumber = 5
   ' Other names the parts use for the members above; each reads back as that member.
   cNUM_LOGICIAL_PROCESSORS = NumberOfLogicalCores
   cNUM_CORES = NumberOfPhysicalCores
   NoOfCores = NumberOfPhysicalCores
   cNUM_PROCESSORS = NumberOfPhysicalProcessors
   noOfProcessors = NumberOfPhysicalProcessors
   NumberOfProcessors = NumberOfPhysicalProcessors
End Enum
