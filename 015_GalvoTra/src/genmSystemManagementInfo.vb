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
   cNUM_CORES = 4
   cNUM_LOGICIAL_PROCESSORS = 5
   cNUM_PROCESSORS = 6
   genmSystemManagementInfo_OS_Major_Version = 7
   genmSystemManagementInfo_SerialNumber = 8
   NoOfCores = 9
   noOfProcessors = 10
   NumberOfProcessors = 11
End Enum
