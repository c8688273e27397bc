''' <summary>
''' Unknown is zero, the value a new variable of this type holds.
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
    ' Meanings the parts name that the members above did not hold.
    DateVar = 10
    genmDataTypeDynamic = 11
    geVariableBoolean = 12
    geVariableByte = 13
    geVariableDate = 14
    geVariableDouble = 15
    geVariableInteger = 16
    geVariableShort = 17
    geVariableSingle = 18
    geVariableString = 19
    geVariableUndefined = 20
    gintDATATYPE_DATE = 21
    gintDATATYPE_DECIMAL = 22
    gintDATATYPE_NUMBER = 23
    gintDATATYPE_STRING = 24
    gintDATATYPE_YESNO = 25
    intDATATYPE_DATEVAR = 26
    intDATATYPE_NUMERICVAR = 27
    Numeric = 28
    tbCDBBoolean = 29
    tbCDBDate = 30
    tbCDBDouble = 31
    tbCDBLong = 32
    tbCDBString = 33
    Text = 34
    ' Other names the parts use for the members above; each reads back as that member.
    [Boolean] = geVariableBoolean
    [Double] = geVariableDouble
End Enum
