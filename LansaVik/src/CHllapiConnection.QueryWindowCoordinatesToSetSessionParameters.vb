Option Strict Off
Option Explicit On

Imports FTCollection
Imports GalvoTra
Imports EvlaRo
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class CHllapiConnection

#Region "Member Variables"

#End Region


    ''' <summary>
    ''' Reads the screen position and size of the emulator window for one session through HLLAPI
    ''' function 103. Returns True only when the call succeeds and the coordinates are decoded. On
    ''' any failure all four ByRef outputs are set to 0, so a caller can test them without checking
    ''' the return value first. A session short name is required, either as strShortName or as the
    ''' mstrShortName member.
    ''' </summary>
    Public Function FUNCT_QueryWindowCoordinates_103(ByRef intLeft As Integer, ByRef intTop As Integer, ByRef intWidth As Integer, ByRef intHeight As Integer, Optional ByVal strShortName As String = "") As Boolean

        On Error GoTo PROC_ERR
        Const THIS_METHOD_ID As Integer = 2

        Dim bSuccess As Boolean = False   'Initialize to failure
        Dim intIndex As Integer
        Dim bytQuery() As Byte = Nothing
        Dim venmReturnCode As genmHLLAPIReturnCode = Nothing
        Dim intFunctionReturn As Integer = -1
        Dim strSpace As String
        Dim glngBufferSize As UInteger
        Dim intStartByte As Integer

        Dim intPC_Bottom As Integer
        Dim intPC_Right As Integer
        Dim intPC_Left As Integer
        Dim intPC_Top As Integer


        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, THIS_METHOD_ID, genmTraceLineColor.Diag_medium_purple)
        End If

        'Parameter Validation

        If mstrShortName = "" And strShortName = "" Then
            ' With no short name from either source, the interface is never called and bSuccess
            ' stays False, so the outputs are zeroed at PROC_EXIT.
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "WARNING:  mstrShortName='' And strShortName ='' -> ABORT Function!", THIS_METHOD_ID, 0, True, genmTraceLineColor.Normal, True, False)
            End If
        Else

            'This buffer will hold the returned data
            If Me.mobjEmulatorDef.PComm4Default Then
                ' The buffer length depends on the emulator definition. The decoding below is
                ' measured from the last non-blank byte rather than from a fixed offset, so both
                ' sizes go through the same code.
                glngBufferSize = 20
            Else    'WWs
                glngBufferSize = 17
            End If

            'Query the window coordinates of the session referenced by the short id provided by the user
            strSpace = New String(" ", glngBufferSize)
            ' The buffer is filled with spaces so that any slot the interface leaves untouched
            ' reads as 32. The trailing-blank scan below depends on this.
            bytQuery = Encoding.Default.GetBytes(strSpace)

            ' A short name passed by the caller takes precedence over mstrShortName. Only its
            ' first character is sent, placed in byte 0.
            If strShortName = "" Then
                bytQuery(0) = Asc(mstrShortName)
            Else
                bytQuery(0) = Asc(strShortName)
            End If

            ' If FTHLLAPI itself reports False, exit at once with bSuccess False. Neither return
            ' code is traced in that case.
            If FTHLLAPI(103, bytQuery, glngBufferSize, venmReturnCode, intFunctionReturn) = False Then
                GoTo PROC_EXIT
            End If

            ' In the Tandem_IBM2 branch, success needs both intFunctionReturn and venmReturnCode
            ' to be 0. intFunctionReturn is tested first, so when both are nonzero only its
            ' message is traced.
            If Me.mobjEmulatorDef.HllapiType = genmHllapiType.Tandem_IBM2 Then
                'intFunctionReturn is not actually a “true” return code, but merely used to communicate data (the 
                'XCBWHID value from VTAM).  True return code still goes into venmReturnCode 
                'but should be ignored as no error……. This is true of all functions because there is no “success code” 
                'to be returned.
                If intFunctionReturn <> 0 Then
                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "The TANDEM function call FAILED -> intFunctionReturn = " & intFunctionReturn.ToString, THIS_METHOD_ID, 0, True, genmTraceLineColor.Normal, True, False)
                    End If
                    GoTo PROC_EXIT
                End If
                If venmReturnCode <> 0 Then
                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "intFunctionReturn returned SUCCESS(0) -> But venmReturnCode = " & venmReturnCode.ToString & " -> Return False (Failure)", THIS_METHOD_ID, 0, False, genmTraceLineColor.Diag_medium_purple, True, False)
                    End If
                    GoTo PROC_EXIT
                End If

            Else

                If venmReturnCode <> 0 Then
                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "FTHLLAPI() called FAILED -> (venmReturnCode=" & venmReturnCode.ToString & ")", THIS_METHOD_ID, 0, True, genmTraceLineColor.Normal, True, False)
                    End If
                    GoTo PROC_EXIT
                End If

            End If


            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, FriendlyByteString(bytQuery), THIS_METHOD_ID, 0, False, genmTraceLineColor.Diag_medium_purple, True, False)
            End If

            'We do want to know where the data contained in the result array ends.  A HLLAPI call doesn't provide that, 
            'so we must skip trailing blanks.  The start of the coordinate data is calculated from the last
            'non-blank slot.
            For intIndex = bytQuery.GetUpperBound(0) To bytQuery.GetLowerBound(0) Step -1

                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Checking array slot " & intIndex.ToString & ".", THIS_METHOD_ID, 0, False, genmTraceLineColor.Diag_medium_purple, True, False)
                End If

                If bytQuery(intIndex) = 32 Then GoTo NEXT_intIndex
                ' Worked example: with a 20-byte buffer whose last non-blank byte is at index 19,
                ' intStartByte = 4. Left is then read from bytes 4-5, bottom from 8-9, right from
                ' 12-13 and top from 16-17. If the last non-blank index is below 15, intStartByte
                ' is negative and the read below raises an error, which goes to PROC_ERR.
                intStartByte = intIndex - 15
                Exit For

NEXT_intIndex:
            Next
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "intStartByte = " & intStartByte.ToString, THIS_METHOD_ID, 0, False, genmTraceLineColor.Diag_medium_purple, True, False)
            End If

            'The coordinate values start 15 bytes before the last data byte and are 4 bytes apart.
            'We can begin working with the indexed location, intStartByte

            'The byte after the start position is the high-order-byte, 
            'the byte at the start position is the low-order-byte of a two byte integer.
            intPC_Left = bytQuery(intStartByte + 1) 'Set high-order-byte position
            intPC_Left = intPC_Left * 256 ' Move high-order-number up 8 bits.
            intPC_Left = intPC_Left + bytQuery(intStartByte) ' Add to low-order-byte

            ' The fields are read in the order left, bottom, right, top, each 4 bytes after the
            ' previous one. Changing the order swaps the meaning of the outputs.
            intStartByte = intStartByte + 4
            intPC_Bottom = bytQuery(intStartByte + 1) 'Set high-order-byte position
            intPC_Bottom = intPC_Bottom * 256 ' Move high-order-number up 8 bits.
            intPC_Bottom = intPC_Bottom + bytQuery(intStartByte) ' Add to low-order-byte

            intStartByte = intStartByte + 4
            intPC_Right = bytQuery(intStartByte + 1) 'Set high-order-byte position
            intPC_Right = intPC_Right * 256 ' Move high-order-number up 8 bits.
            intPC_Right = intPC_Right + bytQuery(intStartByte) ' Add to low-order-byte

            intStartByte = intStartByte + 4
            intPC_Top = bytQuery(intStartByte + 1) 'Set high-order-byte position
            intPC_Top = intPC_Top * 256 ' Move high-order-number up 8 bits.
            intPC_Top = intPC_Top + bytQuery(intStartByte) ' Add to low-order-byte

            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Coordinates -> " _
               & "(L=" & intPC_Left & ")" _
               & "(B=" & intPC_Bottom & ")" _
               & "(R=" & intPC_Right & ")" _
               & "(T=" & intPC_Top & ")" _
               & "(W=" & intPC_Right - intPC_Left & ")" _
               & "(H=" & intPC_Bottom - intPC_Top & ")", _
               THIS_METHOD_ID, 0, False, genmTraceLineColor.Diag_medium_purple, True, False)
            End If

            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, FriendlyReturnCodeDetails(venmReturnCode), THIS_METHOD_ID, 0, False, genmTraceLineColor.Diag_medium_purple, True, False)
            End If
            If venmReturnCode <> 0 Then
                GoTo PROC_EXIT
            End If

            bSuccess = True

        End If
PROC_EXIT:

        'If the returns are being used (as opposed to by reference) then at least zero out these values to avoid garbage values being returned upon failure
        On Error Resume Next
        If bSuccess = True Then
            intLeft = intPC_Left
            intTop = intPC_Top
            ' Width and height are differences of the edges. For example, L=100, R=740, T=50,
            ' B=530 gives width 640 and height 480.
            intWidth = intPC_Right - intPC_Left
            intHeight = intPC_Bottom - intPC_Top

        Else
            intLeft = 0
            intTop = 0
            intWidth = 0
            intHeight = 0

        End If

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Returning " & bSuccess.ToString.ToUpper & " -> " _
               & "(intLeft=" & intLeft & ")" _
               & "(intTop=" & intTop & ")" _
               & "(intWidth=" & intWidth & ")" _
               & "(intHeight=" & intHeight & ")", _
               THIS_METHOD_ID, 0, False, genmTraceLineColor.Diag_medium_purple, True, False)
            mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod, THIS_METHOD_ID, genmTraceLineColor.Diag_medium_purple)            '... Otherwise close the method and return ...
        End If

        FUNCT_QueryWindowCoordinates_103 = bSuccess
        Exit Function

' Any runtime error, such as an out-of-range index while decoding, lands here and then jumps to
' PROC_EXIT with bSuccess still False, so the outputs are zeroed.
PROC_ERR:
        '... Get the system error code and description ...
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description

        '... Handle the trace data for an error ...
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, intErrorNumber, strErrorDescription, THIS_METHOD_ID, genmTraceLineColor.Diag_Red)
        End If

        '... Handle IDE messaging if set ...
        PrintDebugMessage(Reflection.MethodBase.GetCurrentMethod, intErrorNumber, strErrorDescription)

        GoTo PROC_EXIT

    End Function

    ''' <summary>
    ''' Sends HLLAPI function 21 (reset system) to the current session. Returns True only if the
    ''' interface call succeeds and the return codes are 0.
    ''' </summary>
    Public Function FUNCT_ResetSystem_21() As Boolean

        On Error GoTo PROC_ERR
        Const THIS_METHOD_ID As Integer = 2

        Dim bSuccess As Boolean = False   'Initialize to failure.
        Dim glngBufferLen As UInteger
        Dim bytBuffer() As Byte = Nothing
        Dim venmReturnCode As genmHLLAPIReturnCode = Nothing
        Dim intFunctionReturn As Integer = -1

        'Write trace enter data.
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, THIS_METHOD_ID, genmTraceLineColor.Diag_medium_purple)
        End If


        ' No data buffer is used. bytBuffer stays Nothing and glngBufferLen stays 0.
        If FTHLLAPI(21, bytBuffer, glngBufferLen, venmReturnCode, intFunctionReturn) = False Then
            GoTo PROC_EXIT
        End If
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, FriendlyReturnCodeDetails(venmReturnCode), THIS_METHOD_ID, 0, False, genmTraceLineColor.Diag_medium_purple, True, False)
        End If

        ' As in the other functions, Tandem_IBM2 requires both intFunctionReturn and
        ' venmReturnCode to be 0. Other interface types check venmReturnCode only.
        If Me.mobjEmulatorDef.HllapiType = genmHllapiType.Tandem_IBM2 Then
            'intFunctionReturn is not actually a “true” return code, but merely used to communicate data (the 
            'XCBWHID value from VTAM).  True return code still goes into venmReturnCode 
            'but should be ignored as no error……. This is true of all functions because there is no “success code” 
            'to be returned.

            If intFunctionReturn <> 0 Then
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The TANDEM function call FAILED -> intFunctionReturn = " & intFunctionReturn.ToString, THIS_METHOD_ID, 0, True, genmTraceLineColor.Normal, True, False)
                End If
                GoTo PROC_EXIT
            End If
            If venmReturnCode <> 0 Then
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "intFunctionReturn returned SUCCESS(0) -> But venmReturnCode = " & venmReturnCode.ToString & " -> Return False (Failure)", THIS_METHOD_ID, 0, False, genmTraceLineColor.Diag_medium_purple, True, False)
                End If

                GoTo PROC_EXIT
            End If

        Else
            If venmReturnCode <> 0 Then
                GoTo PROC_EXIT
            End If
        End If

        'Set default function return value to True (success).
        bSuccess = True

PROC_EXIT:
        'Write final trace data and exit this method.
        On Error Resume Next
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Returning " & bSuccess.ToString.ToUpper, THIS_METHOD_ID, 0, False, genmTraceLineColor.Diag_medium_purple, True, False)
            mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod, THIS_METHOD_ID, genmTraceLineColor.Diag_medium_purple)
        End If

        FUNCT_ResetSystem_21 = bSuccess
        Exit Function

PROC_ERR:
        '... Get the system error code and description ...
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description

        '... Handle the trace data for an error ...
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, intErrorNumber, strErrorDescription, THIS_METHOD_ID, genmTraceLineColor.Diag_Red)
        End If

        '... Handle IDE messaging if set ...
        PrintDebugMessage(Reflection.MethodBase.GetCurrentMethod, intErrorNumber, strErrorDescription)

        '... BLANK error handler to prevent loop ...
        Resume Next

    End Function

    ''' <summary>
    ''' Sends strData as keystrokes through HLLAPI function 3. An empty string returns True without
    ''' calling the interface.
    ''' </summary>
    Public Function FUNCT_SendKey_3(ByVal strData As String) As Boolean

        On Error GoTo PROC_ERR
        Const THIS_METHOD_ID As Integer = 2

        Dim bSuccess As Boolean = False     'Initialize to False
        Dim glngBufferLen As UInteger = Nothing
        Dim bytBuffer() As Byte = Nothing
        Dim venmReturnCode As genmHLLAPIReturnCode = Nothing
        Dim intFunctionReturn As Integer = -1

        'Write trace enter data.
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, THIS_METHOD_ID, genmTraceLineColor.Diag_medium_purple)
            ' strData is written to the trace exactly as given, so anything sent as keystrokes
            ' appears in trace output while tracing is on.
            mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Inbound Params -> " _
               & "(strData='" & strData & "')", _
               THIS_METHOD_ID, 0, False, genmTraceLineColor.Diag_medium_purple, True, False)
        End If

        ' An empty string counts as success. The interface is never called with a zero-length
        ' buffer from here.
        If strData = "" Then
            bSuccess = True ' Short Circuit this
            GoTo PROC_EXIT
        End If

        'Set the length of the buffer
        glngBufferLen = CUInt(Encoding.Default.GetByteCount(strData))
        'Create the buffer
        bytBuffer = Encoding.Default.GetBytes(strData)

        ' The buffer holds the Encoding.Default bytes of strData, and glngBufferLen is the
        ' byte count of that buffer.
        If FTHLLAPI(3, bytBuffer, glngBufferLen, venmReturnCode, intFunctionReturn) = False Then
            GoTo PROC_EXIT
        End If
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, FriendlyReturnCodeDetails(venmReturnCode), THIS_METHOD_ID, 0, False, genmTraceLineColor.Diag_medium_purple, True, False)
        End If

        If Me.mobjEmulatorDef.HllapiType = genmHllapiType.Tandem_IBM2 Then
            'intFunctionReturn is not actually a “true” return code, but merely used to communicate data (the 
            'XCBWHID value from VTAM).  True return code still goes into venmReturnCode 
            'but should be ignored as no error……. This is true of all functions because there is no “success code” 
            'to be returned.


            If intFunctionReturn <> 0 Then
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The TANDEM function call FAILED -> intFunctionReturn = " & intFunctionReturn.ToString, THIS_METHOD_ID, 0, True, genmTraceLineColor.Normal, True, False)
                End If
                GoTo PROC_EXIT
            End If
            If venmReturnCode <> 0 Then
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "intFunctionReturn returned SUCCESS(0) -> But venmReturnCode = " & venmReturnCode.ToString & " -> Return False (Failure)", THIS_METHOD_ID, 0, False, genmTraceLineColor.Diag_medium_purple, True, False)
                End If
                GoTo PROC_EXIT
            End If

            strData = Encoding.Default.GetString(bytBuffer)

        Else
            If venmReturnCode <> 0 Then
                GoTo PROC_EXIT
            End If

            strData = Encoding.Default.GetString(bytBuffer)

        End If


        'Set default function return value to True (success).
        bSuccess = True

PROC_EXIT:
        'Write final trace data and exit this method.
        On Error Resume Next
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Returning " & bSuccess.ToString.ToUpper, THIS_METHOD_ID, 0, False, genmTraceLineColor.Diag_medium_purple, True, False)
            mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod, THIS_METHOD_ID, genmTraceLineColor.Diag_medium_purple)
        End If

        FUNCT_SendKey_3 = bSuccess
        Exit Function

PROC_ERR:
        '... Get the system error code and description ...
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description

        '... Handle the trace data for an error ...
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, intErrorNumber, strErrorDescription, THIS_METHOD_ID, genmTraceLineColor.Diag_Red)
        End If

        '... Handle IDE messaging if set ...
        PrintDebugMessage(Reflection.MethodBase.GetCurrentMethod, intErrorNumber, strErrorDescription)

        '... BLANK error handler to prevent loop ...
        Resume Next

    End Function

    ''' <summary>
    ''' Moves the host cursor to intRow and intCol through HLLAPI function 40. The row and column
    ''' are first converted to an absolute screen position using the session's current size.
    ''' </summary>
    Public Function FUNCT_SetCurPos_40(ByVal intRow As Integer, ByVal intCol As Integer) As Boolean

        On Error GoTo PROC_ERR
        Const THIS_METHOD_ID As Integer = 2

        Dim bSuccess As Boolean = False
        Dim glngBufferLen As UInteger
        Dim bytBuffer() As Byte = Nothing
        Dim venmReturnCode As genmHLLAPIReturnCode = Nothing
        Dim intFunctionReturn As Integer = -1

        'Write trace enter data.
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, THIS_METHOD_ID, genmTraceLineColor.Diag_medium_purple)
            mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Inbound params -> " _
               & "(intRow=" & intRow & ")" _
               & "(intCol=" & intCol & ")", _
               THIS_METHOD_ID, 0, False, genmTraceLineColor.Diag_medium_purple, True, False)
        End If

        'First get the size of the screen from the host properties
        Dim intNumberOfRows As Integer
        Dim intNumberOfCols As Integer
        Dim venmHostType As genmHostType

        ' Note the argument order: columns come before rows. If the status query fails, the cursor
        ' is not moved and the method returns False.
        If FUNCT_QuerySessionStatus_22(intNumberOfCols, intNumberOfRows, venmHostType, "") = False Then GoTo PROC_EXIT

        Dim objSupportedHost As CSupportedHost
        objSupportedHost = mobjEmulatorDef.SupportedHosts.GetSupportedHostFromHostType(mvenmHostType)

        If objSupportedHost IsNot Nothing Then
            ' AdditionalRows is added to the reported row count before the position is calculated.
            ' Any change here shifts every computed position on that host type.
            intNumberOfRows += objSupportedHost.AdditionalRows
        End If

        'Now calculate the absolute start position from the row and column
        Dim intStartPosition As Integer
        ' The absolute position depends on the row and column counts passed in.
        ' GetPositionFromRowCol receives rows first, then columns.
        intStartPosition = GetPositionFromRowCol(intRow, intCol, intNumberOfRows, intNumberOfCols)

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Row (" & intRow & ") -> Column (" & intCol & ") -> Calculated Absolute Position = " & intStartPosition, THIS_METHOD_ID, 0, False, genmTraceLineColor.Diag_medium_purple, True, False)
        End If

        ' The target position is passed into FTHLLAPI through the return-code argument. After the
        ' call, the same variable is read back and tested as the result code.
        venmReturnCode = intStartPosition

        If FTHLLAPI(40, bytBuffer, glngBufferLen, venmReturnCode, intFunctionReturn) = False Then
            GoTo PROC_EXIT
        End If
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, FriendlyReturnCodeDetails(venmReturnCode), THIS_METHOD_ID, 0, False, genmTraceLineColor.Diag_medium_purple, True, False)
        End If

        If Me.mobjEmulatorDef.HllapiType = genmHllapiType.Tandem_IBM2 Then
            'intFunctionReturn is not actually a “true” return code, but merely used to communicate data (the 
            'XCBWHID value from VTAM).  True return code still goes into venmReturnCode 
            'but should be ignored as no error……. This is true of all functions because there is no “success code” 
            'to be returned.
            If intFunctionReturn <> 0 Then
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "The TANDEM function call FAILED -> intFunctionReturn = " & intFunctionReturn.ToString, THIS_METHOD_ID, 0, True, genmTraceLineColor.Normal, True, False)
                End If
                GoTo PROC_EXIT
            End If
            If venmReturnCode <> 0 Then
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "intFunctionReturn returned SUCCESS(0) -> But venmReturnCode = " & venmReturnCode.ToString & " -> Return False (Failure)", THIS_METHOD_ID, 0, False, genmTraceLineColor.Diag_medium_purple, True, False)
                End If
                GoTo PROC_EXIT
            End If

        Else
            If venmReturnCode <> 0 Then
                GoTo PROC_EXIT
            End If
        End If

        'Set default function return value to True (success).
        bSuccess = True

PROC_EXIT:
        'Write final trace data and exit this method.
        On Error Resume Next
        ' Releases the supported-host reference on every exit path, including after an error.
        objSupportedHost = Nothing
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Returning " & bSuccess.ToString.ToUpper, THIS_METHOD_ID, 0, False, genmTraceLineColor.Diag_medium_purple, True, False)
            mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod, THIS_METHOD_ID, genmTraceLineColor.Diag_medium_purple)
        End If

        FUNCT_SetCurPos_40 = bSuccess
        Exit Function

PROC_ERR:
        '... Get the system error code and description ...
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description

        '... Handle the trace data for an error ...
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, intErrorNumber, strErrorDescription, THIS_METHOD_ID, genmTraceLineColor.Diag_Red)
        End If

        '... Handle IDE messaging if set ...
        PrintDebugMessage(Reflection.MethodBase.GetCurrentMethod, intErrorNumber, strErrorDescription)

        '... BLANK error handler to prevent loop ...
        Resume Next

    End Function

    ''' <summary>
    ''' Sends a session-parameter string through HLLAPI function 9. Returns True only if the
    ''' interface call succeeds and the return codes are 0.
    ''' </summary>
    Public Function FUNCT_SetSessionParameters_9(ByVal strSessionParams As String) As Boolean


        On Error GoTo PROC_ERR
        Const THIS_METHOD_ID As Integer = 2

        Dim bSuccess As Boolean = False   'Initialize to failure.
        Dim glngBufferLen As UInteger
        Dim bytBuffer() As Byte = Nothing
        Dim venmReturnCode As genmHLLAPIReturnCode = Nothing
        Dim intFunctionReturn As Integer = -1

        'Write trace enter data.
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, THIS_METHOD_ID, genmTraceLineColor.Diag_yellow)
            ' The parameter string is traced verbatim, using the yellow trace color this method
            ' uses throughout.
            mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Inbound params -> " _
               & "(strSessionParams='" & strSessionParams & "')", _
               THIS_METHOD_ID, 0, False, genmTraceLineColor.Diag_yellow, True, False)
        End If

        'Set the length of the buffer.
        glngBufferLen = CUInt(strSessionParams.Length)
        'Create the buffer.
        bytBuffer = Encoding.Default.GetBytes(strSessionParams)

        If FTHLLAPI(9, bytBuffer, glngBufferLen, venmReturnCode, intFunctionReturn) = False Then
            GoTo PROC_EXIT
        End If
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, FriendlyReturnCodeDetails(venmReturnCode), THIS_METHOD_ID, 0, False, genmTraceLineColor.Diag_yellow, True, False)
        End If

        ' The same Tandem_IBM2 rule applies here: a nonzero intFunctionReturn fails first, then a
        ' nonzero venmReturnCode fails.
        If Me.mobjEmulatorDef.HllapiType = genmHllapiType.Tandem_IBM2 Then
            'intFunctionReturn is not actually a “true” return code, but merely used to communicate data (the 
            'XCBWHID value from VTAM).  True return code still goes into venmReturnCode 
            'but should be ignored as no error……. This is true of all functions because there is no “success code” 
            'to be returned.
            If intFunctionReturn <> 0 Then
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "The TANDEM function call FAILED -> intFunctionReturn = " & intFunctionReturn.ToString, THIS_METHOD_ID, 0, True, genmTraceLineColor.Normal, True, False)
                End If
                GoTo PROC_EXIT
            End If
            If venmReturnCode <> 0 Then
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "intFunctionReturn returned SUCCESS(0) -> But venmReturnCode = " & venmReturnCode.ToString & " -> Return False (Failure)", THIS_METHOD_ID, 0, False, genmTraceLineColor.Diag_yellow, True, False)
                End If
                GoTo PROC_EXIT
            End If

        Else
            If venmReturnCode <> 0 Then
                GoTo PROC_EXIT
            End If
        End If

        'Set default function return value to True (success).
        bSuccess = True

PROC_EXIT:
        'Write final trace data and exit this method.
        On Error Resume Next
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Returning " & bSuccess.ToString.ToUpper, THIS_METHOD_ID, 0, False, genmTraceLineColor.Diag_yellow, True, False)
            mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod, THIS_METHOD_ID, genmTraceLineColor.Diag_yellow)
        End If

        FUNCT_SetSessionParameters_9 = bSuccess
        Exit Function

PROC_ERR:
        '... Get the system error code and description ...
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description

        '... Handle the trace data for an error ...
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, intErrorNumber, strErrorDescription, THIS_METHOD_ID, genmTraceLineColor.Diag_Red)
        End If

        '... Handle IDE messaging if set ...
        PrintDebugMessage(Reflection.MethodBase.GetCurrentMethod, intErrorNumber, strErrorDescription)

        '... BLANK error handler to prevent loop ...
        Resume Next


    End Function

End Class
