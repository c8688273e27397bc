''' <summary>
''' Numbers data types from Unknown 0 to Numeric 11, and every name after that is an alias sharing a
''' base member's value; for example, DateVar, tbCDBDate and gintDATATYPE_DATE all equal Dat (4), so
''' converting 4 back to text yields only one of those names. Int (7) and Lng (2) stay distinct:
''' geVariableShort maps to Int, while geVariableInteger and tbCDBLong map to Lng.
''' </summary>
Public Enum genmVariableDataType
    Unknown = 0
    Str = 1
    Lng = 2
    Dbl = 3
    Dat = 4
    Bln = 5
    Image = 6
    Int = 7
    Sng = 8
    Byt = 9
    genmDataTypeDynamic = 10
    Numeric = 11
    ' Aliases of the members above.
    [Boolean] = Bln
    geVariableBoolean = Bln
    gintDATATYPE_YESNO = Bln
    tbCDBBoolean = Bln
    geVariableByte = Byt
    DateVar = Dat
    geVariableDate = Dat
    gintDATATYPE_DATE = Dat
    intDATATYPE_DATEVAR = Dat
    tbCDBDate = Dat
    [Double] = Dbl
    geVariableDouble = Dbl
    gintDATATYPE_DECIMAL = Dbl
    tbCDBDouble = Dbl
    geVariableInteger = Lng
    geVariableShort = Int
    tbCDBLong = Lng
    gintDATATYPE_NUMBER = Numeric
    intDATATYPE_NUMERICVAR = Numeric
    geVariableSingle = Sng
    geVariableString = Str
    gintDATATYPE_STRING = Str
    tbCDBString = Str
    Text = Str
    geVariableUndefined = Unknown
End Enum
