Option Explicit On

Imports System.Reflection

Namespace Global.FOXSession

    Partial Public Class CRun

        ''' <summary>Runs the feedback, email, programming, error, Foxtrot and diagnostics actions. Nothing when the kind is not one of them.</summary>
        Private Function DispatchFeedbackAction(ByVal objAction As FTScriptProject.CAction, ByVal objTask As FTScriptProject.CTask, ByVal intLine As Integer,
                                              ByRef intJumpTo As Integer, ByRef blnStackChanged As Boolean, ByRef strError As String) As Boolean?
            Return Nothing
        End Function

    End Class

End Namespace
