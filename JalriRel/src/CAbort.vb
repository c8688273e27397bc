Option Strict On
Option Explicit On

''' <summary>
''' The abort state of one execution run, shared by the executor, the targets and the token
''' engine. AbortScript records why the run stops; ScriptError holds where the error happened.
''' </summary>
<ComClass()>
Public Class CAbort

    Private mblnAborted As Boolean
    Private mvenmAbortCondition As GalvoTra.genmAbortCondition
    Private mobjScriptError As CScriptError

    Public Sub New()
        mobjScriptError = New CScriptError
    End Sub

    Public ReadOnly Property Aborted() As Boolean
        Get
            Return mblnAborted
        End Get
    End Property

    Public ReadOnly Property AbortCondition() As GalvoTra.genmAbortCondition
        Get
            Return mvenmAbortCondition
        End Get
    End Property

    Public Property ScriptError() As CScriptError
        Get
            Return mobjScriptError
        End Get
        Set(ByVal Value As CScriptError)
            mobjScriptError = Value
        End Set
    End Property

    Public Sub AbortScript(ByVal venmAbortCondition As GalvoTra.genmAbortCondition)
        mblnAborted = True
        mvenmAbortCondition = venmAbortCondition
    End Sub

End Class
