Imports Xunit
Public Class ZZFoxtrotDebug
    <Fact>
    Public Sub Dbg()
        Using h As New FoxtrotHarness
            h.Invoke("Init_App_DuringSplashScreen_Logon")
            Console.WriteLine("DBGSTART")
            Console.WriteLine("DBG n=" & h.Starter.Users.CurrentUser.ReadAllPrefs() & " path=" & h.Starter.Users.CurrentUser.FTConfigFile_FullPath)
        End Using
    End Sub
End Class
