' Holds one diagnostics object that callers set and read through the Diagnostics property; the
' constructor only calls the base constructor, so the field stays Nothing until set.
Option Explicit On
Option Strict On

<ComClass()> _
Partial Public Class CTemplate_Object

#Region "Class-level variables"

    'Object variables.
    Private mobjDiagnostics As EvlaRo.CDiag

    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(ByVal value As EvlaRo.CDiag)
            mobjDiagnostics = value
        End Set
    End Property

#End Region

#Region "Constructors & destructors"

    Public Sub New()
        MyBase.New()

    End Sub

#End Region

End Class
