''' <summary>
''' Names a system management value: Unknown 0, physical processors 1, logical cores 2, physical
''' cores 3, then explicit members 4 and 5. Its aliases map onto those three counts only, so
''' NoOfCores equals 3.
''' </summary>
Public Enum genmSystemManagementInfo
   Unknown
   NumberOfPhysicalProcessors
   NumberOfLogicalCores
   NumberOfPhysicalCores
   genmSystemManagementInfo_OS_Major_Version = 4
   genmSystemManagementInfo_SerialNumber = 5
   ' Aliases of the members above.
   cNUM_LOGICIAL_PROCESSORS = NumberOfLogicalCores
   cNUM_CORES = NumberOfPhysicalCores
   NoOfCores = NumberOfPhysicalCores
   cNUM_PROCESSORS = NumberOfPhysicalProcessors
   noOfProcessors = NumberOfPhysicalProcessors
   NumberOfProcessors = NumberOfPhysicalProcessors
End Enum
