Option Strict Off
Option Explicit On
Imports GalvoTra
<ComClass()> _
Public Class CNewWindow
	
	' A creatable COM class must have a Public Sub New() 
	' with no parameters, otherwise, the class will not be 
	' registered in the COM registry and cannot be created 
	' via CreateObject.
	Public Sub New()
		MyBase.New()
	End Sub

    ''' <summary>
    ''' The constructor never reassigns objDiagnostics, so ByRef leaves the caller's variable
    ''' unchanged.
    ''' </summary>
    Public Sub New(ByRef objDiagnostics As EvlaRo.CDiag, ByVal hwndNewWindow As IntPtr)
        Try
            mobjDiagnostics = objDiagnostics
            mhwndNewWindow = hwndNewWindow
        Catch ex As Exception

        End Try
    End Sub

    Private mobjDiagnostics As EvlaRo.CDiag
    ''' <summary>
    ''' Only stored and returned. This class never validates or closes the window handle, and it
    ''' stays IntPtr.Zero after the parameterless constructor.
    ''' </summary>
    Private mhwndNewWindow As IntPtr

    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(ByVal Value As EvlaRo.CDiag)
            mobjDiagnostics = Value
        End Set
    End Property
    Public Property NewWindowHandle() As IntPtr
        Get
            NewWindowHandle = mhwndNewWindow
        End Get
        Set(ByVal Value As IntPtr)
            mhwndNewWindow = Value
        End Set
    End Property
End Class
