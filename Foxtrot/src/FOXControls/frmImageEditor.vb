Option Explicit On

Imports FOXSession

Namespace Global.FOXControls

    ''' <summary>The part of an image editor window the image target is handed (Target_Images.Image*PictureBoxHelper).</summary>
    Public Class CImageEditorHelper
        Private ReadOnly mobjPictureBox As PictureBox

        Public Sub New(ByVal objPictureBox As PictureBox)
            mobjPictureBox = objPictureBox
        End Sub

        Public ReadOnly Property PictureBox As PictureBox
            Get
                Return mobjPictureBox
            End Get
        End Property

        ''' <summary>Shows an image (Nothing clears the window).</summary>
        Public Sub ShowImage(ByVal objImage As Image)
            Dim objOld As Image = mobjPictureBox.Image
            mobjPictureBox.Image = If(objImage Is Nothing, Nothing, CType(objImage.Clone(), Image))
            If objOld IsNot Nothing Then objOld.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' The image windows: the image editor and the image preview show the image the botflow has
    ''' open (Session.Target.Target_Images hands it to their EditorHelper); the photo editor takes a
    ''' picture of the screen for the user to see.
    ''' </summary>
    Public Class frmImageEditor
        Inherits Form

        Public Enum menmImageEditorMode
            genmImageEditorMode_Editor = 0
            genmImageEditorMode_Preview = 1
            TakeScreenShot = 2
        End Enum

        Private ReadOnly picImage As New PictureBox With {.Name = "picImage", .Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.Zoom, .BackColor = Color.White}
        Private ReadOnly mobjHelper As CImageEditorHelper
        Private WithEvents btnClose As New Button
        Private mobjSession As CSession
        Private menmMode As menmImageEditorMode = menmImageEditorMode.genmImageEditorMode_Editor

        Public Sub New()
            mobjHelper = New CImageEditorHelper(picImage)
            Me.Text = "Image"
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.ClientSize = New Size(640, 480)
            btnClose.Name = "btnClose"
            btnClose.Text = "Close"
            btnClose.Dock = DockStyle.Bottom
            Me.Controls.Add(picImage)
            Me.Controls.Add(btnClose)
        End Sub

        Public Property Session As CSession
            Get
                Return mobjSession
            End Get
            Set(value As CSession)
                mobjSession = value
            End Set
        End Property

        Public Property Mode As menmImageEditorMode
            Get
                Return menmMode
            End Get
            Set(value As menmImageEditorMode)
                menmMode = value
                Select Case value
                    Case menmImageEditorMode.genmImageEditorMode_Preview : Me.Text = "Image preview"
                    Case menmImageEditorMode.TakeScreenShot : Me.Text = "Screen"
                    Case Else : Me.Text = "Image editor"
                End Select
            End Set
        End Property

        Public ReadOnly Property EditorHelper As CImageEditorHelper
            Get
                Return mobjHelper
            End Get
        End Property

        Public ReadOnly Property MyPicturebox As PictureBox
            Get
                Return picImage
            End Get
        End Property

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            Call ShowCurrentImage()
        End Sub

        ''' <summary>
        ''' The photo editor shows a picture of the screen; the editor and the preview show the image
        ''' the botflow has open, which the image target hands their helper (Target_Images).
        ''' </summary>
        Public Sub ShowCurrentImage()
            If menmMode <> menmImageEditorMode.TakeScreenShot Then Exit Sub
            Dim rectScreen As Rectangle = Screen.PrimaryScreen.Bounds
            Dim objShot As New Bitmap(rectScreen.Width, rectScreen.Height)
            Using objGraphics As Graphics = Graphics.FromImage(objShot)
                objGraphics.CopyFromScreen(rectScreen.Location, Point.Empty, rectScreen.Size)
            End Using
            mobjHelper.ShowImage(objShot)
            objShot.Dispose()
        End Sub

        Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
            Me.Close()
        End Sub

    End Class

End Namespace
