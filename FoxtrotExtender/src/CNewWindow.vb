''' <summary>
''' Pairs a diagnostics object with a window handle in one COM-visible object, filled either through
''' the two read-write properties or at once through the two-argument constructor.
''' </summary>
<ComClass()>
Public Class CNewWindow

    Private mobjDiagnostics As EvlaRo.CDiag
    Private mhwndNewWindow As IntPtr

    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Return mobjDiagnostics

        End Get
        Set(ByVal Value As EvlaRo.CDiag)
            mobjDiagnostics = Value

        End Set
    End Property
    Public Property NewWindowHandle() As IntPtr
        Get
            Return mhwndNewWindow

        End Get
        Set(ByVal Value As IntPtr)
            mhwndNewWindow = Value

        End Set
    End Property

    ''' <summary>
    ''' COM creation goes through this parameterless constructor, so both fields keep their
    ''' defaults, Nothing and IntPtr.Zero, until the properties are set.
    ''' </summary>
    Public Sub New()


    End Sub

    ''' <summary>
    ''' Fills both fields in one step, the same as setting Diagnostics and then NewWindowHandle.
    ''' </summary>
    Public Sub New(ByRef objDiagnostics As EvlaRo.CDiag, hwndNewWindow As IntPtr)
        '-----------------------------------------------------
        'PARAMETERS:     objDiagnostics - Diagnostics Object
        '                hwndNewWindow - current focus
        'RETURNS:        NA
        'DESCRIPTION:    creates object and applies property values
        '-----------------------------------------------------

        Try

            '@property value --> object
            mobjDiagnostics = objDiagnostics

            '@property value --> IntPtr
            mhwndNewWindow = hwndNewWindow

        Catch ex As Exception

        End Try

    End Sub

End Class
