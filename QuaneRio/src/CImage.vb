''' <summary>
''' One picture held by the image viewer: the image currently shown, or a snapshot kept on the
''' undo or redo stack (CImages).
''' </summary>
Public Class CImage

    Private mobjImage As Image

    Public Property Image() As Image
        Get
            Return mobjImage
        End Get
        Set(ByVal value As Image)
            mobjImage = value
        End Set
    End Property

End Class
