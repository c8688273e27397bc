Namespace Global.FTGraphics

    ''' <summary>
    ''' The program's named icons (menu and window icons such as "GENERIC_OPEN" or "IMAGE_VIEWER").
    ''' The icon artwork is not part of the sources, so each name gets a blank 16 x 16 placeholder
    ''' icon, made once and handed out again on later calls for the same name.
    ''' </summary>
    Public Class CIcons

        Private mcolIcons As New Dictionary(Of String, Icon)(StringComparer.OrdinalIgnoreCase)

        Public Function GetIcon(ByVal strIconName As String) As Icon
            Dim objIcon As Icon = Nothing

            If Not mcolIcons.TryGetValue(strIconName, objIcon) Then
                Using objBitmap As New Bitmap(16, 16)
                    objIcon = Icon.FromHandle(objBitmap.GetHicon())
                End Using
                mcolIcons.Add(strIconName, objIcon)
            End If

            Return objIcon
        End Function

    End Class

End Namespace
