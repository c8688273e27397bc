Imports System.IO

''' <summary>
''' A running "emulator" for the tests: the HLLAPI stand-in (libhllapi.so, built beside the test
''' assembly) copied under Rumba's DLL name into a temp folder with its hllapi_sessions/A.txt, and a
''' window standing where the stand-in puts session A's window (40, 40).
''' </summary>
Public Class EmulatorFixture
    Implements IDisposable

    Public Const SCREEN_LINE1 As String = "SIGN ON                                                  SYSTEM  FOX1"

    Public ReadOnly HllapiDirectory As String
    Public ReadOnly EmulatorDefs As New CEmulatorDefs
    Public ReadOnly Window As Form

    Public Sub New()
        HllapiDirectory = Path.Combine(Path.GetTempPath(), "LansaVik_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(HllapiDirectory, "hllapi_sessions"))
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "libhllapi.so"), Path.Combine(HllapiDirectory, "ehlapi32.DLL"))
        File.WriteAllLines(Path.Combine(HllapiDirectory, "hllapi_sessions", "A.txt"), {SCREEN_LINE1, "", " User  . . . . . .", " Password  . . . ."})

        Window = New Form With {.Text = "Rumba 3270 - A", .StartPosition = FormStartPosition.Manual, .Bounds = New Rectangle(40, 40, 736, 512)}
        Window.Show()
        CHllapiConnection.MoveWindow(Window.Handle.ToInt32, 40, 40, 736, 512, 1)
        Pump(500)
    End Sub

    Public Function NewEmulator(ByVal hwnd As IntPtr) As CEmulator
        Return New CEmulator(hwnd, EmulatorDefs.GetEmulatorDefFromEmulatorType(GalvoTra.genmEmulatorType.genmEmulatorType_Rumba3270), HllapiDirectory)
    End Function

    Public Shared Sub Pump(ByVal intMilliseconds As Integer)
        Dim dtEnd As Date = Now.AddMilliseconds(intMilliseconds)
        Do While Now < dtEnd
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Window.Close()
        Window.Dispose()
        Try
            Directory.Delete(HllapiDirectory, True)
        Catch
        End Try
    End Sub

End Class
