// Stand-in for the DAO COM library: its enumerations, with the values the library defines.
namespace DAO
{
    /// <summary>
    /// DAO defines more enumerations than this stub does, such as DatabaseTypeEnum for the version
    /// and encryption options of CreateDatabase and CompactDatabase.
    /// </summary>
    public enum DataTypeEnum
    {
        dbBoolean = 1, dbByte = 2, dbInteger = 3, dbLong = 4, dbCurrency = 5, dbSingle = 6,
        dbDouble = 7, dbDate = 8, dbBinary = 9, dbText = 10, dbLongBinary = 11, dbMemo = 12,
        dbGUID = 15, dbBigInt = 16, dbVarBinary = 17, dbChar = 18, dbNumeric = 19, dbDecimal = 20,
        dbFloat = 21, dbTime = 22, dbTimeStamp = 23
    }

    public enum RecordsetTypeEnum
    {
        dbOpenTable = 1, dbOpenDynaset = 2, dbOpenSnapshot = 4, dbOpenForwardOnly = 8, dbOpenDynamic = 16
    }

    public enum RecordsetOptionEnum
    {
        dbDenyWrite = 1, dbDenyRead = 2, dbReadOnly = 4, dbAppendOnly = 8, dbInconsistent = 16,
        dbConsistent = 32, dbSQLPassThrough = 64, dbFailOnError = 128, dbForwardOnly = 256,
        dbSeeChanges = 512, dbRunAsync = 1024, dbExecDirect = 2048
    }

    public enum EditModeEnum { dbEditNone = 0, dbEditInProgress = 1, dbEditAdd = 2 }

    public enum LockTypeEnum { dbOptimisticValue = 1, dbPessimistic = 2, dbOptimistic = 3, dbOptimisticBatch = 5 }

    public enum UpdateTypeEnum { dbUpdateRegular = 1, dbUpdateCurrentRecord = 2, dbUpdateBatch = 4 }

    public enum WorkspaceTypeEnum { dbUseODBC = 1, dbUseJet = 2 }

    public enum DriverPromptEnum { dbDriverComplete = 0, dbDriverNoPrompt = 1, dbDriverPrompt = 2, dbDriverCompleteRequired = 3 }

    public enum TableDefAttributeEnum
    {
        dbHiddenObject = 1, dbAttachExclusive = 65536, dbAttachSavePWD = 131072,
        dbAttachedODBC = 536870912, dbAttachedTable = 1073741824, dbSystemObject = -2147483646
    }

    public enum FieldAttributeEnum
    {
        dbFixedField = 1, dbDescending = 1, dbVariableField = 2, dbAutoIncrField = 16,
        dbUpdatableField = 32, dbSystemField = 8192, dbHyperlinkField = 32768
    }
}
