''' <summary>
''' Shows a diagnostics window with two grids. One holds a trace log taken from a shared
''' EvlaRo.CDiag object, and the other lists the CPanel button windows in a CPanels collection.
''' Callers supply both through the Diagnostics and FoxtrotXButtons properties. The Load handler
''' then builds each grid's columns once and fills the rows, and later refreshes rebuild those rows.
''' The trace buttons switch tracing on the shared diagnostics object, and both save buttons open
''' one save dialog whose FileOk handler picks the writer by the selected tab. Most methods catch
''' their own errors and log them only while tracing is on.
''' </summary>
Public Class frmDiagnostics

    ''' <summary>
    ''' Starts Foxtrot for the Show Foxtrot button and receives the same diagnostics object and tray
    ''' icon that are given to this form.
    ''' </summary>
    Private mobjHelper As CHelper
    ''' <summary>
    ''' Stays Nothing until the Diagnostics property is set. Many handlers dereference it directly,
    ''' so before that they throw into their own catch blocks.
    ''' </summary>
    Private mobjDiagnostics As EvlaRo.CDiag = Nothing
    ''' <summary>
    ''' The button panels listed on the Buttons tab, supplied through the FoxtrotXButtons property
    ''' and read on each refresh.
    ''' </summary>
    Private mobjFoxtrotXButtons As CPanels

    ''' <summary>
    ''' One indent step for trace details: five spaces per IndentLev, so level 2 puts ten spaces
    ''' before the detail text.
    ''' </summary>
    Const mstrSPACE_INDENT As String = "     "
    ''' <summary>
    ''' Supplies the starting folder for the save dialog.
    ''' </summary>
    Private mobjFTWin32 As FTWin32.CWin32Helper

#Region "Form Level Functions/Subs"
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.mobjFTWin32 = New FTWin32.CWin32Helper
        Me.mobjHelper = New CHelper

        ' The tab control and both grids are anchored on all four sides so they stretch with the
        ' form. The command buttons are pinned to a top or bottom corner so they keep their place
        ' on resize.
        Me.tabctlDiagnostics.Anchor = CType(AnchorStyles.Bottom Or AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Left, AnchorStyles)
        Me.cmdClose.Anchor = CType(AnchorStyles.Bottom Or AnchorStyles.Right, AnchorStyles)
        Me.cmdClose.Text = "Close"
        Me.tabTrace.Text = "Trace"
        Me.cmdStartStopTrace.Anchor = CType(AnchorStyles.Left Or AnchorStyles.Top, AnchorStyles)
        Me.cmdStartStopTrace.Text = "Start Trace"
        Me.cmdClearTrace.Anchor = CType(AnchorStyles.Left Or AnchorStyles.Top, AnchorStyles)
        Me.cmdClearTrace.Text = "Clear Trace"
        Me.cmdSaveTrace.Anchor = CType(AnchorStyles.Right Or AnchorStyles.Top, AnchorStyles)
        Me.cmdSaveTrace.Text = "Save Trace Log"
        Me.gridTrace.Anchor = CType(AnchorStyles.Bottom Or AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Left, AnchorStyles)
        Me.tabFTXButtons.Text = "Buttons"
        Me.cmdSaveButtons.Anchor = CType(AnchorStyles.Right Or AnchorStyles.Top, AnchorStyles)
        Me.cmdSaveButtons.Text = "Save Button Info"
        Me.gridFTXButtons.Anchor = CType(AnchorStyles.Bottom Or AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Left, AnchorStyles)

    End Sub

    Private Sub frmDiagnostics_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Lets pending window messages run before the grids are built.
            Windows.Forms.Application.DoEvents()

            ' Both grids are filled from whatever Diagnostics and FoxtrotXButtons hold at load
            ' time. If either is still Nothing, its fill throws and is caught, and the grid stays
            ' empty.
            Me.InitializeGrid_Trace()
            Me.InitializeGrid_Buttons()

            Me.cmdShowFoxtrotOne.Text = "Show Foxtrot"

        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmDiagnostics_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            ' The diagnostics object is shared with mobjHelper, so closing the window stops
            ' tracing for it and discards all collected trace items.
            Me.mobjDiagnostics.IsTraceOn = False
            Me.mobjDiagnostics.Clear()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns the text shown in the Timestamp columns, or an empty string if formatting fails. In
    ''' this custom format, "/" and ":" are replaced by the current culture's date and time
    ''' separators.
    ''' </summary>
    Private Function FormatDateTimeStampForOutput(ByVal datTimeStamp As Date) As String
        Dim strReturn As String

        Try

            ' Hours, minutes and seconds are not zero-padded. Milliseconds are padded to three
            ' digits, so 7 ms shows as ".007" and 70 ms as ".070".
            strReturn = datTimeStamp.ToString("M/dd/yy  H:m:s.") & datTimeStamp.Millisecond.ToString("000")

        Catch ex As Exception
            ' Error handling used throughout: the exception text is logged against the current
            ' method only when a diagnostics object exists and tracing is on. Otherwise the error
            ' is dropped and the caller carries on.
            If (Not IsNothing(Me.mobjDiagnostics)) Then
                If Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
                End If
            End If
            strReturn = String.Empty
        End Try


        Return strReturn
    End Function
    Private Sub InitializeGrid_Trace()
        Try
            Windows.Forms.Application.DoEvents()

            With Me.gridTrace
                ' Existing rows are removed before UpdateGrid_Trace appends, so a fresh load
                ' starts from an empty grid.
                .Rows.Clear()
                .RowsDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft

                ' Columns are added only on the first call, so running this again does not
                ' duplicate them. UpdateGrid_Trace addresses cells by these column names, so
                ' renaming one here breaks the fill.
                If (.Columns.Count = 0) Then
                    .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
                    .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.[False]

                    .Columns.Add("Linenumber", "")           'col 0
                    .Columns.Add("Timestamp", "Timestamp")      'col 1
                    .Columns.Add("Module", "Module")       'col 2
                    .Columns.Add("Procedure", "Procedure")    'col 3
                    .Columns.Add("Details", "Details")      'col 4

                    .Columns("Linenumber").Width = 50
                    .Columns("Timestamp").Width = 130

                    ' Details takes whatever width is left, because it holds the longest text.
                    .Columns("Details").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                End If

                Me.UpdateGrid_Trace()

            End With
        Catch ex As Exception
            If (Not IsNothing(Me.mobjDiagnostics)) Then
                If Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
                End If
            End If
        End Try

    End Sub
    Private Sub InitializeGrid_Buttons()
        Try
            Windows.Forms.Application.DoEvents()

            ' Column names, not header texts, become the header row when this grid is saved by
            ' SaveGridInfo.
            With Me.gridFTXButtons
                .Rows.Clear()
                .RowsDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
                .AllowUserToResizeColumns = True
                .AllowUserToResizeRows = False

                ' As with the trace grid, columns are created once; UpdateGrid_Buttons looks cells
                ' up by these names.
                If (.Columns.Count = 0) Then
                    .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
                    .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.[False]

                    .Columns.Add("Linenumber", "")           'col 0
                    .Columns.Add("Timestamp", "Timestamp")      'col 1
                    .Columns.Add("TargetHandle", "Target Handle")       'col 2
                    .Columns.Add("TargetCaption", "Target Caption")    'col 3
                    .Columns.Add("ButtonHandle", "Button Handle")      'col 4
                    .Columns.Add("ButtonCaption", "Button Caption")      'col 5

                    .Columns("Linenumber").Width = 50
                    .Columns("Timestamp").Width = 130

                    .Columns("ButtonCaption").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                End If

                Me.UpdateGrid_Buttons()

            End With


        Catch ex As Exception
            If (Not IsNothing(Me.mobjDiagnostics)) Then
                If Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
                End If
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Only shows the dialog. The file is written by SaveFileDialog1_FileOk, which chooses trace or
    ''' button output by the selected tab, so both save buttons share this routine.
    ''' </summary>
    Private Sub PromptForSavePath()
        Dim strSavePath As String = String.Empty

        Try
            With Me.SaveFileDialog1
                .InitialDirectory = Me.mobjFTWin32.GetWritableOutputPath
                ' The filter only offers the extension; the content written does not depend on
                ' which entry is picked.
                .Filter = "Text Files (*.txt)|*.txt|CSV(Comma delimited) (*.csv)|*.csv"
                .FileName = String.Empty
                .ShowDialog()
            End With

        Catch ex As Exception
            If (Not IsNothing(Me.mobjDiagnostics)) Then
                If Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
                End If
            End If
        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Writes the grid as delimited text: a header row of column names, then one row per grid row
    ''' with every value quoted.
    ''' </summary>
    Private Function SaveGridInfo(ByVal strFilePath As String, ByRef gridTarget As DataGridView) As Boolean
        Dim strHeader_Row As String = String.Empty
        Dim strTemp As String = String.Empty
        Dim strTemp2 As String = String.Empty
        Dim objTextWriter As IO.StreamWriter = Nothing

        Try
            objTextWriter = New IO.StreamWriter(strFilePath)

            'write header row
            strHeader_Row = ""
            For Each dgCol As DataGridViewColumn In gridTarget.Columns
                ' Each name is prefixed with ", ", and Substring(2) then drops the first prefix.
                ' For example, columns A and B give ", A, B", then "A, B". With no columns,
                ' Substring throws and the catch logs it.
                strHeader_Row = strHeader_Row & ", " & dgCol.Name
            Next
            strHeader_Row = strHeader_Row.Substring(2)
            objTextWriter.WriteLine(strHeader_Row)

            'Now write data rows
            For Each dgRow As DataGridViewRow In gridTarget.Rows
                For Each dgCol As DataGridViewColumn In gridTarget.Columns
                    ' Empty and DBNull cells become an empty quoted field, "".
                    If dgRow.Cells(dgCol.Name).Value IsNot Nothing AndAlso (TypeOf dgRow.Cells(dgCol.Name).Value Is DBNull) = False Then
                        strTemp = (dgRow.Cells(dgCol.Name).Value).ToString
                    Else
                        strTemp = ""
                    End If

                    ' Embedded quotes are doubled, so the value He said "hi" is written as "He
                    ' said ""hi""",. The comma after each field is what the Remove below trims
                    ' from the last one.
                    strTemp2 = strTemp2 & """" & strTemp.Replace("""", """""") & ""","
                Next

                'kill extra comma at end of string
                strTemp2 = strTemp2.Remove(strTemp2.Length - 1, 1)
                objTextWriter.WriteLine(strTemp2)

                'reset variable
                strTemp2 = ""
            Next

            objTextWriter.Close()

        Catch ex As Exception
            If (Not IsNothing(Me.mobjDiagnostics)) Then
                If Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
                End If
            End If
        Finally
            ' The writer is closed here as well so the file is released even when an exception
            ' skips the Close above.
            strHeader_Row = Nothing
            strTemp = Nothing
            strTemp2 = Nothing
            If objTextWriter IsNot Nothing Then
                objTextWriter.Close()
            End If
            objTextWriter = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds the Buttons grid from the current panel collection. If FoxtrotXButtons was never
    ''' set, the loop throws and the catch handles it.
    ''' </summary>
    Private Sub UpdateGrid_Buttons()
        Dim lngRowIndex As Integer = 0
        Dim objDataGridRow As DataGridViewRow

        Try
            Windows.Forms.Application.DoEvents()

            'We assume the grid has already been initialized
            Me.gridFTXButtons.Rows.Clear()


            For Each objFTXPanel As CPanel In Me.mobjFoxtrotXButtons
                lngRowIndex = Me.gridFTXButtons.Rows.Add()
                objDataGridRow = Me.gridFTXButtons.Rows(lngRowIndex)
                With objDataGridRow
                    ' Line numbers here are the grid's own row indexes, starting at 0, unlike the
                    ' trace grid, which shows each item's LineNumber.
                    .Cells("Linenumber").Value = lngRowIndex
                    .Cells("Timestamp").Value = Me.FormatDateTimeStampForOutput(objFTXPanel.FTX_Form_CreatedTime)
                    ' Handles are shown in hexadecimal without a prefix; a handle of 1234 shows as
                    ' 4D2.
                    .Cells("TargetHandle").Value = Hex(objFTXPanel.FTX_TargetAppHandle)
                    ' The target caption is read from the window when the grid is refreshed, not
                    ' stored in the panel.
                    .Cells("TargetCaption").Value = Get_WindowText(New IntPtr(objFTXPanel.FTX_TargetAppHandle))
                    .Cells("ButtonHandle").Value = Hex(objFTXPanel.PanelForm.Handle.ToInt32)
                    .Cells("ButtonCaption").Value = objFTXPanel.FTX_PkgBtn.ButtonText
                End With
            Next

        Catch ex As Exception
            If (Not IsNothing(Me.mobjDiagnostics)) Then
                If Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
                End If
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Appends one row per trace item to the rows already in the grid. It does not clear the grid
    ''' first; InitializeGrid_Trace does that before its call.
    ''' </summary>
    Private Sub UpdateGrid_Trace()
        Dim lngRowIndex As Integer = 0
        Dim objDataGridRow As DataGridViewRow
        Dim strIndent As String = String.Empty
        Dim intIndentLoop As Integer = 0

        Try
            Windows.Forms.Application.DoEvents()

            'We assume the grid has already been initialized

            For Each objTraceItem As EvlaRo.CDiagTraceItem In Me.mobjDiagnostics.TraceItems
                strIndent = ""
                ' A zero IndentLev runs no iterations and leaves the detail unindented.
                For intIndentLoop = 1 To objTraceItem.IndentLev
                    strIndent = strIndent & mstrSPACE_INDENT
                Next

                lngRowIndex = Me.gridTrace.Rows.Add()
                objDataGridRow = Me.gridTrace.Rows(lngRowIndex)
                With objDataGridRow
                    .Cells("Linenumber").Value = objTraceItem.LineNumber
                    .Cells("Timestamp").Value = Me.FormatDateTimeStampForOutput(objTraceItem.TimeStamp)
                    .Cells("Module").Value = objTraceItem.ModuleName
                    .Cells("Procedure").Value = objTraceItem.ProcedureName
                    .Cells("Details").Value = strIndent & objTraceItem.Detail
                End With

            Next

        Catch ex As Exception
            If (Not IsNothing(Me.mobjDiagnostics)) Then
                If Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
                End If
            End If
        End Try

    End Sub

#End Region
#Region "Form Control Events"
    Private Sub cmdClearTrace_Click(sender As Object, e As EventArgs) Handles cmdClearTrace.Click
        Try
            ' Only the grid rows are removed. The items held by the diagnostics object stay, and a
            ' trace save writes from that object rather than from this grid.
            Me.gridTrace.Rows.Clear()

        Catch ex As Exception
            If (Not IsNothing(Me.mobjDiagnostics)) Then
                If Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
                End If
            End If
        End Try

    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Try
            Me.Close()

        Catch ex As Exception
            If (Not IsNothing(Me.mobjDiagnostics)) Then
                If Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
                End If
            End If
        End Try
    End Sub

    Private Sub cmdRefreshButtons_Click(sender As Object, e As EventArgs) Handles cmdRefreshButtons.Click
        Try
            ' Re-reads the panel collection so panels created or closed since the last fill are
            ' reflected.
            Me.UpdateGrid_Buttons()

        Catch ex As Exception
            If (Not IsNothing(Me.mobjDiagnostics)) Then
                If Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
                End If
            End If
        End Try

    End Sub

    Private Sub cmdSaveTrace_Click(sender As Object, e As EventArgs) Handles cmdSaveTrace.Click
        Try
            Me.PromptForSavePath()

        Catch ex As Exception
            If (Not IsNothing(Me.mobjDiagnostics)) Then
                If Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
                End If
            End If
        End Try

    End Sub

    Private Sub cmdSaveButtons_Click(sender As Object, e As EventArgs) Handles cmdSaveButtons.Click
        Try
            Me.PromptForSavePath()

        Catch ex As Exception
            If (Not IsNothing(Me.mobjDiagnostics)) Then
                If Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
                End If
            End If
        End Try

    End Sub

    Private Sub cmdShowFoxtrotOne_Click(sender As Object, e As EventArgs) Handles cmdShowFoxtrotOne.Click

        Try
            With Me.mobjHelper
                ' Filled in by IsFoxtrotOneRunning if it needs to; this handler does not read it
                ' afterwards.
                Dim objFTProcess As System.Diagnostics.Process = Nothing
                If (.IsFoxtrotOneRunning(objFTProcess) = True) Then
                    Me.mobjHelper.OpenFoxtrotOne("/OPMODE INTERACTIVE")
                Else
                    ' When Foxtrot is not running, it is started only after the user answers Yes.
                    ' Both paths pass the same interactive mode argument.
                    If MsgBox("Foxtrot is NOT running. Would you like to start it now?", MsgBoxStyle.YesNo, Me.mobjHelper.GetProductName()) = vbYes Then
                        Me.mobjHelper.OpenFoxtrotOne("/OPMODE INTERACTIVE")
                    End If
                End If
            End With

        Catch ex As Exception
            If (Not IsNothing(Me.mobjDiagnostics)) Then
                If Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
                End If
            End If
        End Try

    End Sub
    Private Sub cmdStartStopTrace_Click(sender As Object, e As EventArgs) Handles cmdStartStopTrace.Click
        Try
            ' Toggles tracing, and the button text follows the new state.
            If (Me.mobjDiagnostics.IsTraceOn = False) Then
                'start up trace
                Me.mobjDiagnostics.IsTraceOn = True
                Me.cmdStartStopTrace.Text = "Stop Trace"
                ' Earlier items are cleared after tracing is switched on, so the new log begins
                ' with the START banner.
                Me.mobjDiagnostics.Clear()
                Me.mobjDiagnostics.AddTraceItem(Nothing, ">>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>")
                Me.mobjDiagnostics.AddTraceItem(Nothing, "                    START TRACE")
                Me.mobjDiagnostics.AddTraceItem(Nothing, ">>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>")
            Else
                'Turn off trace
                Me.mobjDiagnostics.AddTraceItem(Nothing, "<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<")
                Me.mobjDiagnostics.AddTraceItem(Nothing, "                    STOP TRACE")
                Me.mobjDiagnostics.AddTraceItem(Nothing, "<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<")
                Me.mobjDiagnostics.IsTraceOn = False
                Me.cmdStartStopTrace.Text = "Start Trace"
                ' The grid is refreshed only when tracing stops, so items collected during the run
                ' appear then, closing banner included.
                Me.UpdateGrid_Trace()
            End If


        Catch ex As Exception
            If (Not IsNothing(Me.mobjDiagnostics)) Then
                If Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
                End If
            End If
        End Try

    End Sub

    Private Sub SaveFileDialog1_FileOk(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        Try
            ' The selected tab decides what gets written. The Trace tab saves through the
            ' diagnostics object's own writer, the Buttons tab saves the grid's rows, and any
            ' other tab writes nothing.
            If tabctlDiagnostics.SelectedTab Is Me.tabTrace Then
                Me.mobjDiagnostics.WriteDiagnosticTrace(Me.SaveFileDialog1.FileName, True, True, True, True)
            ElseIf tabctlDiagnostics.SelectedTab Is Me.tabFTXButtons Then
                Me.SaveGridInfo(Me.SaveFileDialog1.FileName, Me.gridFTXButtons)

            End If
        Catch ex As Exception
            If (Not IsNothing(Me.mobjDiagnostics)) Then
                If Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error = '" & ex.ToString & "'")
                End If
            End If
        End Try

    End Sub
#End Region
#Region "Properties"
    ''' <summary>
    ''' Setting this also passes the object to mobjHelper, so Foxtrot start-up and this window log
    ''' to one trace.
    ''' </summary>
    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Return Me.mobjDiagnostics
        End Get
        Set(ByVal value As EvlaRo.CDiag)
            Me.mobjDiagnostics = value
            Me.mobjHelper.Diagnostics = value
        End Set
    End Property
    ''' <summary>
    ''' The panel collection shown on the Buttons tab. It is read on each refresh, so changes to it
    ''' appear after the next refresh.
    ''' </summary>
    Public Property FoxtrotXButtons() As CPanels
        Get
            Return Me.mobjFoxtrotXButtons
        End Get
        Set(ByVal value As CPanels)
            Me.mobjFoxtrotXButtons = value
        End Set
    End Property
    ''' <summary>
    ''' The tray icon that Show Foxtrot marks busy while Foxtrot starts. It is passed on to
    ''' mobjHelper, whose start of Foxtrot uses it.
    ''' </summary>
    Public Property NotifyIcon() As NotifyIcon
        Get
            ' The form keeps no copy of the icon; it lives only in mobjHelper.
            Return Me.mobjHelper.NotifyIcon
        End Get
        Set(ByVal value As NotifyIcon)
            Me.mobjHelper.NotifyIcon = value
        End Set
    End Property

#End Region

End Class
