' Queries an emulator session through FTHLLAPI for four things: its cursor position, the active
' session short names, its status (host type, rows, columns) and its window rectangle. Each
' function fills a byte buffer, most of them seed it with a short name taken from the argument or
' from mstrShortName, then call FTHLLAPI with a function number and decode the buffer into ByRef
' outputs. TANDEM emulators need both a DLL return of 0 and an HLLAPI code of 0, while other
' emulators are judged on the HLLAPI code alone. mobjEmulatorDef.PComm4Default selects the session
' buffer layouts, and the session list query can flip it for later calls.
#Region "Option Statements"

Option Explicit On

#End Region

#Region "Imports Statements"

Imports JalriRel
Imports EvlaRo
Imports GalvoTra

Imports FTHllapiAPI
Imports FTTimer

Imports System.Reflection

#End Region

Partial Public Class CHllapiConnection

    ''' <summary>
    ''' Returns True when the cursor offset reported by HLLAPI function 7 is turned into a row and
    ''' column by GetRowColFromPosition. intCursorRow and intCursorCol are written only by that
    ''' conversion, so on a failure they keep what the caller passed in. venmReturnCode hands the
    ''' raw HLLAPI return code back to the caller. strShortName, when not empty, overrides
    ''' mstrShortName as the session to query.
    ''' </summary>
    Public Function FUNCT_QueryCursorLoc_7(Optional ByRef intCursorRow As Integer = Nothing, _
                                           Optional ByRef intCursorCol As Integer = Nothing, _
                                           Optional ByRef venmReturnCode As genmHLLAPIReturnCode = Nothing, _
                                           Optional strShortName As String = "") As Boolean

        ' Runtime errors jump to ROUTINE_ERROR, which logs them and uses Resume Next to continue
        ' with the statement after the one that failed.
        On Error GoTo ROUTINE_ERROR

        'Declare local variables
        Dim blnFunctionReturn As Boolean = False

        ' Starts at 1 and is passed to FTHLLAPI as the length. It is read back after the call as
        ' the cursor offset handed to GetRowColFromPosition.
        Dim lngBufferLen As UInteger
        Dim objByteArray() As Byte = Nothing
        ' Starts at -1, which the TANDEM branch treats as a failed DLL call unless FTHLLAPI
        ' replaces it with 0.
        Dim intDllFunctionReturn As Integer = -1

        'Call entering routine
        If mobjDiagnostics IsNot Nothing Then
            ' Every trace call is guarded by both a null check and IsTraceOn, so the routine runs
            ' the same way with diagnostics absent or switched off.
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod, 2)
        End If

        'Get value for the attachment
        lngBufferLen = 1

        'Does this emulator work with the default (strShortName would be the attached ID)
        If strShortName <> "" Then
            'Use the session passed into this class with the Get/Let Press Enter Attachment Property
            objByteArray = System.Text.Encoding.Default.GetBytes(strShortName)
        Else
            ' With no name passed, the class's own mstrShortName is used. Unlike the status and
            ' window queries below, all bytes of the name string are sent, not just its first
            ' character.
            objByteArray = System.Text.Encoding.Default.GetBytes(mstrShortName)
        End If

        'Query Cursor Position (HLLAPI function 7)
        If FTHLLAPI(7, _
                    objByteArray, _
                    lngBufferLen, _
                    venmReturnCode, _
                    intDllFunctionReturn) = False Then
            ' If FTHLLAPI itself reports failure, the result stays False and no row or column is
            ' computed.
            GoTo EXIT_LOCATION
        End If

        If mobjDiagnostics IsNot Nothing Then
            ' The HLLAPI code is traced before any branching, so it is recorded even when the call
            ' later counts as failed.
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, FriendlyReturnCodeDetails(venmReturnCode))
        End If

        ' TANDEM emulators report the DLL call result separately, so both it and venmReturnCode
        ' must be 0. Other emulators are judged on venmReturnCode alone.
        If mobjEmulatorDef.HllapiType = genmHllapiType.TANDEM Then

            If intDllFunctionReturn = 0 Then

                If venmReturnCode = 0 Then

                    'Successful TANDEM Function call AND TANDEM return code = SUCCESS

                    If GetRowColFromPosition(CInt(lngBufferLen), intCursorRow, intCursorCol) = True Then

                        ' Success also needs the offset conversion to succeed, not just a zero
                        ' return code.
                        blnFunctionReturn = True

                    End If

                Else

                    'Successful TANDEM Function call BUT TANDEM return code = FAILED
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, _
                                                                                       "intFunctionReturn returned SUCCESS(0) -> " & _
                                                                                       "But venmReturnCode = " & venmReturnCode.ToString & " -> Return False (Failure)")
                    End If

                End If

            Else

                'Failed TANDEM Function call
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, _
                                                                                   "The TANDEM function call FAILED -> " & _
                                                                                   "intFunctionReturn = " & CStr(intDllFunctionReturn), , , True)
                End If

            End If

        Else

            ' intDllFunctionReturn is not consulted here, so a non-TANDEM call that leaves
            ' venmReturnCode at 0 goes on to the conversion.
            If venmReturnCode = 0 Then

                'Successful NON-TANDEM Function call AND NON-TANDEM return code = SUCCESS

                If GetRowColFromPosition(CInt(lngBufferLen), intCursorRow, intCursorCol) = True Then

                    blnFunctionReturn = True

                End If

            Else

                'Failed NON-TANDEM Function call

            End If

        End If

' Reached by fall-through or GoTo. Switching to Resume Next keeps an error raised during exit
' tracing from jumping back into ROUTINE_ERROR.
EXIT_LOCATION:

        'Call exiting routine
        On Error Resume Next

        'Show debugging
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, _
                                                                           "Returning " & CStr(blnFunctionReturn).ToUpper & " -> " & _
                                                                           "(intCursorRow=" & CStr(intCursorRow) & ")(intCursorCol=" & CStr(intCursorCol) & ")")
            mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod, 2)
        End If

        Return blnFunctionReturn

ROUTINE_ERROR:

        ' Err.Number and Err.Description are copied first, so the trace call and PrintDebugMessage
        ' both receive the same values.
        Dim intErrLogErrorNumber As Integer = Err.Number
        Dim strErrLogErrorDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, _
                                                                          intErrLogErrorNumber, strErrLogErrorDescription, _
                                                                          2)
        End If

        ' PrintDebugMessage runs whether or not tracing is enabled.
        PrintDebugMessage(MethodInfo.GetCurrentMethod, intErrLogErrorNumber, strErrLogErrorDescription)

        ' Resume Next returns to the statement after the failing one, so after logging the routine
        ' carries on down its normal path rather than exiting.
        Resume Next

    End Function

    ' PURPOSE:  This Function uses the "QuerySessions" command to find all of the active sessions on the system
    Public Function FUNCT_QuerySessions_10(ByRef arySessions() As Char) As Boolean

        ' arySessions must already be dimensioned. The first session found is written into its
        ' current last element, and each further session adds one element with ReDim Preserve.
        ' Errors go to ROUTINE_ERROR, which resumes at the statement after the failing one.
        On Error GoTo ROUTINE_ERROR

        'Declare local variables
        Dim blnFunctionReturn As Boolean = False
        ' Width of one session entry in the returned buffer: 16 bytes in the PComm4 layout and 12
        ' otherwise. It is also the step used when scanning the entries.
        Dim intLengthOfSession As Integer
        ' Allows the announcement-mode layout to be switched once. A second InvalidAnnounceMode
        ' ends the retry loop.
        Dim blnChangedAnnouncementMode As Boolean = False
        Dim lngBufferLen As UInteger
        Dim objByteArray() As Byte = Nothing
        Dim lngHllApiReturn As genmHLLAPIReturnCode = 0 'Initialize for safety
        Dim intDllFunctionReturn As Integer = -1

        'Call entering routine
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod, 2, genmTraceLineColor.tlBlueH)
        End If

        'Initialize variables inside loop
        Do
            'The length of the short name - needs to know IF this is PCOMM or TANDEM
            If mobjEmulatorDef.PComm4Default = True Then
                intLengthOfSession = 16
            Else
                intLengthOfSession = 12
            End If

            ' Room for 27 entries, for example 16 * 27 = 432 bytes for PComm4 or 12 * 27 = 324
            ' bytes otherwise. It is recomputed on each pass because PComm4Default may have been
            ' flipped.
            lngBufferLen = CUInt(intLengthOfSession * 27) 'Size of the Query returned at once... 27 Sessions automatically for PCOMM 4
            'Make the string byte array
            Dim sEmptySpace As String = New String(" "c, CInt(lngBufferLen))
            Dim objEncoding As System.Text.Encoding = System.Text.Encoding.Default
            ' The buffer is pre-filled with spaces so that an entry slot the call leaves untouched
            ' starts with a space, which the parsing loop treats as the end of the list.
            objByteArray = objEncoding.GetBytes(sEmptySpace)
            objEncoding = Nothing

            'Query Sessions (HLLAPI function 10)
            If FTHLLAPI(10, _
                        objByteArray, _
                        lngBufferLen, _
                        lngHllApiReturn, _
                        intDllFunctionReturn) = False Then
                ' A failure reported by FTHLLAPI leaves the function False without touching
                ' arySessions.
                GoTo EXIT_LOCATION
            End If

            If mobjEmulatorDef.HllapiType = genmHllapiType.TANDEM Then

                If intDllFunctionReturn = 0 Then 'SUCCESS

                    ' InvalidAnnounceMode means the buffer layout did not match the emulator.
                    ' PComm4Default is toggled and the query is repeated with the other entry
                    ' width and buffer size.
                    If lngHllApiReturn = genmHLLAPIReturnCode.InvalidAnnounceMode Then
                        If blnChangedAnnouncementMode = False Then
                            ' The toggle is kept on the shared mobjEmulatorDef, so later calls
                            ' such as FUNCT_QuerySessionStatus_22 use the flipped buffer size and
                            ' byte offsets.
                            mobjEmulatorDef.PComm4Default = Not (mobjEmulatorDef.PComm4Default)
                            blnChangedAnnouncementMode = True
                        Else
                            ' On a second InvalidAnnounceMode the loop ends with that code, which
                            ' the checks below treat as failure.
                            Exit Do
                        End If
                    Else
                        ' Any other code ends the retry loop. Success or failure is decided after
                        ' the loop.
                        Exit Do
                    End If
                Else
                    'Failed TANDEM Function call
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, _
                                                                                       "The TANDEM function call FAILED -> " & _
                                                                                       "intFunctionReturn = " & CStr(intDllFunctionReturn), , , True)
                    End If
                    ' A failed TANDEM DLL call skips both the retry and the parsing, and the
                    ' function returns False.
                    GoTo EXIT_LOCATION
                End If
            Else
                ' Non-TANDEM emulators get the same single retry, but their DLL return is never
                ' checked.
                If lngHllApiReturn = genmHLLAPIReturnCode.InvalidAnnounceMode Then
                    If blnChangedAnnouncementMode = False Then
                        mobjEmulatorDef.PComm4Default = Not (mobjEmulatorDef.PComm4Default)
                        blnChangedAnnouncementMode = True
                    Else
                        Exit Do
                    End If
                Else
                    Exit Do
                End If
            End If
        Loop
        If mobjDiagnostics IsNot Nothing Then
            ' Only the final return code is traced, after any retry.
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, FriendlyReturnCodeDetails(lngHllApiReturn), , , , genmTraceLineColor.tlBlueH)
        End If

        'NORMAL EXECUTION

        'This is a simple get, so just copy the appropriate results
        If mobjEmulatorDef.HllapiType = genmHllapiType.TANDEM Then 'TANDEM

            If intDllFunctionReturn = 0 Then

                ' Parsing happens only when the DLL call and the HLLAPI code are both 0.
                If lngHllApiReturn = 0 Then

                    'Identify if we actually have a session found (not a "blank session")
                    Dim objDefaultEncoding As System.Text.Encoding = System.Text.Encoding.Default
                    Dim intUBound As Integer = objByteArray.GetUpperBound(0)
                    ' Reads the first byte of each entry, at offsets 0, 16, 32 and so on for
                    ' PComm4 or 0, 12, 24 and so on otherwise. The scan stops at the first entry
                    ' whose first byte is a space.
                    For intIndex As Integer = 0 To intUBound Step intLengthOfSession
                        ' Chr maps the byte through the system code page to one character, which
                        ' is the session short name.
                        Dim strTemp As Char = Chr(objByteArray(intIndex))
                        If CStr(strTemp) <> "" And _
                           CStr(strTemp) <> " " Then
                            'So far so good...

                            If intIndex > 0 Then
                                ' The first hit reuses the array's existing last slot and every
                                ' later hit grows the array by one. Example: a one-element array
                                ' with 'A' at offset 0, 'B' at 16 and a space at 32 becomes
                                ' {'A','B'}.
                                ReDim Preserve arySessions(arySessions.GetUpperBound(0) + 1)
                            End If
                            ' Converting the byte to its decimal text and back to an Integer gives
                            ' the same code, so the stored character equals strTemp.
                            arySessions(arySessions.GetUpperBound(0)) = Chr(CInt(objByteArray(intIndex).ToString))
                        Else
                            'We are done...
                            Exit For
                        End If
                    Next

                Else
                    'Failed the HLLAPI function call
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "intFunctionReturn returned SUCCESS(0) -> " & "But venmReturnCode = " & _
                                                                                       lngHllApiReturn.ToString & " -> Return False (Failure)", , , , genmTraceLineColor.tlBlueH)
                    End If
                    ' A nonzero HLLAPI code after a successful DLL call returns False and leaves
                    ' arySessions as it was passed.
                    GoTo EXIT_LOCATION
                End If
            Else
                'Failed DLL function call
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "The TANDEM function call FAILED -> " & "intFunctionReturn = " & _
                                                                                   CStr(intDllFunctionReturn), , , True)
                End If
                GoTo EXIT_LOCATION
            End If
        Else 'NON-TANDEM

            ' Uses the same parsing as the TANDEM branch, gated only on the HLLAPI code.
            If lngHllApiReturn = 0 Then

                'Identify if we actually have a session found (not a "blank session")
                Dim objDefaultEncoding As System.Text.Encoding = System.Text.Encoding.Default
                Dim intUBound As Integer = objByteArray.GetUpperBound(0)
                For intIndex As Integer = 0 To intUBound Step intLengthOfSession
                    Dim strTemp As Char = Chr(objByteArray(intIndex))
                    If CStr(strTemp) <> "" And _
                       CStr(strTemp) <> " " Then
                        'So far so good...

                        If intIndex > 0 Then
                            ReDim Preserve arySessions(arySessions.GetUpperBound(0) + 1)
                        End If
                        arySessions(arySessions.GetUpperBound(0)) = Chr(CInt(objByteArray(intIndex).ToString))
                    Else
                        'We are done...
                        Exit For
                    End If
                Next

            Else
                'Failed the HLLAPI function call for Non-TANDEM
                GoTo EXIT_LOCATION
            End If
        End If

        ' Reached only after the list has been parsed. Each GoTo failure path above jumps past
        ' this line.
        blnFunctionReturn = True

' Resume Next from here keeps an error raised during exit tracing, for example while formatting
' arySessions, from re-entering ROUTINE_ERROR.
EXIT_LOCATION:

        'Call exiting routine
        On Error Resume Next

        'Show debugging
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Returning " & CStr(blnFunctionReturn).ToUpper & _
                                                                           " -> arySessions = " & FriendlyCharString(arySessions), , , , genmTraceLineColor.tlBlueH)
            mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod, 2, genmTraceLineColor.tlBlueH)
        End If

        Return blnFunctionReturn

ROUTINE_ERROR:

        Dim intErrLogErrorNumber As Integer = Err.Number
        Dim strErrLogErrorDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, intErrLogErrorNumber, strErrLogErrorDescription, 2)
        End If

        PrintDebugMessage(MethodInfo.GetCurrentMethod, intErrLogErrorNumber, strErrLogErrorDescription)

        ' After logging, execution resumes with the next statement, so an error while parsing
        ' continues the loop or the routine rather than aborting it.
        Resume Next

    End Function

    ''' <summary>
    ''' Returns the host type and the screen rows and columns of one session, using HLLAPI function
    ''' 22. intRows and intCols are assigned at EXIT_LOCATION and are set to 0 whenever the result
    ''' is False. venmHostType is set from the buffer once both return codes pass, even if the
    ''' dimension check fails afterwards. strShortName, when given, overrides mstrShortName.
    ''' </summary>
    Public Function FUNCT_QuerySessionStatus_22(Optional ByRef intCols As Integer = Nothing, _
                                                Optional ByRef intRows As Integer = Nothing, _
                                                Optional ByRef venmHostType As genmHostType = Nothing, _
                                                Optional strShortName As String = "") As Boolean

        ' Errors go to ROUTINE_ERROR, which logs them and resumes with the statement after the
        ' failing one.
        On Error GoTo ROUTINE_ERROR

        'Declare local variables
        Dim blnFunctionReturn As Boolean = False
        Dim strHostTypeChar As String
        ' Holds a byte offset into the status buffer: first that of the host type character, then
        ' that of the row count.
        Dim byteSize As Integer
        ' Offset of the 2-byte column count.
        Dim intColsByte As Integer
        Dim lngBufferLen As UInteger
        Dim objByteArray() As Byte = Nothing
        Dim lngHllApiReturn As genmHLLAPIReturnCode = 0 'Initialize for safety
        Dim intDllFunctionReturn As Integer = -1

        ' Rows and columns are decoded into these temporaries. They reach the ByRef outputs only
        ' at exit, after being zeroed on failure.
        Dim intTempTotalRows As Integer
        Dim intTempTotalCols As Integer

        'Call entering routine
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod, 2, genmTraceLineColor.tlBlueH)
        End If

        'Get value for the attachment
        If mobjEmulatorDef.PComm4Default = True Then
            ' The status buffer is 20 bytes in the PComm4 layout and 18 otherwise. The offsets
            ' used later must match this choice.
            lngBufferLen = 20
        Else
            lngBufferLen = 18
        End If
        ' The buffer is space-filled, and then only byte 0 is set, from the first character of the
        ' chosen short name. If that name is empty, Asc raises an error, which ROUTINE_ERROR logs
        ' before continuing with byte 0 still a space.
        objByteArray = System.Text.Encoding.Default.GetBytes(Space(CInt(lngBufferLen)))

        'Does this emulator work with the default (strShortName would be the attached ID)
        If strShortName <> "" Then
            'Use the session passed into this class with the Get/Let Press Enter Attachment Property
            objByteArray(0) = CByte(Asc(strShortName))
        Else
            'Then use the default class session property
            objByteArray(0) = CByte(Asc(mstrShortName))
        End If

        'Query Session Status (HLLAPI function 22)
        If FTHLLAPI(22, _
                    objByteArray, _
                    lngBufferLen, _
                    lngHllApiReturn, _
                    intDllFunctionReturn) = False Then
            GoTo EXIT_LOCATION
        End If

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                ' The raw buffer is traced along with the return code, so its layout can be
                ' checked against the offsets read below.
                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, FriendlyByteString(objByteArray), , , , genmTraceLineColor.tlBlueH)
                mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, FriendlyReturnCodeDetails(lngHllApiReturn), , , , genmTraceLineColor.tlBlueH)
            End If
        End If

        'NORMAL EXECUTION
        If mobjEmulatorDef.HllapiType = genmHllapiType.TANDEM Then 'TANDEM

            ' For TANDEM, both the DLL return and the HLLAPI code must be 0 before any bytes are
            ' decoded.
            If intDllFunctionReturn = 0 Then

                If lngHllApiReturn = 0 Then

                    'So far so good

                Else
                    'Failed the HLLAPI function call
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, _
                                                                                       "intFunctionReturn returned SUCCESS(0) -> " & _
                                                                                       "But venmReturnCode = " & lngHllApiReturn.ToString & " -> Return False (Failure)", , , , genmTraceLineColor.tlBlueH)
                    End If
                    GoTo EXIT_LOCATION
                End If

            Else

                'Failed DLL function call
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, _
                                                                                   "The TANDEM function call FAILED -> " & _
                                                                                   "intFunctionReturn = " & CStr(intDllFunctionReturn), , , True)
                End If
                GoTo EXIT_LOCATION

            End If

        Else
            ' Non-TANDEM emulators are judged only on the HLLAPI code. A failure skips decoding
            ' and returns zeros without a trace line.
            If lngHllApiReturn = 0 Then

                'So far so good
                'This is a simple get, so just copy the appropriate results

            Else
                'Failed the HLLAPI function call
                GoTo EXIT_LOCATION
            End If
        End If

        'Get the host type char, and convert the char to the friendly entry.
        strHostTypeChar = String.Empty

        ' The host type is a single character, at offset 12 in the PComm4 layout and at offset 9
        ' otherwise.
        If mobjEmulatorDef.PComm4Default = True Then
            byteSize = 12
        Else
            byteSize = 9
        End If
        ' Chr maps the byte through the system code page. ConvertHostTypeCharToEnum then turns
        ' that character into a genmHostType value.
        strHostTypeChar = Chr(objByteArray(byteSize)).ToString
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, _
                                                                           "Extracted Host Type char -> " & _
                                                                           "(strHostTypeChar='" & strHostTypeChar & "')", , , , genmTraceLineColor.tlBlueH)
        End If

        'Convert the character to the friendly Hosttype entry
        venmHostType = ConvertHostTypeCharToEnum(strHostTypeChar)

        'Retrieve the total column and row values
        If mobjEmulatorDef.PComm4Default = True Then
            ' Rows are read from offsets 14–15 and columns from 16–17 in the PComm4 layout, or
            ' from 11–12 and 13–14 otherwise. Both pairs fit inside the 20- and 18-byte buffers.
            byteSize = 14
            intColsByte = 16
        Else
            byteSize = 11
            intColsByte = 13
        End If
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, _
                                                                           "BEFORE extracting Rows (byte " & CStr(byteSize) & ") " & _
                                                                           "and Cols (byte " & CStr(intColsByte) & ")", , , , genmTraceLineColor.tlBlueH)
        End If

        ' BitConverter reads two bytes in the machine's byte order, low byte first on a
        ' little-endian machine. For example, bytes 0x18, 0x00 give 24 rows and 0x50, 0x00 give 80
        ' columns. Rows are read as signed and columns as unsigned 16-bit values.
        intTempTotalRows = System.BitConverter.ToInt16(objByteArray, byteSize)
        intTempTotalCols = System.BitConverter.ToUInt16(objByteArray, intColsByte)

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, _
                                                                           "AFTER extracting Rows " & _
                                                                           "(intTempTotalRows=" & CStr(intTempTotalRows) & ") " & _
                                                                           "and Cols " & _
                                                                           "(intTempTotalCols=" & CStr(intTempTotalCols) & ")", , , , genmTraceLineColor.tlBlueH)
        End If

        ' A zero or negative dimension makes the function return False even though both return
        ' codes passed.
        If (intTempTotalRows > 0 And intTempTotalCols > 0) Then

            'So far so good

            blnFunctionReturn = True

        End If

EXIT_LOCATION:

        'Call exiting routine
        On Error Resume Next

        ' Every failure, including the branches that jump here, zeroes the dimensions before they
        ' are copied out, so a caller sees 0 x 0 rather than partial values.
        If blnFunctionReturn = False Then
            intTempTotalRows = 0
            intTempTotalCols = 0
        End If

        intRows = intTempTotalRows
        intCols = intTempTotalCols

        'Show debugging
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, _
                                                                           "Returning " & CStr(blnFunctionReturn).ToUpper & " -> " & _
                                                                           "(intRows=" & CStr(intRows) & ")(intCols=" & CStr(intCols) & ")", , , , genmTraceLineColor.tlBlueH)
            mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod, 2, genmTraceLineColor.tlBlueH)
        End If

        Return blnFunctionReturn

ROUTINE_ERROR:

        Dim intErrLogErrorNumber As Integer = Err.Number
        Dim strErrLogErrorDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, _
                                                                          intErrLogErrorNumber, strErrLogErrorDescription, _
                                                                          2)
        End If

        PrintDebugMessage(MethodInfo.GetCurrentMethod, intErrLogErrorNumber, strErrLogErrorDescription)

        ' After logging, execution continues with the statement after the failing one. The exit
        ' block still zeroes the outputs if success was never recorded.
        Resume Next

    End Function

    ''' <summary>
    ''' Returns the session window's left, top, width and height using HLLAPI function 103,
    ''' computing width as right minus left and height as bottom minus top. Every output is set at
    ''' EXIT_LOCATION: the decoded values on success and 0 otherwise. strShortName, when given,
    ''' overrides mstrShortName. With both names empty, the call is skipped and the function returns
    ''' False.
    ''' </summary>
    Public Function FUNCT_WindowStatus_104(ByRef intLeft As Integer, ByRef intTop As Integer, _
                                           ByRef intWidth As Integer, ByRef intHeight As Integer, _
                                           Optional strShortName As String = "") As Boolean

        ' Unlike the other functions here, this handler resumes at EXIT_LOCATION, so any runtime
        ' error abandons the remaining steps.
        On Error GoTo ROUTINE_ERROR

        'Declare local variables
        Dim blnFunctionReturn As Boolean = False
        ' Start index of the 16 coordinate bytes. It stays 0 if the backward scan finds no
        ' non-space byte.
        Dim I As Integer
        Dim lngBufferLen As UInteger
        Dim objByteArray() As Byte = Nothing
        Dim lngHllApiReturn As genmHLLAPIReturnCode = 0 'Initialize for safety
        Dim intDllFunctionReturn As Integer = -1

        'Used in the Get calls
        Dim intLocalLeft As Integer
        Dim intLocalTop As Integer
        Dim intLocalWidth As Integer
        Dim intLocalHeight As Integer
        ' Index for the backward scan over the buffer.
        Dim intLocalCount As Integer

        'Call entering routine
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod, 2, genmTraceLineColor.tlBlueH)
        End If

        'Check for both variables empty.  We need at least one.
        If mstrShortName = "" And _
           strShortName = "" Then
            ' Neither name is available to put in byte 0, so nothing is sent, and the outputs are
            ' zeroed at exit.
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, _
                                                                               "WARNING:  mstrShortName='' " & _
                                                                               "AND strShortName='' " & _
                                                                               "-> ABORT Function!", , , True)
            End If
        Else

            'Get value for the attachment
            lngBufferLen = 20
            ' A 20-byte buffer of spaces. Only byte 0 is then set, from the first character of the
            ' chosen short name.
            objByteArray = System.Text.Encoding.Default.GetBytes(Space(CInt(lngBufferLen)))

            'Does this emulator work with the default (strShortName would be the attached ID)
            If strShortName <> "" Then
                'Use the session passed into this class with the Get/Let Press Enter Attachment Property
                objByteArray(0) = CByte(Asc(strShortName))
            Else
                'Then use the default class session property
                objByteArray(0) = CByte(Asc(mstrShortName))
            End If

            'Query Window Coordinates (HLLAPI function 103)
            If FTHLLAPI(103, _
                        objByteArray, _
                        1, _
                        lngHllApiReturn, _
                        intDllFunctionReturn) = False Then
                GoTo EXIT_LOCATION
            End If

            If mobjDiagnostics IsNot Nothing Then
                ' The raw buffer is traced before decoding, so the located coordinate block can be
                ' checked.
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, FriendlyByteString(objByteArray), , , , genmTraceLineColor.tlBlueH)
            End If

            'NORMAL EXECUTION
            'NOTE:  ALWAYS go from the BACK of the array to the FRONT
            For intLocalCount = objByteArray.GetUpperBound(0) To objByteArray.GetLowerBound(0) Step -1

                If objByteArray(intLocalCount) <> 32 Then
                    'The last byte that is not a space ends the coordinate data
                    I = intLocalCount - 15
                    Exit For
                End If
            Next

            ' Each coordinate is a 16-bit value with the low byte first, computed as the high byte
            ' times 256 plus the low byte. Values above 32767 are made negative, so bytes 0xFF,
            ' 0xFF give 65535 - 65536 = -1 and bytes 0x10, 0x00 give 16.
            intLocalLeft = objByteArray(I + 1)
            intLocalLeft = intLocalLeft * 256
            intLocalLeft = intLocalLeft + objByteArray(I)
            If intLocalLeft > 32767 Then intLocalLeft = intLocalLeft - 65536

            ' The values sit 4 bytes apart: left at I, bottom at I+4, right at I+8 and top at
            ' I+12. Only the low two bytes of each are read.
            I = I + 4

            ' intLocalHeight holds the bottom edge, as the trace label B shows. The height itself
            ' is derived at exit.
            intLocalHeight = objByteArray(I + 1)
            intLocalHeight = intLocalHeight * 256
            intLocalHeight = intLocalHeight + objByteArray(I)
            If intLocalHeight > 32767 Then intLocalHeight = intLocalHeight - 65536

            I = I + 4

            ' intLocalWidth holds the right edge, labelled R in the trace.
            intLocalWidth = objByteArray(I + 1)
            intLocalWidth = intLocalWidth * 256
            intLocalWidth = intLocalWidth + objByteArray(I)
            If intLocalWidth > 32767 Then intLocalWidth = intLocalWidth - 65536

            I = I + 4

            ' The last value, at I+12 and I+13, is the top edge.
            intLocalTop = objByteArray(I + 1)
            intLocalTop = intLocalTop * 256
            intLocalTop = intLocalTop + objByteArray(I)
            If intLocalTop > 32767 Then intLocalTop = intLocalTop - 65536

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, _
                                                                               "Coordinates -> " & _
                                                                               "(L=" & CStr(intLocalLeft) & ")" & _
                                                                               "(B=" & CStr(intLocalHeight) & ")" & _
                                                                               "(R=" & CStr(intLocalWidth) & ")" & _
                                                                               "(T=" & CStr(intLocalTop) & ")" & _
                                                                               "(W=" & CStr(intLocalWidth - intLocalLeft) & ")" & _
                                                                               "(H=" & CStr(intLocalHeight - intLocalTop) & ")", , , , genmTraceLineColor.tlBlueH)
            End If

            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, FriendlyReturnCodeDetails(lngHllApiReturn), , , , genmTraceLineColor.tlBlueH)
            End If

            ' The coordinates are decoded before the return codes are checked, but they are copied
            ' out only if blnFunctionReturn becomes True below.
            If mobjEmulatorDef.HllapiType = genmHllapiType.TANDEM Then

                If intDllFunctionReturn = 0 Then

                    If lngHllApiReturn = 0 Then

                        'So far so good

                        blnFunctionReturn = True

                    Else

                        'Failed the HLLAPI function call
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, _
                                                                                           "intFunctionReturn returned SUCCESS(0) -> " & _
                                                                                           "But venmReturnCode = " & lngHllApiReturn.ToString & " -> Return False (Failure)", , , , genmTraceLineColor.tlBlueH)
                        End If
                    End If
                Else

                    'Failed DLL function call
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, _
                                                                                       "The TANDEM function call FAILED -> " & _
                                                                                       "intFunctionReturn = " & CStr(intDllFunctionReturn), , , True)
                    End If
                End If

            Else

                ' Non-TANDEM emulators are judged on the HLLAPI code alone.
                If lngHllApiReturn = 0 Then

                    'So far so good

                    blnFunctionReturn = True

                Else
                    'Failed the HLLAPI function call
                End If
            End If
        End If

EXIT_LOCATION:

        'Call exiting routine
        On Error Resume Next

        'Start: Populate user-defined structure
        If blnFunctionReturn = True Then

            ' Example: L=10, T=20, R=810 and B=620 give intLeft=10, intTop=20, intWidth=800 and
            ' intHeight=600.
            intLeft = intLocalLeft
            intTop = intLocalTop
            intWidth = intLocalWidth - intLocalLeft
            intHeight = intLocalHeight - intLocalTop

        Else
            ' Every failure, including the empty-name abort and any runtime error, reports an
            ' empty rectangle.
            intLeft = 0
            intTop = 0
            intWidth = 0
            intHeight = 0
        End If

        'Show debugging
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod, "Returning " & CStr(blnFunctionReturn).ToUpper & _
                                                                           " -> (intLeft=" & CStr(intLeft) & ")(intTop=" & CStr(intTop) & ")" & _
                                                                           "(intWidth=" & CStr(intWidth) & ")(intHeight=" & CStr(intHeight) & ")", _
                                                                           , , , genmTraceLineColor.tlBlueH)
            mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod, 2, genmTraceLineColor.tlBlueH)
        End If

        Return blnFunctionReturn

ROUTINE_ERROR:

        Dim intErrLogErrorNumber As Integer = Err.Number
        Dim strErrLogErrorDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(MethodInfo.GetCurrentMethod, _
                                                                          intErrLogErrorNumber, strErrLogErrorDescription, _
                                                                          2)
        End If

        PrintDebugMessage(MethodInfo.GetCurrentMethod, intErrLogErrorNumber, strErrLogErrorDescription)

        ' Resume EXIT_LOCATION clears the error and jumps to the exit block, where the outputs are
        ' zeroed unless success had already been recorded.
        Resume EXIT_LOCATION

    End Function

End Class
