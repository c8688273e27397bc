''' <summary>
''' Shows the data import wizard modally, owned by the window whose integer handle is passed, and
''' returns True only when the wizard reports a successful import.
''' </summary>
Public Class CEngine_DataImport

    ' 08/27/2012 - LIVE-3447, LIVE-3292
    Public Function ShowDataImportWizard(ByVal intParentWindowHandle As Integer, ByRef strOutputFilePath As String) As Boolean
        Dim objWizard As frmDataImportWizard = Nothing

        On Error GoTo L0

        ShowDataImportWizard = False

        objWizard = New frmDataImportWizard

        With objWizard
            .ShowDialog(New CGeneric_Convert_IWin32WindowFromInt(intParentWindowHandle))

            If .ImportSuccessful Then
                ShowDataImportWizard = True
            End If
        End With

        ' Errors here are ignored, so a failed Close still lets Dispose run.
        On Error Resume Next

        If objWizard IsNot Nothing Then
            objWizard.Close()
            objWizard.Dispose()
            objWizard = Nothing
        End If

        Exit Function

L0:
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description

        ' Resume Next continues after the failing line, so the cleanup still runs.
        Resume Next
    End Function
End Class
