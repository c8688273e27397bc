Option Strict On
Option Explicit On

''' <summary>
''' The abort state of one execution run, shared by the executor, the targets and the token
''' engine. AbortScript records why the run stops and raises ScriptAborted; ScriptError holds where
''' the error happened. Reset clears both for the next run.
''' </summary>
<ComClass()>
Public Class CAbort

    Public Event ScriptAborted(ByVal venmAbortCondition As GalvoTra.genmAbortCondition)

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
        RaiseEvent ScriptAborted(venmAbortCondition)
    End Sub

    Public Sub Reset()
        mblnAborted = False
        mvenmAbortCondition = CType(0, GalvoTra.genmAbortCondition)
        If mobjScriptError IsNot Nothing Then mobjScriptError.ClearErrorInfo()
    End Sub

End Class
