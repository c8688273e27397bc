Imports System.IO
Imports GalvoTra
Imports JalriRel
Imports Xunit

''' <summary>Variables, lookup lists, the database engine and the script engine.</summary>
Public Class DataTests
    Implements IDisposable

    Private ReadOnly mstrFolder As String = Path.Combine(Path.GetTempPath(), "JalriRelData_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(mstrFolder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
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
        Assert.True(objVariables.VariableExists("total"))
        Assert.False(objVariables.VariableExists("Missing"))

        Assert.True(objVariables.SetVariableValue("Total", 42))
        Dim blnFound As Boolean
        Assert.Equal(42, CInt(objVariables.RetrieveVariableValue("Total", blnFound)))
        Assert.True(blnFound)
        objVariables.RetrieveVariableValue("Missing", blnFound)
        Assert.False(blnFound)
    End Sub

    Private Function MakeList() As CLookupList
        Dim objList As New CLookupList
        For Each strCol In {"Code", "City"}
            Dim objCol As New CLookupListCol
            objCol.ColumnName = strCol
            objCol.ColumnOrder = objList.Columns.Count + 1
            objCol.ExceptionValue = "n/a"
            objList.Columns.AddLookupListColByObject(objCol)
        Next
        objList.InitializeRecordset(2, 3)
        Dim strRows = {{"PAR", "Paris"}, {"AMS", "Amsterdam"}, {"BER", "Berlin"}}
        For intRow = 1 To 3
            objList.StoreValue(intRow, 1, strRows(intRow - 1, 0))
            objList.StoreValue(intRow, 2, strRows(intRow - 1, 1))
        Next
        Return objList
    End Function

    <Fact>
    Public Sub LookupList_SortedAndLookedUp()
        Dim objList As CLookupList = MakeList()
        Dim strValue As String = ""

        Assert.True(objList.SortRecordSet("City", genmSortListSortMode.Ascending, genmSortListComparisonType.Text, False))
        Assert.True(objList.GetLookupValueRowColumn(1, 2, strValue))
        Assert.Equal("Amsterdam", strValue)
        objList.GetLookupValueRowColumn(3, 2, strValue)
        Assert.Equal("Paris", strValue)

        Assert.True(objList.SortRecordSet("Code", genmSortListSortMode.Descending, genmSortListComparisonType.Text, False))
        objList.GetLookupValueRowColumn(1, 1, strValue)
        Assert.Equal("PAR", strValue)

        Assert.True(objList.GetLookupValue("BER", "Code", "City", strValue))
        Assert.Equal("Berlin", strValue)
        ' No match hands back the column's exception value.
        Assert.True(objList.GetLookupValue("ROM", "Code", "City", strValue))
        Assert.Equal("n/a", strValue)
    End Sub

    Private Function MakeDataSource() As String
        Dim strPath As String = Path.Combine(mstrFolder, "people.mdb")
        Dim objHelper As New CGeneric_AccessDatabase
        Dim objDb As DAO.Database = objHelper.OpenAccessDatabase(strPath, True)
        Dim objTable As DAO.TableDef = objHelper.CreateTable(objDb, "People", "ID")
        objHelper.CreateField(objTable, "Name", DAO.DataTypeEnum.dbText, 50)
        objHelper.CreateField(objTable, "Age", DAO.DataTypeEnum.dbLong)
        Dim objRs As DAO.Recordset = objDb.OpenRecordset("People", DAO.RecordsetTypeEnum.dbOpenTable)
        For Each objRow In {Tuple.Create("Ann", 31), Tuple.Create("Ben", 42), Tuple.Create("Cid", 53)}
            objRs.AddNew()
            objRs.Fields("Name").Value = objRow.Item1
            objRs.Fields("Age").Value = objRow.Item2
            objRs.Update()
        Next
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
        objEngine.GetDatabase(MakeDataSource() & "!People", genmDataSourceType.gintACCESS_2000)
        Assert.True(objEngine.IsOpen)
        Assert.Equal(3, objEngine.RecordCount)

        objEngine.MoveFirst()
        Assert.Equal("Ann", CStr(objEngine.FieldVal("Name")))
        objEngine.MoveNext()
        Assert.Equal(42, CInt(objEngine.FieldVal("Age")))

        Assert.Equal(0, objEngine.MarkedRecords())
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
    Public Sub ScriptControl_EvaluatesFormula_AndReportsABadOne()
        Dim objEngine As New CEngine_ScriptControl
        Dim objResult As Object = Nothing
        Assert.True(objEngine.Evaluate("2 * (3 + 4) - 1", objResult))
        Assert.Equal(13, CInt(objResult))

        objEngine.RespondToVBScriptErrors = False
        objResult = Nothing
        Assert.False(objEngine.Evaluate("2 * (3 +", objResult))
    End Sub

End Class
