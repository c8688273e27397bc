' A text box that can show a flat "x" button docked inside its right edge, which empties the text
' when clicked; Escape empties it too while that button kind is chosen. The ButtonType setter is
' the only place that creates or disposes the button, so the button exists exactly while
' ButtonType is the X kind.
Option Explicit On

Namespace Global.FOXCommonControls

    ''' <summary>A text box that can carry a clear (X) button: Escape or a click on it empties the text.</summary>
    Public Class ucTextbox
        Inherits TextBox

        Public Enum genmTextboxButtonTypes
            genmTextboxButtonNone = 0
            genmTextboxButtonX = 1
        End Enum

        Private mvenmButtonType As genmTextboxButtonTypes = genmTextboxButtonTypes.genmTextboxButtonNone
        Private mobjClearButton As Button

        Public Property ButtonType As genmTextboxButtonTypes
            Get
                Return mvenmButtonType
            End Get
            Set(value As genmTextboxButtonTypes)
                mvenmButtonType = value
                ' Testing mobjClearButton keeps a repeated set to X from adding a second button.
                If value = genmTextboxButtonTypes.genmTextboxButtonX AndAlso mobjClearButton Is Nothing Then
                    mobjClearButton = New Button With {.Text = "x", .Width = 18, .Dock = DockStyle.Right, .FlatStyle = FlatStyle.Flat, .TabStop = False, .Cursor = Cursors.Default}
                    mobjClearButton.FlatAppearance.BorderSize = 0
                    AddHandler mobjClearButton.Click, Sub(s, e) Me.Clear()
                    Me.Controls.Add(mobjClearButton)
                ElseIf value = genmTextboxButtonTypes.genmTextboxButtonNone AndAlso mobjClearButton IsNot Nothing Then
                    Me.Controls.Remove(mobjClearButton)
                    mobjClearButton.Dispose()
                    ' Clearing the field lets a later set to X build a fresh button.
                    mobjClearButton = Nothing
                End If
            End Set
        End Property

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.Escape AndAlso mvenmButtonType = genmTextboxButtonTypes.genmTextboxButtonX Then
                Me.Clear()
                ' Escape is marked handled, yet the base handler below still runs for every key.
                e.Handled = True
            End If
            MyBase.OnKeyDown(e)
        End Sub

    End Class

End Namespace
