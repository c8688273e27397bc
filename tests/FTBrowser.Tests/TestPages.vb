Option Strict Off
Option Explicit On

Imports System.IO

''' <summary>
''' Pages the tests make, and browser windows of the Internet Explorer stand-in showing them.
''' </summary>
Friend Module TestPages

    Friend Function WritePage(ByVal strName As String, ByVal strHtml As String) As String
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "ftbrowser_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strFolder)
        Dim strPath As String = Path.Combine(strFolder, strName)
        File.WriteAllText(strPath, strHtml)
        Return strPath
    End Function

    Friend Function OpenBrowser(ByVal strPath As String) As SHDocVw.InternetExplorer
        Dim objIE As New SHDocVw.InternetExplorer
        objIE.Visible = True
        objIE.Navigate2(strPath)
        Pump(300)
        Return objIE
    End Function

    ''' <summary>Handles window messages for a while, as the program's UI thread does.</summary>
    Friend Sub Pump(ByVal intMilliseconds As Integer)
        Dim dtEnd As Date = Now.AddMilliseconds(intMilliseconds)
        Do While Now < dtEnd
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>Pumps until blnDone() holds or the time is up.</summary>
    Friend Function WaitFor(ByVal blnDone As Func(Of Boolean), ByVal intMilliseconds As Integer) As Boolean
        Dim dtEnd As Date = Now.AddMilliseconds(intMilliseconds)
        Do Until blnDone()
            If Now > dtEnd Then Return False
            Pump(50)
        Loop
        Return True
    End Function

End Module
