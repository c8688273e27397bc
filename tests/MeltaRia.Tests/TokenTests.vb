' Checks how CEngine_Tokens translates bracketed tokens: [%name] for variables, [*name] for
' special items, [?...] for formulas, [!field] for the current database record, and the repeated
' [@...] and [^...] key tokens. The constructor wires the engine of each test instance to run
' settings, core, session, user, lookup lists, a script engine and a database engine, with
' variable Total set to 42. A failed translation is recorded in RunSettings.Error_Action, which
' one test reads. Dispose closes the database engine and deletes the temp folder.
Imports System.IO
Imports GalvoTra
Imports JalriRel
Imports MeltaRia
Imports Xunit

''' <summary>Tokens in action data translated by the token engine, joined to its services as the host joins them.</summary>
Public Class TokenTests
    Implements IDisposable

    Private ReadOnly mstrFolder As String = Path.Combine(Path.GetTempPath(), "MeltaRiaTests_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly mobjTokens As New CEngine_Tokens
    Private ReadOnly mobjRunSettings As New CRunSettings
    ''' <summary>
    ''' Kept as a field so one test can open a table through it and Dispose can close it.
    ''' </summary>
    Private ReadOnly mobjDatabase As New CEngine_Database

    Public Sub New()
        Directory.CreateDirectory(mstrFolder)
        ' The core is made on the run settings first, and the same instance is handed to the token
        ' engine below.
        mobjRunSettings.Core = New CCore
        Dim objVariables As New CVariables
        objVariables.AddVariableByName("Total", genmVariableDataType.Lng, 42)
        With mobjTokens
            .RunSettings = mobjRunSettings
            .Core = mobjRunSettings.Core
            .SessionSettings = New CSessionSettings
            .CurrentUser = New CUser
            .Variables = objVariables
            .LookupLists = New CLookupLists
            .Engine_ScriptControl = New CEngine_ScriptControl
            .Engine_Database = mobjDatabase
        End With
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs for every test, including those that never opened a database.
        mobjDatabase.CloseDatabase()
        Directory.Delete(mstrFolder, True)
    End Sub

    <Fact>
    Public Sub VariableAndDateTokensAreTranslated()
        ' [%Total] becomes the stored 42 while the text around it stays.
        Assert.Equal("Total is 42.", mobjTokens.TranslateEntireString("Total is [%Total]."))
        ' [*Date] is expected to equal today's date as CStr formats it in the current culture.
        Assert.Equal(CStr(Today), mobjTokens.TranslateEntireString("[*Date]"))
    End Sub

    <Fact>
    Public Sub FormulaIsEvaluated()
        Dim strResult As String = ""
        ' The variable inside the formula is replaced first, so ADD(2, 42) gives 44.
        Assert.True(mobjTokens.EvaluateFormula("[?ADD(2, [%Total])]", strResult))
        Assert.Equal("44", strResult)
    End Sub

    <Fact>
    Public Sub DatabaseFieldOfTheCurrentRecordIsTranslated()
        Dim strPath As String = Path.Combine(mstrFolder, "people.mdb")
        Dim objHelper As New CGeneric_AccessDatabase
        Dim objDb As DAO.Database = objHelper.OpenAccessDatabase(strPath, True)
        objHelper.CreateField(objHelper.CreateTable(objDb, "People", "ID"), "City", DAO.DataTypeEnum.dbText, 50)
        Dim objRs As DAO.Recordset = objDb.OpenRecordset("People", DAO.RecordsetTypeEnum.dbOpenTable)
        For Each strCity In {"Paris", "Berlin"}
            objRs.AddNew()
            objRs.Fields("City").Value = strCity
            objRs.Update()
        Next
        objRs.Close()
        objDb.Close()
        mobjDatabase.SessionSettings = New CSessionSettings With {.DemoMode = True}
        ' The engine takes the path with backslashes and "!" before the table name.
        mobjDatabase.GetDatabase(strPath.Replace("/", "\") & "!People", genmDataSourceType.gintACCESS_2000)
        mobjDatabase.MoveFirst()
        ' MoveFirst then MoveNext makes Berlin, the second row, current for [!City].
        mobjDatabase.MoveNext()

        Assert.Equal("to Berlin", mobjTokens.TranslateEntireString("to [!City]"))
    End Sub

    <Fact>
    Public Sub UnknownTokensAreLeftOrReported()
        ' Text in brackets that starts no token stays as it is.
        Assert.Equal("a [Note] b", mobjTokens.TranslateEntireString("a [Note] b"))
        ' GetTokenValue also hands an unknown token back unchanged.
        Assert.Equal("[$x]", mobjTokens.GetTokenValue("[$x]"))
        ' An unknown special item gives an empty value; a missing variable fails the translation.
        Assert.Equal("<>", mobjTokens.TranslateEntireString("<[*NoSuchItem]>"))
        Assert.False(mobjRunSettings.Error_Action.ErrorOccurred)
        ' The whole result is empty, not just the token, and the error flag is set afterwards.
        Assert.Equal("", mobjTokens.TranslateEntireString("x [%Missing] y"))
        Assert.True(mobjRunSettings.Error_Action.ErrorOccurred)
    End Sub

    <Theory>
    <InlineData("[*IS_RUNNING]")>
    <InlineData("[*IS_IGNORE_BREAKPOINTS]")>
    Public Sub RunStateTokensGiveFalseWithoutAScriptProject(strToken As String)
        ' No script project is set on the engine, so both run-state tokens read False.
        Assert.Equal("False", mobjTokens.TranslateEntireString(strToken))
    End Sub

    <Fact>
    Public Sub MedianOfNoNumbersFails()
        Dim strResult As String = ""
        ' a and b are not numbers, so Median has nothing to work on and the result stays empty.
        Assert.False(mobjTokens.EvaluateFormula("[?Median(a, b)]", strResult))
        Assert.Equal("", strResult)
    End Sub

    <Fact>
    Public Sub KeyTokenWithABadRepeatCountIsKeptOnce()
        ' (3) repeats the key three times; a count that is not a number leaves the token as
        ' written, once.
        Assert.Equal("[@E][@E][@E][@F(x)]", mobjTokens.ExpandRepeatedEmulatorKeyTokens("[@E(3)][@F(x)]"))
        Assert.Equal("[^E][^E][^E][^F(x)]", mobjTokens.ExpandRepeatedVirtualKeyTokens("[^E(3)][^F(x)]"))
    End Sub

    <Theory>
    <InlineData("en-US", "2/15/2020", "7", "7", "29", 2, 9, 16, 23)>
    <InlineData("en-GB", "15/03/2026", "1", "3", "31", 1, 8, 15, 22)>
    <InlineData("de-DE", "15.03.2026", "1", "3", "31", 1, 8, 15, 22)>
    Public Sub MonthInfoIsRightInEachCulture(strCulture As String, strDate As String, strFirst As String, strLast As String, strDays As String, intWeek1 As Integer, intWeek2 As Integer, intWeek3 As Integer, intWeek4 As Integer)
        Dim objOldCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' The date string is read in this culture: month first for en-US, day first for the other
        ' two.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(strCulture)
        Try
            Dim strMonth As String = "", strName As String = "", strYear As String = ""
            Dim strFirstDay As String = "", strLastDay As String = "", strDaysInMonth As String = ""
            Dim intDay, intWeekday As Integer
            ' Five slots, 0 to 4; slot 0 stays 0 and slots 1 to 4 receive the first day of each
            ' full week.
            Dim aryFullWeeks(4) As Integer
            Assert.True(mobjTokens.GetMonthInfo(strDate, strMonth, strName, intDay, strYear, aryFullWeeks, intWeekday, strFirstDay, strLastDay, strDaysInMonth))
            ' Weekdays count Sunday as 1: the en-US month opens and ends on 7 and has 29 days,
            ' with full weeks from days 2, 9, 16 and 23; the March rows open on 1, end on 3 and
            ' have 31 days.
            Assert.Equal({strFirst, strLast, strDays}, {strFirstDay, strLastDay, strDaysInMonth})
            Assert.Equal({0, intWeek1, intWeek2, intWeek3, intWeek4}, aryFullWeeks)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = objOldCulture
        End Try
    End Sub

    <Fact>
    Public Sub MonthInfoThatFailsHalfWayIsNotReportedAsDone()
        ' In ar-SA's Umm al-Qura calendar, 15 August 2024 falls in the second month of 1446, whose
        ' 30 days make a last day ("2/30/1446") that cannot be read.
        Dim objOldCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("ar-SA")
        Try
            ' ToString writes the date in ar-SA's own calendar and format, which GetMonthInfo must
            ' read back.
            Dim strDate As String = New Date(2024, 8, 15).ToString()
            Dim strMonth As String = "", strName As String = "", strYear As String = ""
            Dim strFirstDay As String = "", strLastDay As String = "", strDaysInMonth As String = ""
            Dim intDay, intWeekday As Integer
            Dim aryFullWeeks(4) As Integer
            ' A failure partway through must make the call return False.
            Assert.False(mobjTokens.GetMonthInfo(strDate, strMonth, strName, intDay, strYear, aryFullWeeks, intWeekday, strFirstDay, strLastDay, strDaysInMonth))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = objOldCulture
        End Try
    End Sub

End Class
