''' <summary>
''' Values of the data source type setting, as the parts name them.
''' </summary>
Public Enum genmDataSourceType
    eNone = 0
    Access = 1
    dsrcActiveDirectory = 2
    eDB2 = 3
    eDbase5 = 4
    eDbaseIII = 5
    eExcel3 = 6
    eExcel4 = 7
    eExcel5 = 8
    eExcel8 = 9
    eFoxPro30 = 10
    enmDataSourceTypeDBase4 = 11
    enmDataSourceTypeDelimited = 12
    enmDataSourceTypeMDB = 13
    enmDataSourceTypeODBCExcel = 14
    enmDataSourceTypeODBCOracle = 15
    enmDataSourceTypeODBCParadox = 16
    enmDataSourceTypeODBCSQL = 17
    enmDataSourceTypeODBCWord = 18
    enmDataSourceTypeTXT = 19
    enmDataSourceTypeXLS = 20
    eParadox3 = 21
    eParadox4 = 22
    eParadox5 = 23
    eTextDelim = 24
    eTextFixed = 25
    eWK1 = 26
    eWK3 = 27
    eWK4 = 28
    genmDataSourceDbase = 29
    genmDataSourceTypeTable = 30
    gintACCESS_2000 = 31
    gintACCESS_97 = 32
    gintDBASE_IV = 33
    gintDBASE_V = 34
    gintEXCEL_2000 = 35
    gintEXCEL_2003 = 36
    gintEXCEL_2007 = 37
    gintEXCEL_97 = 38
    gintEXPORT_FILE = 39
    gintFOXPRO = 40
    ' Other names the parts use for the members above; each reads back as that member.
    enmDataSourceTypeDBase5 = eDbase5
    gintDBASE_III = eDbaseIII
    eDbaseIV = gintDBASE_IV
End Enum
