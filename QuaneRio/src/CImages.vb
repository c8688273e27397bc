''' <summary>
''' A last-in, first-out stack of CImage snapshots: the image viewer's undo and redo histories.
''' </summary>
Public Class CImages
    Inherits FTCollection.CGeneric_Collection

    ''' <summary>
    ''' Puts objImage on top of the stack.
    ''' </summary>
    Public Sub Push(ByVal objImage As CImage)
        MyBase.Add(objImage)
    End Sub

    ''' <summary>
    ''' Takes the top snapshot off the stack and returns it; Nothing when the stack is empty.
    ''' </summary>
    Public Function Pop() As CImage
        Dim objImage As CImage = Nothing

        If MyBase.Count > 0 Then
            objImage = CType(MyBase.ItemByIndex(MyBase.Count), CImage)
            MyBase.RemoveAt(MyBase.Count)
        End If

        Return objImage
    End Function

End Class
