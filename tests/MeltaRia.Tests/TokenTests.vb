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
    Private ReadOnly mobjDatabase As New CEngine_Database

    Public Sub New()
        Directory.CreateDirectory(mstrFolder)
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
        mobjDatabase.CloseDatabase()
        Directory.Delete(mstrFolder, True)
    End Sub

    <Fact>
    Public Sub VariableAndDateTokensAreTranslated()
        Assert.Equal("Total is 42.", mobjTokens.TranslateEntireString("Total is [%Total]."))
        Assert.Equal(CStr(Today), mobjTokens.TranslateEntireString("[*Date]"))
    End Sub

    <Fact>
    Public Sub FormulaIsEvaluated()
        Dim strResult As String = ""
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
        mobjDatabase.GetDatabase(strPath.Replace("/", "\") & "!People", genmDataSourceType.gintACCESS_2000)
        mobjDatabase.MoveFirst()
        mobjDatabase.MoveNext()

        Assert.Equal("to Berlin", mobjTokens.TranslateEntireString("to [!City]"))
    End Sub

    <Fact>
    Public Sub UnknownTokensAreLeftOrReported()
        ' Text in brackets that starts no token stays as it is.
        Assert.Equal("a [Note] b", mobjTokens.TranslateEntireString("a [Note] b"))
        Assert.Equal("[$x]", mobjTokens.GetTokenValue("[$x]"))
        ' An unknown special item gives an empty value; a missing variable fails the translation.
        Assert.Equal("<>", mobjTokens.TranslateEntireString("<[*NoSuchItem]>"))
        Assert.False(mobjRunSettings.Error_Action.ErrorOccurred)
        Assert.Equal("", mobjTokens.TranslateEntireString("x [%Missing] y"))
        Assert.True(mobjRunSettings.Error_Action.ErrorOccurred)
    End Sub

End Class
