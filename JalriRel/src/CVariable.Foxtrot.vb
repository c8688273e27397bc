Option Explicit On

Imports GalvoTra

Partial Public Class CVariable

    ''' <summary>The variable's value (the main window reads it with an argument).</summary>
    Public ReadOnly Property Value(ByVal blnReserved As Boolean) As Object
        Get
            Return Value
        End Get
    End Property

End Class
