Option Explicit On
Option Strict Off
Imports System.Reflection
Imports Xunit
Public Class ZZProbeTmp
    <Fact>
    Public Sub Probe()
        Using objHarness As New FoxtrotHarness
            Dim sw = Diagnostics.Stopwatch.StartNew()
            objHarness.StartBehindLicence()
            Console.WriteLine("start " & sw.ElapsedMilliseconds)
            Dim objH = objHarness.Session.Target.Target_HLLAPI
            Dim objQ = GetType(LansaVik.CTarget_Hllapi).GetField("mobjNewWindowQueueThread", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(objH)
            Dim objW = objQ.GetType().GetField("mobjNewWindows", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(objQ)
            For i = 1 To 60
                Console.WriteLine(sw.ElapsedMilliseconds & " queue=" & objW.Count)
                If objW.Count = 0 Then Exit For
                FoxtrotHarness.Pump(1000)
            Next
        End Using
    End Sub
End Class
