Imports System.Windows.Forms

''' <summary>
''' Drives a modal dialog the way a user would: a WinForms timer, ticking inside the dialog's own
''' message loop, closes any message box (keeping its caption) and otherwise hands the visible
''' dialog of type T to the next step. Steps run through BeginInvoke so that a step that opens a
''' message box does not hold up the timer.
''' </summary>
Public Class DialogDriver(Of T As Form)
    Implements IDisposable

    Public ReadOnly MessageCaptions As New List(Of String)
    Private ReadOnly mobjSteps As New Queue(Of Action(Of T))
    Private ReadOnly mobjTimer As New Timer With {.Interval = 150}
    Private mblnStepRunning As Boolean

    Public Sub New(ParamArray objSteps As Action(Of T)())
        For Each objStep In objSteps
            mobjSteps.Enqueue(objStep)
        Next
        AddHandler mobjTimer.Tick, AddressOf OnTick
        mobjTimer.Start()
    End Sub

    Private Sub OnTick(sender As Object, e As EventArgs)
        For Each objForm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not TypeOf objForm Is T AndAlso objForm.Visible AndAlso objForm.GetType().FullName.Contains("MessageBox") Then
                MessageCaptions.Add(objForm.Text)
                objForm.Close()
                Return
            End If
        Next

        If mblnStepRunning OrElse mobjSteps.Count = 0 Then Return
        Dim objDialog As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
        If objDialog Is Nothing Then Return

        Dim objStep As Action(Of T) = mobjSteps.Dequeue()
        mblnStepRunning = True
        objDialog.BeginInvoke(New Action(Sub()
                                             Try
                                                 objStep(objDialog)
                                             Finally
                                                 mblnStepRunning = False
                                             End Try
                                         End Sub))
    End Sub

    Public Shared Sub SetText(objForm As Form, strControlName As String, strText As String)
        objForm.Controls.Find(strControlName, True)(0).Text = strText
    End Sub

    Public Shared Sub Click(objForm As Form, strButtonName As String)
        DirectCast(objForm.Controls.Find(strButtonName, True)(0), Button).PerformClick()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjTimer.Stop()
        mobjTimer.Dispose()
    End Sub
End Class
