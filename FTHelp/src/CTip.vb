Option Strict On
Option Explicit On

Imports GalvoTra

''' <summary>
''' One tip of the day: its type (which group it belongs to) and its text, which may carry
''' &lt;b&gt; and &lt;i&gt; tags.
''' </summary>
<ComClass()> _
Public Class CTip

    Private mvenmTipType As genmTipType
    Private mstrTipText As String = String.Empty

    Public Property TipType() As genmTipType
        Get
            Return mvenmTipType
        End Get
        Set(value As genmTipType)
            mvenmTipType = value
        End Set
    End Property

    Public Property TipText() As String
        Get
            Return mstrTipText
        End Get
        Set(value As String)
            mstrTipText = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

End Class
