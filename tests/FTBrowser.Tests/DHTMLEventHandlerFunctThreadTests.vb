Option Strict Off
Option Explicit On

Imports GalvoTra
Imports QuataTia
Imports Xunit

''' <summary>
''' QuataTia's onclick wrapper on a page of the Internet Explorer stand-in.
''' </summary>
Public Class DHTMLEventHandlerFunctThreadTests

    ''' <summary>A second click that the first click's wait lets through is handled with its own
    ''' event, and the first click's Call still waits for its own (slower) handler.</summary>
    <Fact>
    Public Sub ClickDuringTheWaitOfAnotherClickKeepsEachEventAndItsWait()
        Dim objIE As SHDocVw.InternetExplorer = OpenBrowser(WritePage("twoclicks.html",
            "<html><head><title>Two</title></head><body><button id='btnOne'>One</button><button id='btnTwo'>Two</button></body></html>"))
        Dim objDoc As mshtml.IHTMLDocument2 = CType(objIE.Document, mshtml.IHTMLDocument2)
        Dim objOne As mshtml.IHTMLElement = CType(objDoc, Object).getElementById("btnOne")
        Dim objTwo As mshtml.IHTMLElement = CType(objDoc, Object).getElementById("btnTwo")
        Dim lstIds As New List(Of String)
        Dim blnOneDone As Boolean = False
        Dim objHandler As New DHTMLEventHandlerFunctThread(objDoc, genmHTMLEventType.hetClick, Nothing, Nothing)
        objHandler.Handler = Function(objEvent As mshtml.IHTMLEventObj) As Boolean
                                 Dim strId As String = objEvent.srcElement.id
                                 SyncLock lstIds
                                     lstIds.Add(strId)
                                 End SyncLock
                                 If strId = "btnOne" Then
                                     Threading.Thread.Sleep(1000)
                                     blnOneDone = True
                                 End If
                                 Return True
                             End Function
        Try
            objDoc.onclick = objHandler
            Using objPoster As New Control
                Dim hwnd As IntPtr = objPoster.Handle
                ' Posted now, so the first click's wait dispatches the second click.
                objPoster.BeginInvoke(New Action(Sub() objTwo.click()))
                objOne.click()
            End Using

            Assert.True(blnOneDone)
            SyncLock lstIds
                lstIds.Sort()
                Assert.Equal(New String() {"btnOne", "btnTwo"}, lstIds.ToArray())
            End SyncLock
        Finally
            objIE.Quit()
        End Try
    End Sub

End Class
