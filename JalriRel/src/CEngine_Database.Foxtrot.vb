Option Explicit On

Imports GalvoTra

Partial Public Class CEngine_Database

    ''' <summary>Goes to a record of the open data source (the main window's "go to record").</summary>
    Public Sub MoveTo(ByVal intIndex As Integer, ByVal blnRaiseEvents As Boolean, ByVal blnReserved As Boolean)
        MoveTo(intIndex, blnRaiseEvents)
    End Sub

End Class
