''' <summary>
''' Success is 0, UnknownError is -1 and the specific failures are 1 through 7, so a nonzero check
''' catches every failure. The aliases share these values: three names equal CorruptedData (7), and
''' NOERROR and genmSuccess both equal Success.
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
    ' Aliases of the members above.
    genmErrorCZipArchive = CorruptedData
    genmFileFormatError = CorruptedData
    genmIncorrectFileFormat = CorruptedData
    DirNotFound = DirectoryNotFound
    genmReportDuplicateFileError = DuplicatesFail
    genmCreateDirectoryError = FailedCreatingDirectory
    genmFileDoesNotExistError = FileNotFound
    genmSuccess = Success
    NOERROR = Success
    genmUnknownError = UnknownError
    genmNotSupportedError = UnsupportedCompression
End Enum
