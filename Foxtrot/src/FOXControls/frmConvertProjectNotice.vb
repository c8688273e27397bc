' Two modal notices shown before a botflow of an older kind is opened. frmConvertProjectNotice
' shows three pictures supplied by the caller through its image properties: the old file, an arrow
' and the new file. It returns OK for Convert or Cancel. frmConvertProjectAgainNotice shows one
' picture and returns OK for Read more, Retry for Convert again or Cancel, so its caller must tell
' three results apart. Neither form reads its Session property, and each picture stays empty until
' its image property is set.
Option Explicit On

Imports FOXSession

Namespace Global.FOXControls

    ''' <summary>
    ''' Tells the user that the botflow being opened is of an older kind and will be converted
    ''' (pictures: the old file, an arrow, the new one). OK converts, Cancel does not.
    ''' </summary>
    Public Class frmConvertProjectNotice
        Inherits Form

        ''' <summary>
        ''' Zoom scales any image to fit its box and keeps its proportions, so the images need not
        ''' be exactly 128 by 128.
        ''' </summary>
        Private ReadOnly picOld As New PictureBox With {.SizeMode = PictureBoxSizeMode.Zoom}
        Private ReadOnly picArrow As New PictureBox With {.SizeMode = PictureBoxSizeMode.Zoom}
        Private ReadOnly picNew As New PictureBox With {.SizeMode = PictureBoxSizeMode.Zoom}

        Public Sub New()
            Dim lblText As New Label With {.Text = "This botflow was made with an older version. It will be converted to the current format; the original file is kept.", .AutoSize = False}
            Dim btnOK As New Button With {.Name = "btnOK", .Text = "Convert", .DialogResult = DialogResult.OK}
            Dim btnCancel As New Button With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel}
            Me.Text = "Convert botflow"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterParent
            Me.MinimizeBox = False
            Me.MaximizeBox = False
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(420, 250)
            picOld.SetBounds(20, 10, 128, 128)
            picArrow.SetBounds(166, 50, 88, 48)
            picNew.SetBounds(272, 10, 128, 128)
            lblText.SetBounds(20, 150, 380, 50)
            btnOK.SetBounds(244, 214, 75, 25)
            btnCancel.SetBounds(325, 214, 75, 25)
            Me.Controls.AddRange(New Control() {picOld, picArrow, picNew, lblText, btnOK, btnCancel})
            ' Enter presses Convert and Escape presses Cancel; each button's DialogResult closes
            ' the modal dialog with that result.
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
        End Sub

        ''' <summary>
        ''' Only stored; nothing in this form reads it.
        ''' </summary>
        Public Property Session As CSession

        ''' <summary>
        ''' The picture in the left box, for the old file; the getter returns whatever image that
        ''' box holds now.
        ''' </summary>
        Public Property FSPImage128x128 As Image
            Get
                Return picOld.Image
            End Get
            Set(value As Image)
                picOld.Image = value
            End Set
        End Property

        ''' <summary>
        ''' The picture in the right box, for the converted file.
        ''' </summary>
        Public Property FOXImage128x128 As Image
            Get
                Return picNew.Image
            End Get
            Set(value As Image)
                picNew.Image = value
            End Set
        End Property

        Public Property ArrowImage As Image
            Get
                Return picArrow.Image
            End Get
            Set(value As Image)
                picArrow.Image = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Tells the user that the botflow was converted before: view the notes (OK), convert again
    ''' (Retry) or cancel.
    ''' </summary>
    Public Class frmConvertProjectAgainNotice
        Inherits Form

        Private ReadOnly picNew As New PictureBox With {.SizeMode = PictureBoxSizeMode.Zoom}

        Public Sub New()
            Dim lblText As New Label With {.Text = "This botflow has already been converted. Convert it again, or read about the conversion?", .AutoSize = False}
            Dim btnReadme As New Button With {.Name = "btnReadme", .Text = "Read more", .DialogResult = DialogResult.OK}
            ' Convert again returns Retry, which is distinct from OK (Read more), so a caller that
            ' checks only for OK never sees a request to convert again.
            Dim btnAgain As New Button With {.Name = "btnAgain", .Text = "Convert again", .DialogResult = DialogResult.Retry}
            Dim btnCancel As New Button With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel}
            Me.Text = "Convert botflow"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterParent
            Me.MinimizeBox = False
            Me.MaximizeBox = False
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(420, 230)
            picNew.SetBounds(146, 10, 128, 128)
            lblText.SetBounds(20, 146, 380, 40)
            btnReadme.SetBounds(154, 194, 80, 25)
            btnAgain.SetBounds(240, 194, 90, 25)
            btnCancel.SetBounds(336, 194, 70, 25)
            Me.Controls.AddRange(New Control() {picNew, lblText, btnReadme, btnAgain, btnCancel})
            ' No AcceptButton is set, so no button is the default for Enter; Escape still cancels.
            Me.CancelButton = btnCancel
        End Sub

        Public Property Session As CSession

        Public Property FOXImage128x128 As Image
            Get
                Return picNew.Image
            End Get
            Set(value As Image)
                picNew.Image = value
            End Set
        End Property

    End Class

End Namespace
