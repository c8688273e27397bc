''' <summary>
''' Template for class to be added.
''' </summary>
<ComClass()>
Public Class CTemplate_Object
    Private mobjDiagnostics As EvlaRo.CDiag

    ''' <summary>
    ''' Only stores the diagnostics object; nothing in this class reads it.
    ''' </summary>
    Public Property Diagnostics As EvlaRo.CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(value As EvlaRo.CDiag)
            mobjDiagnostics = value
        End Set
    End Property
End Class
