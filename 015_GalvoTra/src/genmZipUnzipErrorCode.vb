''' <summary>
''' Success is zero, so an unset result reads as Success. UnknownError is -1.
''' </summary>
Public Enum genmZipUnzipErrorCode
    UnknownError = -1
    Success = 0
    DirectoryNotFound = 1
    FileNotFound = 2
    ImproperZipName = 3
    FailedCreatingDirectory = 4
    DuplicatesFail = 5
    UnsupportedCompression = 6
    CorruptedData = 7
    ' Meanings the parts name that the members above did not hold.
    DirNotFound = 8
    genmCreateDirectoryError = 9
    genmErrorCZipArchive = 10
    genmFileDoesNotExistError = 11
    genmFileFormatError = 12
    genmIncorrectFileFormat = 13
    genmNotSupportedError = 14
    genmReportDuplicateFileError = 15
    NOERROR = 16
    ' Other names the parts use for the members above; each reads back as that member.
    genmSuccess = Success
    genmUnknownError = UnknownError
End Enum
