Option Explicit On

' PENDING (issue 12): the session members the main form calls that belong to targeting. Declared so
' that 016 compiles; they do nothing yet.

Namespace Global.FOXSession

    Partial Public Class CSession

        ''' <summary>Pending (issue 12): looks for running browsers, emulators, workbooks and PDFs.</summary>
        Public Sub DetectRunningAppsForSupportedTechnologies()
        End Sub

        ''' <summary>Pending (issue 12).</summary>
        Public Sub UpdateSelectorIcon()
        End Sub

    End Class

End Namespace
