Option Explicit On

Imports System.Reflection

Namespace Global.FOXSession

    Partial Public Class CRun

        ''' <summary>Runs the data, lists, files, processes and workstation actions. Nothing when the kind is not one of them.</summary>
        Private Function DispatchGeneralAction(ByVal objAction As FTScriptProject.CAction, ByVal objTask As FTScriptProject.CTask, ByVal intLine As Integer,
                                              ByRef intJumpTo As Integer, ByRef blnStackChanged As Boolean, ByRef strError As String) As Boolean?
            Return Nothing
        End Function

    End Class

End Namespace
