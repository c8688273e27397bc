Option Explicit On

Imports FOXSession

Namespace Global.FOXControls

    ''' <summary>
    ''' Opens a data file as the run's data source (Session.DataEng): a database file's table (the
    ''' user picks one when the file holds several). Used by the items view's "open data" and by a
    ''' file dropped on the main window. Problems are reported through SessionError.
    ''' </summary>
    Public Class CImport

        Public Event SessionError(ByVal strMsg As String, ByRef strMsgTitle As String, ByVal intErrNum As Integer, ByVal intFlags As Integer)

        Public Property Session As CSession
        Public Property DataEng As JalriRel.CEngine_Database
        Public Property CurrentUser As JalriRel.CUser
        Public Property Diag As CDiag
        Public Property DemoMode As Boolean
        Public Property StayOnTop As Boolean

        ''' <summary>Opens the file's table (strTable, or asking which when there are several). False when nothing was opened.</summary>
        Public Function OpenDatabase(ByVal strFullPath As String, ByVal objOwner As IWin32Window, Optional ByVal strTable As String = "") As Boolean
            Dim lstTables As New List(Of String)

            If DataEng Is Nothing AndAlso Session IsNot Nothing Then DataEng = Session.DataEng
            If DataEng Is Nothing Then Return False
            If Not System.IO.File.Exists(strFullPath) Then
                Call ReportError("The data file could not be found:" & vbCrLf & strFullPath)
                Return False
            End If

            Select Case System.IO.Path.GetExtension(strFullPath).ToLower
                Case ".mdb", ".accdb", ".fsp"
                Case Else
                    Call ReportError("This kind of data file cannot be opened here:" & vbCrLf & strFullPath)
                    Return False
            End Select

            Try
                Dim objDb As DAO.Database = New DAO.DBEngine().OpenDatabase(strFullPath)
                For Each objTable As DAO.TableDef In objDb.TableDefs
                    If Not objTable.Name.StartsWith("MSys", StringComparison.OrdinalIgnoreCase) Then lstTables.Add(objTable.Name)
                Next
                objDb.Close()
            Catch ex As Exception
                Call ReportError("The data file could not be read: " & ex.Message)
                Return False
            End Try

            If lstTables.Count = 0 Then
                Call ReportError("The data file holds no table.")
                Return False
            ElseIf strTable <> "" Then
                ' The caller names the table (an Open Data action).
            ElseIf lstTables.Count = 1 Then
                strTable = lstTables(0)
            ElseIf Not ChooseFrom(objOwner, "Open data", "Which table?", lstTables, strTable) Then
                Return False
            End If

            If DataEng.SessionSettings Is Nothing AndAlso Session IsNot Nothing Then DataEng.SessionSettings = Session.SessionSettings
            If DataEng.Diagnostics Is Nothing Then DataEng.Diagnostics = Diag
            If DataEng.IsOpen Then DataEng.CloseDatabase(True)
            ' The engine takes a file path as the program gives it, with Windows separators.
            DataEng.GetDatabase(strFullPath.Replace("/", "\") & "!" & strTable, FOXEnum.genmDataSourceType.gintACCESS_2000)
            If Not DataEng.IsOpen Then
                Call ReportError("The table """ & strTable & """ could not be opened.")
                Return False
            End If
            DataEng.MoveFirst(True)
            Return True
        End Function

        Private Sub ReportError(ByVal strMsg As String)
            Dim strTitle As String = "Open data"
            If Diag IsNot Nothing AndAlso Diag.IsTraceOn Then Diag.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), strMsg, 0, 0, True)
            RaiseEvent SessionError(strMsg, strTitle, 0, 0)
        End Sub

    End Class

End Namespace
