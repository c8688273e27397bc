Option Explicit On

Imports System.IO
Imports FTScriptProject
Imports GalvoTra
Imports Xunit

''' <summary>
''' Botflows made through the builder bar and run from the run bar's Play: the data, files and
''' folders, lists, processes, workstation, flow and loop actions, each group's results checked
''' where the user looks (variables, files, the data source, the lists, the run's error).
''' </summary>
Public Class RunGeneralTests

    ''' <summary>Puts actions at the end of the main task (before End Task); returns the line of the first.</summary>
    Private Shared Function Append(ByVal objFixture As BuilderFixture, ByVal venmType As genmAction, ByVal ParamArray aryProperties() As Object) As Integer
        Dim intLine As Integer = objFixture.MainTask.ActionCount
        objFixture.Insert(Math.Max(1, intLine - 1), BuilderFixture.NewActions(venmType, aryProperties))
        Return intLine
    End Function

    ''' <summary>Puts an action right after a line (inside the If or loop that starts there).</summary>
    Private Shared Sub InsertAfter(ByVal objFixture As BuilderFixture, ByVal intLine As Integer, ByVal venmType As genmAction, ByVal ParamArray aryProperties() As Object)
        objFixture.Insert(intLine, BuilderFixture.NewActions(venmType, aryProperties))
    End Sub

    Private Shared Sub AssertFinished(ByVal objFixture As BuilderFixture)
        Assert.Equal("", objFixture.Session.Run.LastError)
        Assert.Equal(genmRunState.genRunStateFinished, objFixture.Session.Run.RunState)
    End Sub

    ''' <summary>Plays the botflow, which ends on an error whose text holds strText.</summary>
    Private Shared Sub PlayEndsWithError(ByVal objFixture As BuilderFixture, ByVal strText As String)
        objFixture.Play()
        Assert.Equal(genmRunState.GenError, objFixture.Session.Run.RunState)
        Assert.Contains(strText, objFixture.Session.Run.LastError)
    End Sub

    ''' <summary>A data file opened, a record gone to, fields set (a TEXT one too), records marked, variables made, cleared and deleted, a data file written, a loop over the records.</summary>
    <Fact>
    Public Sub DataActions_OpenGoToSetMarkAndWrite_MissingDataFileEndsWithItsMessage()
        Dim strFolder As String = BuilderFixture.TempFolder()
        Dim strData As String = Path.Combine(strFolder, "people.mdb")
        Dim strLog As String = Path.Combine(strFolder, "log.txt")
        Dim objHelper As New JalriRel.CGeneric_AccessDatabase
        Dim objDb As DAO.Database = objHelper.OpenAccessDatabase(strData, True)
        Dim objTable As DAO.TableDef = objHelper.CreateTable(objDb, "People", "ID")
        objHelper.CreateField(objTable, "Name", DAO.DataTypeEnum.dbText, 50)
        objHelper.CreateField(objTable, "City", DAO.DataTypeEnum.dbText, 50)
        Dim objRs As DAO.Recordset = objDb.OpenRecordset("People", DAO.RecordsetTypeEnum.dbOpenTable)
        For Each strName In {"Ann", "Ben", "Cid"}
            objRs.AddNew()
            objRs.Fields("Name").Value = strName
            objRs.Fields("City").Value = "Oslo"
            objRs.Update()
        Next
        objRs.Close()
        objDb.Close()
        ' A column another program made as TEXT.
        Process.Start("python3", "-c ""import sqlite3, sys; sqlite3.connect(sys.argv[1]).execute('ALTER TABLE People ADD COLUMN Note TEXT')"" """ & strData & """").WaitForExit()

        Using objFixture As New BuilderFixture
            With objFixture
                .AddVariable("Keep", "k")
                .AddVariable("Gone", "g")
                ' The log, made in the Logs view with its fields.
                .SelectView(genmViewCenterView.Logs)
                .ItemsView.Focus()
                Using objDriver As New DialogDriver(Of FOXControls.frmAskFields)(
                        Sub(f)
                            DialogDriver(Of FOXControls.frmAskFields).SetText(f, "txtField1", "Visits")
                            DialogDriver(Of FOXControls.frmAskFields).SetText(f, "txtField2", strLog)
                            DialogDriver(Of FOXControls.frmAskFields).SetText(f, "txtField4", "[!Name]||[%Copy]")
                            DialogDriver(Of FOXControls.frmAskFields).Click(f, "btnOK")
                        End Sub)
                    Assert.Empty(.Harness.Click("mnuPopupLogsAdd"))
                End Using

                Append(objFixture, genmAction.actOpenData, "SOURCEPATH", strData, "TABLENAME", "People")
                Append(objFixture, genmAction.actGoToRecord, "RECORD", CInt(genmGoToRecRecord.SpecificRec), "SPECIFICRECORD", "2")
                Dim intSetField As Integer = Append(objFixture, genmAction.actSetField, "FIELD", "Name", "VALUE", "Bea")
                Append(objFixture, genmAction.actSetField, "FIELD", "Note", "VALUE", "met")
                Append(objFixture, genmAction.actMarkRecord, "TARGETRECORD", CInt(genmTargetRecord.CurrentRecord))
                Append(objFixture, genmAction.actCreateVariable, "VARIABLENAME", "Copy", "VARIABLEVALUE", "[!Name]")
                Append(objFixture, genmAction.actWriteDataFile, "TEMPLATENAMES", "Visits")
                Append(objFixture, genmAction.actSetClipboard, "VALUE", "[%Copy] copied")
                Append(objFixture, genmAction.actGoToRecord, "RECORD", CInt(genmGoToRecRecord.FirstRec))
                Append(objFixture, genmAction.actGoToRecord, "RECORD", CInt(genmGoToRecRecord.NextRec), "SKIPRECORD", True, "SKIPRECORDMARKED", True)
                Append(objFixture, genmAction.actClearField, "FIELDTYPE", CInt(genmClearFieldClearType.genmClearFieldClearType_THESE_FIELDS), "FIELD_1", "City",
                       "TARGETFIELD", CInt(genmClearFieldTargetRecord.cfrCurrentRecord))
                Append(objFixture, genmAction.actClearVariable, "CLEARVARIABLETYPE", CInt(genmClearVariableClearType.genmClearVariableClearType_THESE_VARIABLES), "VARIABLE_1", "Keep")
                Append(objFixture, genmAction.actDeleteVariable, "DELETEVARIABLETYPE", CInt(genmDeleteVariableDeleteType.genmDeleteVariableDeleteType_THESE_VARIABLES), "VARIABLE_1", "[%Gone]")
                ' A new loop from the builder bar, of the default type: a pass on each record.
                .AddVariable("Names")
                .TaskEditor.ActiveAction = .MainTask.ActionCount - 1
                .AddAction(genmAction.actLoop, "Each record")
                InsertAfter(objFixture, .MainTask.ActionCount - 2, genmAction.actSetVariable, "VARIABLE", "Names", "VALUE", "[%Names][!Name]")
                objFixture.Play()

                AssertFinished(objFixture)
                Dim objData As JalriRel.CEngine_Database = .Session.DataEng
                Assert.True(objData.IsOpen)
                Assert.Equal(3, objData.CurRecPtr)
                Assert.Equal(" ", CStr(objData.FieldVal("City")))
                Assert.Equal(1, objData.MarkedRecords())
                objData.MoveTo(2, False, False)
                Assert.Equal("Bea", CStr(objData.FieldVal("Name")))
                Assert.Equal("Oslo", CStr(objData.FieldVal("City")))
                Assert.Equal("met", CStr(objData.FieldVal("Note")))
                Assert.Equal("AnnBeaCid", .VariableValue("Names"))
                Assert.Equal("Bea", .VariableValue("Copy"))
                Assert.Equal("Bea copied", Windows.Forms.Clipboard.GetText())
                Assert.Equal("", .VariableValue("Keep"))
                Assert.False(.Session.Project.Variables.VariableExists("Gone"))
                Assert.Equal("""Bea"",""Bea""", File.ReadAllText(strLog).Trim)

                ' A field the data file does not have, and a record action with no data file open, end with their messages.
                .MainTask.Action(intSetField).ExtProp.SetValue("FIELD", "Nope")
                PlayEndsWithError(objFixture, "Nope")
                InsertAfter(objFixture, 1, genmAction.actCloseData)
                PlayEndsWithError(objFixture, "No data file is open.")
                .MainTask.Action(1).ExtProp.SetValue("SOURCEPATH", Path.Combine(strFolder, "nowhere.mdb"))
                PlayEndsWithError(objFixture, "The data file could not be found")
            End With
        End Using
    End Sub

    ''' <summary>A folder made, a file copied, renamed, moved, checked, zipped and unzipped, folders copied, renamed and deleted, on this machine's paths.</summary>
    <Fact>
    Public Sub FileActions_CopyRenameMoveZipUnzip_MissingFileEndsWithItsMessage()
        Dim strRoot As String = BuilderFixture.TempFolder()
        Dim strWork As String = Path.Combine(strRoot, "work")
        File.WriteAllText(Path.Combine(strRoot, "a.txt"), "alpha")

        Using objFixture As New BuilderFixture
            With objFixture
                Append(objFixture, genmAction.actCreateFolder, "FILENAME", strWork & "/in")
                Append(objFixture, genmAction.actCopyFile, "FILENAME", Path.Combine(strRoot, "a.txt"), "FILEDESTINATION", strWork & "/in")
                Append(objFixture, genmAction.actRenameFile, "FILENAME", strWork & "/in/a.txt", "FILEDESTINATION", "b.txt")
                Append(objFixture, genmAction.actMoveFile, "FILENAME", strWork & "/in/b.txt", "FILEDESTINATION", strWork)
                Append(objFixture, genmAction.actFileExists, "FILENAME", strWork & "/b.txt")
                Append(objFixture, genmAction.actZip, "ZIPFILENAME", strRoot & "/work.zip", "UNCOMPRESSEDPATH", strWork, "ZIPOVERWRITEMODE", CInt(genmZipOverwriteMode.Overwrite))
                Append(objFixture, genmAction.actUnzip, "ZIPFILENAME", strRoot & "/work.zip", "UNCOMPRESSEDPATH", strRoot & "/out")
                Append(objFixture, genmAction.actWaitForFile, "TARGETFILEPATH", strRoot & "/out/work/b.txt", "TIMING", CInt(genmTiming.NoWait))
                Append(objFixture, genmAction.actCopyFolder, "FILENAME", strRoot & "/out", "FILEDESTINATION", strRoot & "/copy")
                Append(objFixture, genmAction.actRenameFolder, "FILENAME", strRoot & "/copy", "FILEDESTINATION", "copied")
                Append(objFixture, genmAction.actFolderExists, "FILENAME", strRoot & "/copied/work")
                Append(objFixture, genmAction.actDeleteFile, "FILENAME", Path.Combine(strRoot, "a.txt"))
                Append(objFixture, genmAction.actDeleteFolder, "FILENAME", strWork & "/in")
                objFixture.Play()

                AssertFinished(objFixture)
                Assert.Equal("alpha", File.ReadAllText(Path.Combine(strWork, "b.txt")))
                Assert.Equal("alpha", File.ReadAllText(Path.Combine(strRoot, "out", "work", "b.txt")))
                Assert.Equal("alpha", File.ReadAllText(Path.Combine(strRoot, "copied", "work", "b.txt")))
                Assert.False(File.Exists(Path.Combine(strRoot, "a.txt")))
                Assert.False(Directory.Exists(Path.Combine(strWork, "in")))
                Assert.False(Directory.Exists(Path.Combine(strRoot, "copy")))

                PlayEndsWithError(objFixture, "does not exist")
                Assert.Contains("a.txt", .Session.Run.LastError)
            End With
        End Using
    End Sub

    ''' <summary>A list made from a CSV file and sorted, a list of a folder's files made, then deleted.</summary>
    <Fact>
    Public Sub ListActions_CreateFromCsvAndFolder_SortAndDelete()
        Dim strFolder As String = BuilderFixture.TempFolder()
        Dim strCsv As String = Path.Combine(strFolder, "people.csv")
        File.WriteAllLines(strCsv, {"Name,Age", "Ann,31", """Bo, Jr"",27", "Cid,45"})

        Using objFixture As New BuilderFixture
            With objFixture
                Append(objFixture, genmAction.actCreateList, "LISTTYPE", CInt(genmListType.CSVFile), "LISTNAME", "People", "CSVFILEPATH", strCsv)
                Append(objFixture, genmAction.actSortList, "LISTNAME", "People", "COLUMN", "Age", "SORTMODE", CInt(genmSortListSortMode.Descending),
                       "COMPARISONTYPE", CInt(genmSortListComparisonType.Numeric))
                Append(objFixture, genmAction.actCreateList, "LISTTYPE", CInt(genmListType.FilesFolders), "LISTNAME", "Files", "PARENTFOLDER", strFolder,
                       "ITEMSTORETRIEVE", CInt(genmFileFolderItemListType.FilesOnly))
                Append(objFixture, genmAction.actCreateList, "LISTTYPE", CInt(genmListType.TextFile), "LISTNAME", "Lines", "TEXTFILEPATH", strCsv)
                Append(objFixture, genmAction.actDeleteList, "LISTNAME", "Lines")
                objFixture.Play()

                AssertFinished(objFixture)
                Dim objLists As JalriRel.CLookupLists = .Session.Project.LookupLists
                Dim objPeople As JalriRel.CLookupList = objLists.LookupList("People")
                Assert.Equal(3, objPeople.RowCount)
                Dim strName As String = ""
                Dim strAge As String = ""
                Assert.True(objPeople.GetLookupValueRowColumn(1, 1, strName))
                Assert.True(objPeople.GetLookupValueRowColumn(3, 2, strAge))
                Assert.Equal("Cid", strName)
                Assert.Equal("27", strAge)
                Dim strFile As String = ""
                Assert.Equal(1, objLists.LookupList("Files").RowCount)
                Assert.True(objLists.LookupList("Files").GetLookupValue("1", "Item No", "Full Path", strFile))
                Assert.Equal(strCsv, strFile)
                Assert.False(objLists.LookupListExists("Lines"))
            End With
        End Using
    End Sub

    ''' <summary>A program started, waited for, and ended by its name.</summary>
    <Fact>
    Public Sub ProcessActions_StartThenKill()
        Dim strFolder As String = BuilderFixture.TempFolder()
        Dim strProgram As String = Path.Combine(strFolder, "ftsleeper")
        Dim strStarted As String = Path.Combine(strFolder, "started")
        File.WriteAllText(strProgram, "#!/bin/sh" & vbLf & "touch '" & strStarted & "'" & vbLf & "sleep 30" & vbLf)
        Process.Start("chmod", "+x """ & strProgram & """").WaitForExit()

        Using objFixture As New BuilderFixture
            With objFixture
                Append(objFixture, genmAction.actStartProcess, "PROCESS", strProgram)
                Append(objFixture, genmAction.actWaitForFile, "TARGETFILEPATH", strStarted, "TIMING", CInt(genmTiming.CustomWait), "CUSTOMWAITTIME", "15")
                Append(objFixture, genmAction.actKillProcess, "PROCESS", "ftsleeper.exe")
                objFixture.Play()

                AssertFinished(objFixture)
                Assert.True(File.Exists(strStarted))
                FoxtrotHarness.Pump(300)
                Assert.Empty(Process.GetProcessesByName("ftsleeper"))
            End With
        End Using
    End Sub

    ''' <summary>Lock reaches the host's stand-in and leaves this session running; unlock needs the credential provider; a log off that the host refuses ends the run.</summary>
    <Fact>
    Public Sub WorkstationActions_LockLeavesTheSession_UnlockNeedsTheCredentialProvider_RefusedLogOffFails()
        Using objFixture As New BuilderFixture
            With objFixture
                Dim intLock As Integer = Append(objFixture, genmAction.actLock, "LOCKTYPE", CInt(genmLockType.ContinueRunningScript))
                objFixture.Play()
                AssertFinished(objFixture)

                Append(objFixture, genmAction.actUnlock, "UNLOCK_PASSWORD", "secret")
                PlayEndsWithError(objFixture, "credential provider")

                ' The host's stand-in refuses to log off, as Windows does without the privilege.
                InsertAfter(objFixture, intLock, genmAction.actLogOff, "FORCE", True)
                PlayEndsWithError(objFixture, "could not be logged off")
            End With
        End Using
    End Sub

    ''' <summary>Go to start, go to a label, a loop gone to its last pass and a pass repeated, skip to end; stop ends a run.</summary>
    <Fact>
    Public Sub FlowActions_GoToStartLabelLoopPassesSkipToEnd_StopTaskStops()
        Using objFixture As New BuilderFixture
            With objFixture
                .AddVariable("Log")
                .AddVariable("Stop")
                Append(objFixture, genmAction.actChangeSpeed, "SPEED", "9")
                Append(objFixture, genmAction.actSetVariable, "VARIABLE", "Log", "VALUE", "[%Log]s")
                InsertAfter(objFixture, Append(objFixture, genmAction.actIf, "ITEMA", "[%Log]", "ITEMB", "s"), genmAction.actGoToStart,
                            "STARTLOCATION", CInt(genmGoToStart_StartLocation.CurrentTask))
                Append(objFixture, genmAction.actGoToLabel, "LABELNAME", "Loops")
                Append(objFixture, genmAction.actSetVariable, "VARIABLE", "Log", "VALUE", "[%Log]BAD")
                Append(objFixture, genmAction.actLabel, "LABELNAME", "Loops")

                ' Five passes: the first goes on at the last one.
                Dim intLoop As Integer = Append(objFixture, genmAction.actLoop, "LOOPENDVALUE", "5")
                InsertAfter(objFixture, intLoop, genmAction.actSetVariable, "VARIABLE", "Log", "VALUE", "[%Log]p")
                InsertAfter(objFixture, InsertIf(objFixture, intLoop + 1, "[%Log]", "ssp"), genmAction.actGoToLoop, "LOOPGOTOTYPE", CInt(genmLoopGoToType.Last))
                ' Two passes: the first is repeated once.
                intLoop = Append(objFixture, genmAction.actLoop, "LOOPENDVALUE", "2")
                InsertAfter(objFixture, intLoop, genmAction.actSetVariable, "VARIABLE", "Log", "VALUE", "[%Log]r")
                InsertAfter(objFixture, InsertIf(objFixture, intLoop + 1, "[%Log]", "ssppr"), genmAction.actRepeatLoop)

                InsertAfter(objFixture, Append(objFixture, genmAction.actIf, "ITEMA", "[%Stop]", "ITEMB", "yes"), genmAction.actStopTask)
                Append(objFixture, genmAction.actSkipToEnd)
                Append(objFixture, genmAction.actSetVariable, "VARIABLE", "Log", "VALUE", "[%Log]BAD")
                objFixture.Play()

                AssertFinished(objFixture)
                Assert.Equal("ssppr" & "r" & "r", .VariableValue("Log"))
                Assert.Equal(9, .Session.Run.RunSpeed)

                .SetVariableValue("Log", "")
                .SetVariableValue("Stop", "yes")
                objFixture.Play()
                Assert.Equal("", .Session.Run.LastError)
                Assert.Equal(genmRunState.genRunStateReadyToRunNoError, .Session.Run.RunState)
                Assert.Equal("ssppr" & "r" & "r", .VariableValue("Log"))
            End With
        End Using
    End Sub

    ''' <summary>Puts an If (ITEMA is equal to ITEMB) with its End If after a line; returns the If's line.</summary>
    Private Shared Function InsertIf(ByVal objFixture As BuilderFixture, ByVal intAfterLine As Integer, ByVal strItemA As String, ByVal strItemB As String) As Integer
        InsertAfter(objFixture, intAfterLine, genmAction.actIf, "ITEMA", strItemA, "ITEMB", strItemB)
        Return intAfterLine + 1
    End Function

End Class
