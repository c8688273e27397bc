Option Strict Off
Option Explicit On

''' <summary>
''' Holds trace entries in memory and, unless Virtual, also appends each one to the file at LogPath.
''' Nothing is recorded until StartTrace or IsTraceOn turns tracing on.
''' </summary>
Public Class CLocalDiagnostics
	
    Private mobjTraceItems As CLocalTraceItems = Nothing
    Private mobjFSO As System.IO.FileStream
    Private mobjFTWin32 As FTWin32.CWin32Helper
	
    Private mblnTraceOn As Boolean = False
    Private mstrLogPath As String
    Private mintLineNumber As Integer
    Private mblnVirtual As Boolean
    Private mblnFTDiag As Boolean

    Public Property FTDiag() As Boolean
        Get
            Return mblnFTDiag
        End Get
        Set(ByVal Value As Boolean)
            mblnFTDiag = Value
        End Set
    End Property

    Public Property IsTraceOn() As Boolean
        Get
            Return mblnTraceOn
        End Get
        Set(ByVal Value As Boolean)
            mblnTraceOn = Value
        End Set
    End Property
    Public Property LineNumber() As Integer
        Get
            Return mintLineNumber
        End Get
        Set(ByVal Value As Integer)
            mintLineNumber = Value
        End Set
    End Property
    Public Property LogPath() As String
        Get
            Return mstrLogPath
        End Get
        Set(ByVal Value As String)
            mstrLogPath = Value
        End Set
    End Property
    Public Property TraceItems() As CLocalTraceItems
        Get
            Return mobjTraceItems
        End Get
        Set(ByVal Value As CLocalTraceItems)
            mobjTraceItems = Value
        End Set
    End Property
    Public Property [Virtual]() As Boolean
        Get
            Return mblnVirtual
        End Get
        Set(ByVal Value As Boolean)
            mblnVirtual = Value
        End Set
    End Property

    ''' <summary>
    ''' Any failure here is swallowed, which would leave the helper or the trace collection Nothing.
    ''' Later calls would then fail silently inside their own handlers.
    ''' </summary>
    Public Sub New()
        '----------------------------------------------
        'FUNCTION:       New
        'PARAMETERS:     NA
        'RETURNS:        NA
        'DESCRIPTION:    This function initializes the class object
        '----------------------------------------------
        Try
            mobjFTWin32 = New FTWin32.CWin32Helper
            mobjTraceItems = New CLocalTraceItems

            mblnVirtual = False
            mblnFTDiag = False

        Catch ex As Exception

        End Try
    End Sub

    Public Sub AddTraceDivider(Optional ByVal strRepeatChar As String = "=", Optional ByVal intIndentLev As Integer = 0)
        '----------------------------------------------
        'FUNCTION:       AddTraceDivider
        'PARAMETERS:     strRepeatChar - character to repeat (up to 100 times)
        '                intIndentLev - text indention level
        'RETURNS:        NA
        'DESCRIPTION:    This function creates a divider line in the trace log
        '----------------------------------------------
        Dim strTempString As String = String.Empty

        Try

            'Use specified number of characters
            If Len(strRepeatChar) > 100 Then
                ' A pattern longer than 100 characters is cut to its first 100.
                strTempString = Mid$(strRepeatChar, 1, 100)
            Else
                'Create divider (up to 100 chars)
                While (strTempString.Length < 100) AndAlso (Len(strRepeatChar) > 0)
                    ' Shorter patterns repeat until the line is at least 100 long, so it can
                    ' overshoot. For example, "abc" gives 34 copies, or 102 characters. An empty
                    ' pattern ends the loop at once and logs an empty divider.
                    strTempString = strTempString & strRepeatChar
                End While
            End If

            'Save as trace item
            AddTraceItem(Nothing, strTempString, intIndentLev)
            Return

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The entry goes to the collection first. The file line is then built from that stored item.
    ''' Exceptions are swallowed, so a failed append leaves the entry in memory only.
    ''' </summary>
    Public Sub AddTraceItem(ByVal objMethodBase As System.Reflection.MethodBase, ByVal strDetail As String, Optional ByVal intIndentLev As Integer = 0, Optional ByVal hwndTargetWindow As Integer = 0, Optional ByVal blnError As Boolean = False)
        '----------------------------------------------
        'FUNCTION:       AddTraceItem
        'PARAMETERS:     objMethodBase
        '                strDetail
        '                intIndentLev
        '                hwndTargetWindow
        '                blnError
        'RETURNS:        NA
        'DESCRIPTION:    This function offers a streamlined way to add a new trace item to the Trace Items
        '                collection.
        '----------------------------------------------
        Dim strLogItemLine As String = Nothing
        Dim strIndent As String = Nothing

        ' When tracing is off this returns before anything is recorded, including dividers. The
        ' target window's handle in hex and its caption are added to strDetail, so both the
        ' collection and the file get them.
        Try
             
            ' === Exit if Trace is Off ===
            If mblnTraceOn = False Then Return

            ' === Add Target Window Info (if specified) ===
            If hwndTargetWindow <> 0 Then strDetail &= "; TargetWindow=" & Hex(hwndTargetWindow) &
                                                       "; Caption=" & modWin32API_Helper.Get_WindowText(hwndTargetWindow)

            ' === Add to TraceItems Collection ===
            mobjTraceItems.Add(objMethodBase, strDetail, intIndentLev, blnError)

            ' === Add to Text File (if necessary) ===
            If (mblnVirtual = False) AndAlso System.IO.File.Exists(mstrLogPath) Then

                ' --- Item Just Added
                With mobjTraceItems.Item(mobjTraceItems.Count.ToString)

                    ' --- Compute Indent String
                    Dim intIndentCount = 2 * .IndentLev
                    ' Two spaces per indent level, so level 3 puts 6 spaces before the detail
                    ' inside the brackets.
                    strIndent = New String(" ", intIndentCount)

                    ' --- Compute New Line
                    strLogItemLine = Chr(13) & Chr(10) & .LineNumber & ", " & .TimeStamp & ", {" &
                                      .ModuleName & "}, (" & .ProcedureName & "), [" & strIndent & .Detail & "]"

                End With

                ' --- Add New Line to Text File
                System.IO.File.AppendAllText(mstrLogPath, strLogItemLine)

            End If


        Catch ex As Exception

        Finally
            strLogItemLine = Nothing
            strIndent = Nothing
        End Try
    End Sub

    Public Sub Clear()
        'Empty all collections
        Try
            mobjTraceItems.Clear()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Trace items are copied one by one into new CLocalTraceItem objects and appended to the
    ''' existing collection, which is not cleared first. Under Resume Next, a failing statement is
    ''' skipped and the copy goes on.
    ''' </summary>
    Public Sub Copy(ByVal objSource As CLocalDiagnostics)
        '----------------------------------------------
        'FUNCTION:       Copy
        'PARAMETERS:     objSource - Source Object
        'RETURNS:        NA
        'DESCRIPTION:    This function copies the property values of objSource into Me

        '----------------------------------------------
        On Error GoTo ErrorHandler

        Dim objTraceItem As CLocalTraceItem
        Dim objNewTraceItem As CLocalTraceItem


        '
        ' standard *direct* property copies
        '
        Me.FTDiag = objSource.FTDiag
        Me.IsTraceOn = objSource.IsTraceOn
        Me.LineNumber = objSource.LineNumber
        Me.LogPath = objSource.LogPath
        Me.Virtual = objSource.Virtual


        '
        ' collection property copies
        '
        ' --- Cycle through Items in Source Collection
        For Each objTraceItem In objSource.TraceItems

            ' --- Add New CLocalTraceItem to This Object's Collection
            objNewTraceItem = New CLocalTraceItem
            ' --- Copy Property Values of Source CLocalTraceItem to New One
            objNewTraceItem.Copy(objTraceItem)
            ' --- Now Add to This Objects Collection
            Me.TraceItems.Add(objNewTraceItem)
        Next objTraceItem


        '
        ' clean up and exit
        '
ExitProc:
        Exit Sub


        '
        ' error handler
        '
ErrorHandler:
        Resume Next

    End Sub
    ''' <summary>
    ''' Because of Resume Next, a failing file step does not stop the method, and tracing is still
    ''' turned on at the end.
    ''' </summary>
    Public Sub StartTrace(ByVal blnVirtual As Boolean, Optional ByVal strFullFilePath As String = "",
                          Optional ByVal blnResetLineCount As Boolean = True)
        '----------------------------------------------
        'FUNCTION:       StartTrace
        'PARAMETERS:     strFullFilePath - full path and file name
        '                blnResetLineCount
        '                blnVirtual
        'RETURNS:        NA
        'DESCRIPTION:    This function sets up the CLocalDiagnostics object to log trace item to a text file
        Dim strTempString As String = Nothing
        Dim strInitBuffer1 As String = Nothing

        On Error GoTo ErrorHandler

        ' === Set Line Count to Zero if Specified ===
        If blnResetLineCount = True Then
            mintLineNumber = 0
        End If

        ' === Set Class-Level Variables ===
        mblnVirtual = blnVirtual

        ' === No Text File if Virtual Trace ===
        If (blnVirtual = True) Then
            ' An empty path makes the File.Exists check in AddTraceItem fail, so virtual traces
            ' stay in memory only.
            mstrLogPath = ""

        Else
            ' === Set Class-Level Variable ===
            mstrLogPath = strFullFilePath

            ' === Create Text File if Necessary ===
            If Not mobjFTWin32.FileExists(mstrLogPath, True, False) Then
                ' The column header is written only when the file is new. Existing logs just get
                ' another start divider.
                System.IO.File.AppendAllText(mstrLogPath, "[LineNumber],[Date],[ModuleName]," _
                                                        & "[ProcedureName],[Description]")
            End If

            ' === Add Header Divider ===
            strInitBuffer1 = (New String("=", 102))
            ' Each start block is a blank line, then 102 '=' characters, the START NEW LOG line
            ' and another 102 '=' characters.
            strTempString = Chr(13) & Chr(10) & Chr(13) & Chr(10) & strInitBuffer1 & Chr(13) & Chr(10) &
                          "  -->  START NEW LOG" & Chr(13) & Chr(10) & strInitBuffer1 & Chr(13) & Chr(10)

            ' === Start New Log ===
            System.IO.File.AppendAllText(mstrLogPath, strTempString)
        End If

        ' === Start Tracing ===
        mblnTraceOn = True


        'Normal exit
NormalExit:
        Exit Sub


        'Error handler
ErrorHandler:
        Resume Next

    End Sub
    ''' <summary>
    ''' Items are cleared by default, so pass False to keep the in-memory entries after stopping.
    ''' </summary>
    Public Sub StopTrace(Optional ByVal blnClearTraceItems As Boolean = True)
        '----------------------------------------------
        'FUNCTION:       StopTrace
        'PARAMETERS:     blnClearTraceItems
        'RETURNS:        NA
        'DESCRIPTION:    This function stops logging trace items to a text file
        '----------------------------------------------
        On Error GoTo ErrorHandler

        ' === Stop Tracing ===
        mblnTraceOn = False

        ' === Clear Trace Items? ===
        If blnClearTraceItems Then Clear()


        'Normal exit
        Exit Sub


        'Error handler
ErrorHandler:
        Resume Next

    End Sub
End Class
