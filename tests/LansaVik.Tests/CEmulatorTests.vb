' Exercises CEmulator and its CHllapiConnection against session A, whose screen file and window
' the shared EmulatorFixture provides. Each test builds a fresh CEmulator from a window handle and
' calls Connect, which finds the session from that window, then drives it through
' HllapiConnection. FreeConnection runs in a Finally so a failed assert still releases the session
' for the next test. The last test checks letter handling in CEmulatorConnections without any
' session.
Imports GalvoTra
Imports Xunit

''' <summary>
''' An emulator session as CTarget_Hllapi makes one: the window and the emulator's definition
''' give the HLLAPI DLL and the session, then the session is driven through CHllapiConnection.
''' </summary>
Public Class CEmulatorTests
    Implements IClassFixture(Of EmulatorFixture)

    ''' <summary>
    ''' xUnit builds one fixture for the whole class and passes it to every instance.
    ''' </summary>
    Private ReadOnly mobjFixture As EmulatorFixture

    Public Sub New(ByVal objFixture As EmulatorFixture)
        mobjFixture = objFixture
    End Sub

    <Fact>
    Public Sub ConnectsToSessionA_ReadsTypesEntersAndMovesTheCursor()
        Dim objEmulator As CEmulator = mobjFixture.NewEmulator(mobjFixture.Window.Handle)
        Dim strData As String = ""
        Dim strErr As String = ""
        Dim intRow, intCol As Integer

        Assert.True(objEmulator.Connect())
        With objEmulator.HllapiConnection
            Try
                Assert.Equal("A", .ShortName)
                Assert.True(.IsConnected)

                ' Read the screen.
                Assert.True(.Execute_CopyData(genmClearInputInhibitSettings.WaitForUnlockState, CType(0, genmEmulatorAddressType), 1, 1, 80, strData, strErr), strErr)
                Assert.Equal(EmulatorFixture.SCREEN_LINE1.PadRight(80), strData)
                ' 24 rows of 80 columns give 1920 characters.
                Assert.Equal(1920, .GetTotalScreenTextLength())

                ' Type into the user field, then Enter goes to the start of the next row.
                Assert.True(.Execute_SendData(genmClearInputInhibitSettings.WaitForUnlockState, "FOXUSER", False, True, 3, 20, False, strErr), strErr)
                Assert.True(.Execute_CopyData(genmClearInputInhibitSettings.WaitForUnlockState, CType(0, genmEmulatorAddressType), 3, 1, 30, strData, strErr), strErr)
                Assert.Equal(" User  . . . . . . FOXUSER".PadRight(30), strData)
                Assert.True(.Execute_Enter(strErr), strErr)
                Assert.True(.GetCurrentCursorRowAndCol(intRow, intCol))
                Assert.Equal({4, 1}, {intRow, intCol})

                ' Move the cursor: to (10, 20), then 5 rows up and past the right edge (clamped).
                Assert.True(.Execute_MoveCursor(genmClearInputInhibitSettings.WaitForUnlockState, True, 10, 20, genmMoveCursorMoveType.RelativePosition,
                                                genmMoveCursorVerticalChange.NoChange, genmMoveCursorHorizontalChange.NoChange, 0, 0, strErr), strErr)
                Assert.True(.GetCurrentCursorRowAndCol(intRow, intCol))
                Assert.Equal({10, 20}, {intRow, intCol})
                ' A relative move from (10, 20): 5 rows up gives row 5, and 100 columns right
                ' would give 120, which is held at the last column, 80.
                Assert.True(.Execute_MoveCursor(genmClearInputInhibitSettings.WaitForUnlockState, False, 0, 0, genmMoveCursorMoveType.RelativePosition,
                                                genmMoveCursorVerticalChange.Decrease, genmMoveCursorHorizontalChange.Increase, 5, 100, strErr), strErr)
                Assert.True(.GetCurrentCursorRowAndCol(intRow, intCol))
                Assert.Equal({5, 80}, {intRow, intCol})
            Finally
                ' IsConnected is checked as False once this has run.
                .FreeConnection()
            End Try
            Assert.False(.IsConnected)
        End With
    End Sub

    <Fact>
    Public Sub ConnectRefused_ForAMissingSessionOrAWindowOfNoSession()
        Dim objEmulator As CEmulator = mobjFixture.NewEmulator(mobjFixture.Window.Handle)
        Dim venmReturnCode As genmHLLAPIReturnCode

        Assert.True(objEmulator.Connect())
        Try
            ' No session Q: the presentation space connect is refused with "not connected".
            Assert.False(objEmulator.HllapiConnection.FUNCT_ConnectPS_1(venmReturnCode, "Q"))
            ' The refused connect reports through the ByRef return code, which must be 1.
            Assert.Equal(1, CInt(venmReturnCode))
        Finally
            objEmulator.HllapiConnection.FreeConnection()
        End Try

        ' A window where no session's window is: no ShortName, and the DLL is let go again.
        Using frmOther As New Form With {.StartPosition = FormStartPosition.Manual, .Bounds = New Rectangle(300, 260, 200, 150)}
            frmOther.Show()
            ' The window is placed explicitly and messages pumped so its position is settled
            ' before Connect looks it up.
            CHllapiConnection.MoveWindow(frmOther.Handle.ToInt32, 300, 260, 200, 150, 1)
            EmulatorFixture.Pump(300)
            objEmulator = mobjFixture.NewEmulator(frmOther.Handle)
            Assert.False(objEmulator.Connect())
            Assert.Equal("", objEmulator.HllapiConnection.ShortName)
            Assert.False(objEmulator.HllapiConnection.IsConnected)
        End Using
    End Sub

    ''' <summary>
    ''' Runs once forward from the home position and once backward from the end; SIGN ON starts at
    ''' row 1, column 1, so both must find it.
    ''' </summary>
    <Theory>
    <InlineData(genmSearchScreenSearchDirection.Forward, genmSearchScreenStartFrom.Home)>
    <InlineData(genmSearchScreenSearchDirection.Backward, genmSearchScreenStartFrom.End)>
    Public Sub SearchFindsTextAtTheFirstScreenPosition(ByVal venmDirection As genmSearchScreenSearchDirection, ByVal venmStartAt As genmSearchScreenStartFrom)
        Dim objEmulator As CEmulator = mobjFixture.NewEmulator(mobjFixture.Window.Handle)
        Dim blnFound As Boolean = False
        Dim strErr As String = ""

        Assert.True(objEmulator.Connect())
        Try
            Assert.True(objEmulator.HllapiConnection.Execute_SearchScreen(genmClearInputInhibitSettings.WaitForUnlockState, "SIGN ON", venmDirection, venmStartAt,
                                                                          True, False, blnFound, strErr), strErr)
            Assert.True(blnFound)
        Finally
            objEmulator.HllapiConnection.FreeConnection()
        End Try
    End Sub

    <Fact>
    Public Sub ConnectionKeepsItsLetterWhenTheNewLetterIsTaken()
        ' The collection needs its CDirty and the fixture's emulator definitions before
        ' connections are added.
        Dim objConnections As New CEmulatorConnections With {.Dirty = New JalriRel.CDirty, .EmulatorDefs = mobjFixture.EmulatorDefs}
        Assert.True(objConnections.AddEmulatorConnection("A", genmEmulatorType.genmEmulatorType_Rumba3270, genmHostType.Unknown, "A", ""))
        Assert.True(objConnections.AddEmulatorConnection("B", genmEmulatorType.genmEmulatorType_Rumba3270, genmHostType.Unknown, "B", ""))

        ' Asks to give connection A the letter B, which B already holds; A must keep letter A and
        ' B must keep its short name.
        objConnections.UpdateEmulatorConnection("A", "B", genmEmulatorType.genmEmulatorType_Rumba3270, genmHostType.Unknown, "A", "")
        Assert.Equal("A", objConnections.EmulatorConnection("A").Letter)
        Assert.Equal("B", objConnections.EmulatorConnection("B").ShortName)
    End Sub

End Class
