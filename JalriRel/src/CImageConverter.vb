Option Strict On
Option Explicit On

Imports System.Drawing

''' <summary>
''' Converts between .NET images and the OLE picture (stdole.StdPicture) that COM callers and the
''' stored image properties use. The picture carries an HBITMAP handle, as Bitmap.GetHbitmap gives
''' and Image.FromHbitmap reads.
''' </summary>
<ComClass()>
Public Class CImageConverter

    Public Sub New()
    End Sub

    ''' <summary>Nothing in, Nothing out.</summary>
    Public Function ImageToStdPicture(ByVal objImage As Image) As stdole.StdPicture
        If objImage Is Nothing Then Return Nothing

        Dim objPicture As New stdole.StdPicture
        Using objBitmap As New Bitmap(objImage)
            objPicture.Handle = objBitmap.GetHbitmap().ToInt64()
        End Using
        Return objPicture
    End Function

    ''' <summary>Nothing, or a picture without a bitmap, gives Nothing.</summary>
    Public Function StdPictureToImage(ByVal objPicture As stdole.StdPicture) As Image
        If objPicture Is Nothing OrElse objPicture.Handle = 0 Then Return Nothing
        Return Image.FromHbitmap(New IntPtr(objPicture.Handle))
    End Function

End Class
