' Checks CVariables, CLookupList and CLookupLists, the Access-backed CEngine_Database and
' CEngine_ScriptControl through their public calls. xUnit makes a new instance for every test, so
' each test gets its own temp folder, made in the constructor and removed in Dispose. MakeList
' builds a two-column, three-row list that the lookup tests sort and query. MakeDataSource writes
' a People table into the folder and returns the path, and each caller appends "!People" before
' handing it to GetDatabase. The database tests set demo-mode session settings before opening and
' close the engine at the end.
Imports System.IO
Imports GalvoTra
Imports JalriRel
Imports Xunit

''' <summary>Variables, lookup lists, the database engine and the script engine.</summary>
Public Class DataTests
    Implements IDisposable

    ''' <summary>
    ''' A GUID in "N" form (32 hex digits, no dashes) keeps each instance's folder apart from every
    ''' other.
    ''' </summary>
    Private ReadOnly mstrFolder As String = Path.Combine(Path.GetTempPath(), "JalriRelData_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        ' The folder must exist before MakeDataSource or the Access test writes its .mdb file into
        ' it.
        Directory.CreateDirectory(mstrFolder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A cleanup failure, such as a file still held open, is swallowed so it cannot fail a test
        ' that already passed.
        Try
            Directory.Delete(mstrFolder, True)
        Catch
        End Try
    End Sub

    <Fact>
    Public Sub Variables_AddedSetAndLookedUp()
        Dim objVariables As New CVariables
        Assert.True(objVariables.AddVariableByName("Total", genmVariableDataType.Lng, 5))
        Assert.True(objVariables.AddVariableByName("Name", genmVariableDataType.Str, "Ann"))
        ' Looked up as "total", the name is expected to match regardless of case.
        Assert.True(objVariables.VariableExists("total"))
        Assert.False(objVariables.VariableExists("Missing"))

        Assert.True(objVariables.SetVariableValue("Total", 42))
        Dim blnFound As Boolean
        ' RetrieveVariableValue returns an Object, hence CInt, and reports through its ByRef flag
        ' whether the name was known.
        Assert.Equal(42, CInt(objVariables.RetrieveVariableValue("Total", blnFound)))
        Assert.True(blnFound)
        ' Only the flag is checked here, not the value returned for an unknown name.
        objVariables.RetrieveVariableValue("Missing", blnFound)
        Assert.False(blnFound)
    End Sub

    Private Function MakeList() As CLookupList
        Dim objList As New CLookupList
        For Each strCol In {"Code", "City"}
            Dim objCol As New CLookupListCol
            objCol.ColumnName = strCol
            ' Read before the column is added, so Code gets order 1 and City order 2.
            objCol.ColumnOrder = objList.Columns.Count + 1
            ' This is what GetLookupValue hands back when a key has no match.
            objCol.ExceptionValue = "n/a"
            objList.Columns.AddLookupListColByObject(objCol)
        Next
        objList.InitializeRecordset(2, 3)
        Dim strRows = {{"PAR", "Paris"}, {"AMS", "Amsterdam"}, {"BER", "Berlin"}}
        For intRow = 1 To 3
            ' Rows and columns of the list count from 1, while strRows is zero-based, hence intRow
            ' - 1.
            objList.StoreValue(intRow, 1, strRows(intRow - 1, 0))
            objList.StoreValue(intRow, 2, strRows(intRow - 1, 1))
        Next
        Return objList
    End Function

    <Fact>
    Public Sub LookupList_SortedAndLookedUp()
        Dim objList As CLookupList = MakeList()
        Dim strValue As String = ""

        ' Ascending text order on City gives Amsterdam, Berlin, Paris, so row 1 is Amsterdam and
        ' row 3 Paris.
        Assert.True(objList.SortRecordSet("City", genmSortListSortMode.Ascending, genmSortListComparisonType.Text, False))
        Assert.True(objList.GetLookupValueRowColumn(1, 2, strValue))
        Assert.Equal("Amsterdam", strValue)
        objList.GetLookupValueRowColumn(3, 2, strValue)
        Assert.Equal("Paris", strValue)

        ' Descending on Code gives PAR, BER, AMS, so PAR is back in row 1.
        Assert.True(objList.SortRecordSet("Code", genmSortListSortMode.Descending, genmSortListComparisonType.Text, False))
        objList.GetLookupValueRowColumn(1, 1, strValue)
        Assert.Equal("PAR", strValue)

        ' The arguments are the key, the column searched for it and the column whose value comes
        ' back.
        Assert.True(objList.GetLookupValue("BER", "Code", "City", strValue))
        Assert.Equal("Berlin", strValue)
        ' No match hands back the column's exception value.
        Assert.True(objList.GetLookupValue("ROM", "Code", "City", strValue))
        Assert.Equal("n/a", strValue)
    End Sub

    <Fact>
    Public Sub LookupList_WithAnEmptyCell_IsLookedUpAndCopied()
        ' The first row's code was never filled.
        Dim objList As CLookupList = MakeList()
        ' The test expects this to drop the rows MakeList stored while the Code and City columns
        ' remain, so row 1's Code cell is left empty.
        objList.InitializeRecordset(2, 3)
        objList.StoreValue(1, 2, "Oslo")
        objList.StoreValue(2, 1, "AMS")
        objList.StoreValue(2, 2, "Amsterdam")
        objList.StoreValue(3, 1, "BER")
        objList.StoreValue(3, 2, "Berlin")
        Dim strValue As String = ""

        ' The search on Code passes the empty cell in row 1 and still finds BER in row 3.
        Assert.True(objList.GetLookupValue("BER", "Code", "City", strValue))
        Assert.Equal("Berlin", strValue)

        Dim objCopy As New CLookupList
        ' The copy has to carry the empty cell as well; row 3 still reading Berlin shows the rows
        ' kept their places.
        Assert.True(objCopy.CopyFromLookupList(objList))
        objCopy.GetLookupValueRowColumn(3, 2, strValue)
        Assert.Equal("Berlin", strValue)
    End Sub

    <Fact>
    Public Sub LookupLists_RenamedList_KeepsItsEntries()
        Dim objLists As New CLookupLists
        objLists.Dirty = New CDirty
        Dim objList As CLookupList = MakeList()
        objList.Name = "Cities"
        Assert.True(objLists.AddLookupListByObject(objList))

        ' The arguments are the current name, the new name and the new description; RowCount 3
        ' below shows MakeList's rows survived.
        objLists.UpdateLookupList("Cities", "Towns", "Where we go")
        Assert.False(objLists.LookupListExists("Cities"))
        Assert.Equal(3, objLists.LookupList("Towns").RowCount)
        Assert.Equal("Where we go", objLists.LookupList("Towns").Description)
    End Sub

    Private Function MakeDataSource() As String
        ' The file does not exist yet, so this call has to create it.
        Dim strPath As String = Path.Combine(mstrFolder, "people.mdb")
        Dim objHelper As New CGeneric_AccessDatabase
        Dim objDb As DAO.Database = objHelper.OpenAccessDatabase(strPath, True)
        Dim objTable As DAO.TableDef = objHelper.CreateTable(objDb, "People", "ID")
        objHelper.CreateField(objTable, "Name", DAO.DataTypeEnum.dbText, 50)
        objHelper.CreateField(objTable, "Age", DAO.DataTypeEnum.dbLong)
        objHelper.CreateField(objTable, "Remark", DAO.DataTypeEnum.dbMemo)
        objHelper.CreateField(objTable, "Stamp", DAO.DataTypeEnum.dbTimeStamp)
        Dim objRs As DAO.Recordset = objDb.OpenRecordset("People", DAO.RecordsetTypeEnum.dbOpenTable)
        ' Only Name and Age are filled, so Remark and Stamp start empty; rows go in as Ann 31, Ben
        ' 42, Cid 53.
        For Each objRow In {Tuple.Create("Ann", 31), Tuple.Create("Ben", 42), Tuple.Create("Cid", 53)}
            objRs.AddNew()
            objRs.Fields("Name").Value = objRow.Item1
            objRs.Fields("Age").Value = objRow.Item2
            objRs.Update()
        Next
        ' Both are closed so the engine can open the file on its own.
        objRs.Close()
        objDb.Close()
        ' The engine takes the path as the program gives it, with Windows separators (MONO_IOMAP).
        Return strPath.Replace("/", "\")
    End Function

    <Fact>
    Public Sub DatabaseEngine_OpensTable_MovesMarksAndReadsFields()
        Dim objEngine As New CEngine_Database
        ' The session as an unlicensed run has it (demo mode).
        objEngine.SessionSettings = New CSessionSettings With {.DemoMode = True}
        ' GetDatabase takes the file path and the table name joined by "!".
        objEngine.GetDatabase(MakeDataSource() & "!People", genmDataSourceType.gintACCESS_2000)
        Assert.True(objEngine.IsOpen)
        Assert.Equal(3, objEngine.RecordCount)

        objEngine.MoveFirst()
        Assert.Equal("Ann", CStr(objEngine.FieldVal("Name")))
        objEngine.MoveNext()
        Assert.Equal(42, CInt(objEngine.FieldVal("Age")))

        Assert.Equal(0, objEngine.MarkedRecords())
        ' With an argument one record becomes marked, with none all three are, and UnmarkRecords
        ' clears them.
        objEngine.MarkRecords(2)
        Assert.Equal(1, objEngine.MarkedRecords())
        objEngine.MarkRecords()
        Assert.Equal(3, objEngine.MarkedRecords())
        objEngine.UnmarkRecords()
        Assert.Equal(0, objEngine.MarkedRecords())

        objEngine.CloseDatabase()
        Assert.False(objEngine.IsOpen)
    End Sub

    <Fact>
    Public Sub DatabaseEngine_FindsTheFields_WhenTheFilterMatchesNoRecord()
        Dim objEngine As New CEngine_Database
        objEngine.SessionSettings = New CSessionSettings With {.DemoMode = True}
        objEngine.GetDatabase(MakeDataSource() & "!People", genmDataSourceType.gintACCESS_2000)
        ' Filter takes a whole SQL statement; the ages are 31, 42 and 53, so no record passes, yet
        ' FieldExists still answers from the fields.
        objEngine.Filter = "SELECT * FROM People WHERE Age > 100"
        Assert.Equal(0, objEngine.FilteredRecordCount)
        Assert.True(objEngine.FieldExists("Name"))
        Assert.False(objEngine.FieldExists("Missing"))
        objEngine.CloseDatabase()
    End Sub

    <Fact>
    Public Sub DatabaseEngine_SetFieldVal_WritesAMemoAndATimestampWithItsTime()
        Dim objEngine As New CEngine_Database
        objEngine.SessionSettings = New CSessionSettings With {.DemoMode = True}
        objEngine.GetDatabase(MakeDataSource() & "!People", genmDataSourceType.gintACCESS_2000)
        objEngine.MoveFirst()
        ' The write goes to the current record, Ann, in the memo field.
        Assert.True(objEngine.SetFieldVal("Remark", "new remark"))
        Assert.Equal("new remark", CStr(objEngine.FieldVal("Remark")))

        ' A timestamp keeps its time of day.
        Dim datWhen As New Date(2024, 3, 20, 14, 35, 0)
        Assert.True(objEngine.SetFieldVal("Stamp", datWhen))
        ' Equality to the minute shows the value was not cut down to its date.
        Assert.Equal(datWhen, CDate(objEngine.FieldVal("Stamp")))
        objEngine.CloseDatabase()
    End Sub

    <Fact>
    Public Sub AccessDatabase_UpdatesADoubleField_UnderACommaCulture()
        Dim strPath As String = Path.Combine(mstrFolder, "prices.mdb")
        Dim objHelper As New CGeneric_AccessDatabase
        Dim objDb As DAO.Database = objHelper.OpenAccessDatabase(strPath, True)
        objHelper.CreateField(objHelper.CreateTable(objDb, "Prices", "ID"), "Price", DAO.DataTypeEnum.dbDouble)
        Dim objRs As DAO.Recordset = objDb.OpenRecordset("Prices", DAO.RecordsetTypeEnum.dbOpenTable)
        objRs.AddNew()
        objRs.Fields("Price").Value = 1.0
        objRs.Update()
        ' The table has one row, so the first ID the query gives is its key.
        Dim intID As Integer = CInt(objDb.OpenRecordset("SELECT ID FROM Prices").Fields("ID").Value)
        objRs.Close()

        Dim objCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Dim objPrice As Object = 2.5
        Try
            ' de-DE writes 2.5 as "2,5"; UpdateFieldValue is expected to return 0 and still store
            ' 2.5 under this culture.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            Assert.Equal(0, objHelper.UpdateFieldValue("Prices", "ID", intID, "Price", objPrice, objDb))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = objCulture
        End Try
        Assert.Equal(2.5, CDbl(objDb.OpenRecordset("SELECT Price FROM Prices").Fields("Price").Value))
        objDb.Close()
    End Sub

    <Fact>
    Public Sub ScriptControl_EvaluatesFormula_AndReportsABadOne()
        Dim objEngine As New CEngine_ScriptControl
        Dim objResult As Object = Nothing
        ' The result comes back through the ByRef argument: 2 * 7 - 1 = 13.
        Assert.True(objEngine.Evaluate("2 * (3 + 4) - 1", objResult))
        Assert.Equal(13, CInt(objResult))

        ' With VBScript error responses off, the incomplete formula is expected to make Evaluate
        ' return False.
        objEngine.RespondToVBScriptErrors = False
        objResult = Nothing
        Assert.False(objEngine.Evaluate("2 * (3 +", objResult))
    End Sub

End Class
