Option Strict Off
Option Explicit On

Imports FTSendInput
Imports GalvoTra
Imports Xunit

''' <summary>
''' A keyboard send through SendInput (the native stand-in, XTEST) into a Form of the test's own,
''' followed by the key events the HTML document reports, as FTBrowser's CHTMLDoc hands them on.
''' </summary>
Public Class CSendInputTests

    <Fact>
    Public Sub SendsKeysAndCompletesWhenDocumentReportsLastKeyUp()
        Dim objSendInput As New CSendInput

        Using frm As New Form, txtTarget As New TextBox
            frm.Controls.Add(txtTarget)
            frm.Show()
            CWin32HelperTests.Pump(500)
            Call New FTWin32.CWin32Helper().ActivateWindow(frm.Handle)
            txtTarget.Focus()
            CWin32HelperTests.Pump(300)

            objSendInput.KeyboardInputEvents.Add(New CKeyboardInputEvent(0, AscW("q"c), True, False))
            objSendInput.KeyboardInputEvents.Add(New CKeyboardInputEvent(0, AscW("q"c), False, False))
            Assert.True(objSendInput.SendKeyboardInputEvents())
            Assert.True(objSendInput.DetectNonVirtualKeys)
            CWin32HelperTests.Pump(500)
            Assert.Equal("q", txtTarget.Text)

            ' A key-up first does not match the expected key-down: the event is dropped, status says so.
            objSendInput.Thread_HTMLDocEventQueue.AddHTMLDocEvent(genmHTMLDocEvent.OnKeyUp)
            CWin32HelperTests.Pump(200)
            Assert.Equal(genmKeyboardInputEventStatus.InputEventDidNotMatch, objSendInput.KeyboardInputEventStatus)

            objSendInput.Thread_HTMLDocEventQueue.AddHTMLDocEvent(genmHTMLDocEvent.OnKeyDown)
            objSendInput.Thread_HTMLDocEventQueue.AddHTMLDocEvent(genmHTMLDocEvent.OnKeyUp)
            CWin32HelperTests.Pump(300)
            Assert.Equal(genmKeyboardInputEventStatus.ReceivedLastInputEvent, objSendInput.KeyboardInputEventStatus)
            Assert.False(objSendInput.DetectNonVirtualKeys)
        End Using
    End Sub

End Class
