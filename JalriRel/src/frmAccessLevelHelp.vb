''' <summary>
''' Closes the form when the OK button is clicked, and does nothing else.
''' </summary>
Public Class frmAccessLevelHelp

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub
End Class
