Option Explicit On

Imports System.Windows.Forms

Namespace FTWin32
Partial Public Class CWin32Helper

    ''' <summary>
    ''' PromptForOpenFileName with a twelfth argument, as the main window (016) calls it: whether
    ''' the dialog shows its "open as read-only" check box. Otherwise as the eleven-argument form
    ''' (False when cancelled; strReturnedFullPath, intFileFilterIndex filled on OK).
    ''' </summary>
    Public Function PromptForOpenFileName(ByVal intOwnerHandle As Integer, ByVal strDlgBoxTitle As String, ByVal strInitialDirectory As String,
                                          ByVal strFileFilter As String, ByRef strReturnedFullPath As String, ByVal strGuaranteedFileExt As String,
                                          ByVal blnCheckFileExists As Boolean, ByVal blnCheckPathExists As Boolean, ByVal intPrefsFilterIndex As Integer,
                                          ByRef intFileFilterIndex As Integer, ByRef strDefaultFileName As String, ByVal blnShowReadOnly As Boolean) As Boolean
        Dim lResult As DialogResult
        Dim nw As NativeWindow = Nothing

        If Not blnShowReadOnly Then
            Return PromptForOpenFileName(intOwnerHandle, strDlgBoxTitle, strInitialDirectory, strFileFilter, strReturnedFullPath,
                                         strGuaranteedFileExt, blnCheckFileExists, blnCheckPathExists, intPrefsFilterIndex,
                                         intFileFilterIndex, strDefaultFileName)
        End If

        Try
            Using dlg As New OpenFileDialog
                If strFileFilter = "" Then strFileFilter = "All Files (*.*)|*.*"
                dlg.Title = strDlgBoxTitle
                dlg.InitialDirectory = strInitialDirectory
                dlg.Filter = strFileFilter
                dlg.FilterIndex = intPrefsFilterIndex
                dlg.CheckFileExists = blnCheckFileExists
                dlg.CheckPathExists = blnCheckPathExists
                dlg.FileName = strDefaultFileName
                dlg.ShowReadOnly = True
                If intOwnerHandle <> 0 Then
                    nw = New NativeWindow
                    nw.AssignHandle(New IntPtr(intOwnerHandle))
                    lResult = dlg.ShowDialog(nw)
                    nw.ReleaseHandle()
                Else
                    lResult = dlg.ShowDialog()
                End If
                If lResult <> DialogResult.OK OrElse dlg.FileName = "" Then Return False
                strReturnedFullPath = dlg.FileName
                intFileFilterIndex = dlg.FilterIndex
                If strGuaranteedFileExt <> "" AndAlso
                   UCase(Right(strReturnedFullPath, strGuaranteedFileExt.Length)) <> UCase(strGuaranteedFileExt) Then
                    strReturnedFullPath &= strGuaranteedFileExt
                End If
                Return True
            End Using
        Catch ex As Exception
            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, ex.Message)
            End If
            Return False
        End Try
    End Function

End Class
End Namespace
