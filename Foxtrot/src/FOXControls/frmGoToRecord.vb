' Lets the user pick a record number of the session's data engine and moves the engine to it.
' Setting Session reads the engine's record count and current pointer to set the spinner's range
' and starting value, or disables the input and OK when the engine is closed or empty. OK moves
' the engine only if it is still open, then closes the dialog. Session should be set before the
' dialog is shown.
Option Explicit On

Imports FOXSession

Namespace Global.FOXControls

    ''' <summary>Goes to a record of the open data source (Session.DataEng): the items view and the run follow it.</summary>
    Public Class frmGoToRecord
        Inherits Form

        Private ReadOnly numRecord As New NumericUpDown
        Private ReadOnly lblCount As New Label
        Private WithEvents btnOK As New Button
        Private mobjSession As CSession

        Public Sub New()
            Dim lblRecord As New Label With {.Text = "Go to record:"}
            Dim btnCancel As New Button With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel}
            Me.Text = "Go to record"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterParent
            Me.MinimizeBox = False
            Me.MaximizeBox = False
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(260, 100)
            lblRecord.SetBounds(10, 14, 90, 20)
            numRecord.Name = "numRecord"
            numRecord.SetBounds(104, 12, 80, 22)
            ' Record numbers count from 1, the same lower bound the Session setter clamps the
            ' current pointer to.
            numRecord.Minimum = 1
            lblCount.SetBounds(190, 14, 60, 20)
            btnOK.Name = "btnOK"
            btnOK.Text = "OK"
            btnOK.SetBounds(94, 64, 75, 25)
            btnCancel.SetBounds(175, 64, 75, 25)
            Me.Controls.AddRange(New Control() {lblRecord, numRecord, lblCount, btnOK, btnCancel})
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
        End Sub

        Public Property Session As CSession
            Get
                Return mobjSession
            End Get
            Set(value As CSession)
                mobjSession = value
                Dim objData As JalriRel.CEngine_Database = If(value Is Nothing, Nothing, value.DataEng)
                ' AndAlso stops at the first failing test, so RecordCount is never read from a
                ' missing or closed engine.
                If objData IsNot Nothing AndAlso objData.IsOpen AndAlso objData.RecordCount > 0 Then
                    ' Maximum is set before Value because NumericUpDown rejects a Value outside
                    ' Minimum..Maximum.
                    numRecord.Maximum = objData.RecordCount
                    ' The current pointer is clamped into range: with 5 records, a pointer of 0
                    ' shows 1, 9 shows 5 and 3 stays 3.
                    numRecord.Value = Math.Max(1, Math.Min(objData.RecordCount, objData.CurRecPtr))
                    lblCount.Text = "of " & CStr(objData.RecordCount)
                    numRecord.Enabled = True
                    btnOK.Enabled = True
                Else
                    lblCount.Text = "(no data)"
                    numRecord.Enabled = False
                    btnOK.Enabled = False
                End If
            End Set
        End Property

        Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
            ' The engine is checked again because it may have been closed or replaced after
            ' Session was set.
            If mobjSession IsNot Nothing AndAlso mobjSession.DataEng IsNot Nothing AndAlso mobjSession.DataEng.IsOpen Then
                mobjSession.DataEng.MoveTo(CInt(numRecord.Value), True, False)
            End If
            ' Setting DialogResult closes the modal dialog, even when no move was made.
            Me.DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
