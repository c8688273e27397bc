' Resolves special token values as text: the abbreviated names of the first weekday and first
' weekend day of a month, the application directory, path and permission level, the calling task's
' name, and properties of the current target image. Each function reads shared class state, such
' as session settings, the current user, the core security object, abort state, the task stack,
' the image target and diagnostics, and turns it into a string. The two date functions report
' success through a Boolean and pass their text back through a ByRef argument. The rest return the
' text directly and fall back to an empty string or "0". Errors are handled inside the functions,
' and steps are written to the diagnostics trace when tracing is on.
#Region "Imports"
Imports JalriRel
Imports EvlaRo
Imports GalvoTra
Imports FTScriptProject
Imports QuaneRio
Imports FTWin32
Imports FenreBex

#End Region  'Imports

Partial Public Class CEngine_Tokens

#Region "Declarations"

#Region "Private Member Variables"

    'BTN-361 - Changed to use the main Core object to query from here.

    '041--begin
    '041--end

#End Region 'Private Member Variables

#End Region 'Declarations

#Region "Methods"

#Region "Private Methods"

    ''' <summary>
    ''' This routine will get the abbreviation of the first weekday name in a given month.
    ''' </summary>
    ''' <param name="strDate">The strDate parameter lets the user specify the month and year 
    ''' to be used to search for the first weekday.</param>
    ''' <param name="strResult">The strResult will contain the abbreviation of the
    ''' first weekday in a given month.</param>
    ''' <revision number="BTN-544" date="06/15/2009">
    '''     <comments>Original code.</comments>
    ''' </revision>
    ''' <revision number="BTN-604" date="07/21/2009">
    '''     <comments>Renamed to avoid confliction with CTokens object.</comments>
    ''' </revision>
    Private Function FirstWeekDayAbbreviationInMonth(ByRef strResult As String, 
                Optional ByVal strDate As String = "") As Boolean

        ' The trace depth and colour are used for both the enter and the exit trace entries, so
        ' the two entries pair up in the trace output.
        Const cintTraceDepth As Integer = 0
        Const cenmTraceLineColor As genmTraceLineColor = genmTraceLineColor.TokenFunc

        'For error-handeling...
        Dim intErrNum As Integer
        Dim strErrDescription As String

        ' Captured once at entry, so the value that is logged and the value used for a missing
        ' date are the same moment.
        Dim datNow As Date = Now ' Assume it is "now" because no string was sent in
        Dim strDayName As String = String.Empty 'stores the day name 

        ' The ?. check treats a missing diagnostics object the same as tracing being off.
        If mobjDiagnostics?.IsTraceOn Then _
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), cintTraceDepth, cenmTraceLineColor)

        ' From here a runtime error jumps to ErrHandler, which logs it and resumes at the
        ' statement after the one that failed.
        On Error GoTo ErrHandler

        'Start out being optimistic...
        FirstWeekDayAbbreviationInMonth = False
        ' The result is cleared first, so an early exit through EndFunction leaves an empty
        ' abbreviation alongside the False return.
        strResult = ""

        ' An omitted or empty strDate means the current month; any other text must parse as a
        ' date, or the function returns False.
        If Len(strDate) = 0 Then
            If mobjDiagnostics?.IsTraceOn Then _
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                "The date field was not provieded, the current date is -> [" & datNow & "].")

            ' The Date is implicitly converted to its string form, so the same string argument can
            ' be handed to DayNameInMonth below.
            strDate = datNow
        ElseIf Not IsDate(strDate) Then
            If mobjDiagnostics?.IsTraceOn Then 
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                        "The provided value was not a date.")
            End If
            ' Skips the lookup entirely; the return value is still False and strResult is empty.
            GoTo EndFunction
        End If
        ' get the first weekday name in a month: sunday - saturday
        If Not DayNameInMonth(strDayName, genmDayInMonth.eWeekDay, strDate) Then
            ' the call to DayNameInMonth() Failed!
            If mobjDiagnostics?.IsTraceOn Then _
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                "The call to DayNameInMonth() to get the first weekday in the month FAILED!")

            ' A failed lookup is reported the same way as a bad date: False with an empty result.
            GoTo EndFunction
        End If

        ' Setup the select case there based on the first week day name found
        Select Case UCase(strDayName)
            ' The match is on uppercased English day names, so DayNameInMonth is expected to
            ' return names like "Tuesday". The number passed to WeekdayName is the day's position,
            ' counting Sunday as 1.
            Case "SUNDAY"
                strResult = WeekdayName(1, True, FirstDayOfWeek.Sunday)
            Case "MONDAY"
                ' WeekdayName with True returns the culture's abbreviated name; for example, a
                ' first weekday of "Monday" maps to WeekdayName(2, True, Sunday), which is "Mon"
                ' under an English culture.
                strResult = WeekdayName(2, True, FirstDayOfWeek.Sunday)
            Case "TUESDAY"
                strResult = WeekdayName(3, True, FirstDayOfWeek.Sunday)
            Case "WEDNESDAY"
                strResult = WeekdayName(4, True, FirstDayOfWeek.Sunday)
            Case "THURSDAY"
                strResult = WeekdayName(5, True, FirstDayOfWeek.Sunday)
            Case "FRIDAY"
                strResult = WeekdayName(6, True, FirstDayOfWeek.Sunday)
            Case "SATURDAY"
                strResult = WeekdayName(7, True, FirstDayOfWeek.Sunday)
            ' Any other text, including an empty string, leaves strResult empty, and the function
            ' returns False.
            Case Else
                If mobjDiagnostics?.IsTraceOn Then 
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                            "Unexpected week day value.")
                End If
                GoTo EndFunction
        End Select
        ' Set after a day name was matched and its abbreviation stored in strResult.
        FirstWeekDayAbbreviationInMonth = True
 
' Common exit for success and failure. Errors are suppressed from here, so writing the trace exit
' cannot send control back to ErrHandler.
EndFunction:
        On Error Resume Next

        ' Without a diagnostics object there is no trace exit to write, so the function returns
        ' straight away.
        If mobjDiagnostics Is Nothing Then
            Exit Function
        End If

        If mobjDiagnostics.IsTraceOn Then _
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), cintTraceDepth, cenmTraceLineColor)
        Exit Function
ErrHandler:
        intErrNum = Err.Number
        strErrDescription = Err.Description
        If mobjDiagnostics?.IsTraceOn Then _
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
            "Error " & intErrNum & ": '" & strErrDescription)

        ' Resume Next continues with the statement after the failing one, so the function keeps
        ' going rather than returning at once; the return value is whatever later steps set.
        Resume Next
    End Function

    ''' <summary>
    ''' This routine will get the abbreviation of the first weekend day name in a given month.
    ''' </summary>
    ''' <param name="strDate">The strDate parameter lets the user specify the month and year 
    ''' to be used to search for the first weekend day.</param>
    ''' <param name="strResult">The strResult will contain the abbreviation of the
    ''' first weekend day in a given month.</param>
    ''' <revision number="BTN-544" date="06/15/2009">
    '''     <comments>Original code.</comments>
    ''' </revision>
    ''' <revision number="BTN-604" date="07/21/2009">
    '''     <comments>Renamed to avoid confliction with CTokens object.</comments>
    ''' </revision>
    Private Function FirstWeekendDayAbbreviationInMonth(ByRef strResult As String, 
                Optional ByVal strDate As String = "") As Boolean

        ' Same trace settings as the weekday version. The two functions differ only in the
        ' genmDayInMonth value passed to DayNameInMonth and in the extra result trace before
        ' returning.
        Const cintTraceDepth As Integer = 0
        Const cenmTraceLineColor As genmTraceLineColor = genmTraceLineColor.TokenFunc

        'For error-handeling...
        Dim intErrNum As Integer
        Dim strErrDescription As String

        Dim datNow As Date = Now ' Assume it is "now" because no string was sent in
        Dim strDayName As String = String.Empty 'stores the day name 

        If mobjDiagnostics?.IsTraceOn Then _
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), cintTraceDepth, cenmTraceLineColor)

        On Error GoTo ErrHandler

        'Start out being optimistic...
        FirstWeekendDayAbbreviationInMonth = False
        strResult = ""

        If Len(strDate) = 0 Then
            If mobjDiagnostics?.IsTraceOn Then _
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                "The date field was not provieded the current date is -> [" & datNow & "].")

            ' As in the weekday version, the current date as a string stands in for a missing one,
            ' which selects the current month.
            strDate = datNow
        ElseIf Not IsDate(strDate) Then
            If mobjDiagnostics?.IsTraceOn Then 
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                        "The provided value was not a date.")
            End If
            GoTo EndFunction
        End If
        ' get the first weekend day in a month: sunday - saturday
        If Not DayNameInMonth(strDayName, genmDayInMonth.eWeekend, strDate) Then
            ' the call to DayNameInMonth() Failed!
            If mobjDiagnostics?.IsTraceOn Then _
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                "The call to DayNameInMonth() to get the first weekend day in the month FAILED!")

            ' Returns False with an empty strResult, as for an invalid date.
            GoTo EndFunction
        End If

        ' Setup the select case there based on the first week day name found
        Select Case UCase(strDayName)
            ' Same uppercase English name match as in FirstWeekDayAbbreviationInMonth; for
            ' example, a first weekend day of "Saturday" gives WeekdayName(7, True, Sunday), which
            ' is "Sat" under an English culture.
            Case "SUNDAY"
                strResult = WeekdayName(1, True, FirstDayOfWeek.Sunday)
            Case "MONDAY"
                strResult = WeekdayName(2, True, FirstDayOfWeek.Sunday)
            Case "TUESDAY"
                strResult = WeekdayName(3, True, FirstDayOfWeek.Sunday)
            Case "WEDNESDAY"
                strResult = WeekdayName(4, True, FirstDayOfWeek.Sunday)
            Case "THURSDAY"
                strResult = WeekdayName(5, True, FirstDayOfWeek.Sunday)
            Case "FRIDAY"
                strResult = WeekdayName(6, True, FirstDayOfWeek.Sunday)
            Case "SATURDAY"
                strResult = WeekdayName(7, True, FirstDayOfWeek.Sunday)
            Case Else
                If mobjDiagnostics?.IsTraceOn Then 
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                            "Unexpected week day value.")
                End If
                GoTo EndFunction
        End Select
        ' Logs the chosen abbreviation before success is set, so the trace shows what the caller
        ' receives.
        If mobjDiagnostics?.IsTraceOn Then _
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
            "The strResutl is [" & strResult & "].")

        FirstWeekendDayAbbreviationInMonth = True
 
' Shared exit: errors are ignored here, the function returns early when there is no diagnostics
' object, and otherwise the trace exit is written.
EndFunction:
        On Error Resume Next

        If mobjDiagnostics Is Nothing Then
            Exit Function
        End If

        If mobjDiagnostics.IsTraceOn Then _
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), cintTraceDepth, cenmTraceLineColor)
        Exit Function
' Logs the error number and text, then resumes at the next statement, as in the weekday version.
ErrHandler:
        intErrNum = Err.Number
        strErrDescription = Err.Description
        If mobjDiagnostics?.IsTraceOn Then _
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
            "Error " & intErrNum & ": '" & strErrDescription)

        Resume Next
    End Function

    ''' <summary>
    ''' Returns the executable's directory from the session settings and adds a trailing backslash
    ''' when it is missing, so callers can append a file name directly.
    ''' </summary>
    Private Function GetSpecialTokenValue_AppDirectory() As String

        Dim strResult As String
        Dim blnSuccess As Boolean = False

        strResult = String.Empty

        ' Errors are ignored statement by statement here, so a failure skips only the line that
        ' raised it.
        On Error Resume Next

        strResult = mobjSessionSettings.ExePath

        ' For example, "C:\Tools" becomes "C:\Tools\", while "C:\Tools\" is left unchanged.
        If Not strResult.EndsWith("\") Then
            strResult &= "\"
        End If

        blnSuccess = True

SafeExit:
        On Error Resume Next
        If blnSuccess = False Then
            strResult = String.Empty
        End If

        ' The function name is assigned in one place, so every path returns the same variable.
        GetSpecialTokenValue_AppDirectory = strResult
        Exit Function

ErrHandler:
        Dim intErrNum As Integer = Err.Number ' Cache error values.
        Dim strErrDescription As String = Err.Description
        GoTo SafeExit
    End Function

    ''' <summary>
    ''' Returns the full path of the application executable by joining the session's executable
    ''' directory and executable name.
    ''' </summary>
    Private Function GetSpecialTokenValue_AppPath() As String

        Dim strResult As String
        Dim blnSuccess As Boolean = False

        strResult = String.Empty

        On Error Resume Next

        'BTN-361 - Updated to use FileSystem.CombinePath()...
        With mobjSessionSettings
            ' CombinePath inserts the separator between the two parts; for example, "C:\Tools" and
            ' "App.exe" give "C:\Tools\App.exe". If the call raises, Resume Next leaves strResult
            ' empty.
            strResult = FileIO.FileSystem.CombinePath(.ExePath, .AppExeName)
        End With

        blnSuccess = True

SafeExit:
        On Error Resume Next
        If blnSuccess = False Then
            strResult = String.Empty
        End If

        GetSpecialTokenValue_AppPath = strResult
        Exit Function

ErrHandler:
        Dim intErrNum As Integer = Err.Number ' Cache error values.
        Dim strErrDescription As String = Err.Description
        GoTo SafeExit
    End Function

    ''' <summary>
    ''' Returns the display name of the current user's access level, as supplied by the core
    ''' security object.
    ''' </summary>
    Private Function GetSpecialTokenValue_AppPermissionLevel() As String

        Dim strResult As String
        Dim blnSuccess As Boolean = False

        strResult = String.Empty

        On Error Resume Next

        ' Each recognised level is passed straight through to UserAccessLevelNameFromType.
        Select Case mobjCurrentUser.UserAccessLevel
            Case genmUserAccessLevel.AccessBasic
                strResult = mobjCore.AppSecurity.UserAccessLevelNameFromType(genmUserAccessLevel.AccessBasic)
            Case genmUserAccessLevel.AccessDeveloper
                strResult = mobjCore.AppSecurity.UserAccessLevelNameFromType(genmUserAccessLevel.AccessDeveloper)
            Case genmUserAccessLevel.AccessAdministrator
                strResult = mobjCore.AppSecurity.UserAccessLevelNameFromType(genmUserAccessLevel.AccessAdministrator)
            Case genmUserAccessLevel.AccessFull
                strResult = mobjCore.AppSecurity.UserAccessLevelNameFromType(genmUserAccessLevel.AccessFull)
            ' Any level outside the four listed is reported under the AccessUnknown name rather
            ' than its own.
            Case Else
                strResult = mobjCore.AppSecurity.UserAccessLevelNameFromType(genmUserAccessLevel.AccessUnknown)
        End Select

        blnSuccess = True

SafeExit:
        On Error Resume Next
        If blnSuccess = False Then
            strResult = String.Empty
        End If

        GetSpecialTokenValue_AppPermissionLevel = strResult
        Exit Function

ErrHandler:
        Dim intErrNum As Integer = Err.Number ' Cache error values.
        Dim strErrDescription As String = Err.Description
        GoTo SafeExit
    End Function

    ''' <summary>
    ''' Returns the name of the task that called the current one, or an empty string when there is
    ''' none.
    ''' </summary>
    Private Function GetSpecialTokenValue_CallingTask() As String

        Dim strResult As String
        Dim blnSuccess As Boolean = False

        strResult = String.Empty

        ' Unlike the application functions above, errors here jump to ErrHandler, and the result
        ' is then cleared.
        On Error GoTo ErrHandler

        If mobjDiagnostics?.IsTraceOn Then _
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(),
                cintTraceDepth, genmTraceLineColor.Flow1)

        ' While a script error is being handled by an error task, the task where the error
        ' occurred counts as the caller and takes precedence over the stack. An empty
        ' ErrorLocTaskName falls through to the stack check.
        If mobjAbort.ScriptError IsNot Nothing AndAlso
           mobjAbort.ScriptError.ErrorLocTaskName <> "" Then
            If mobjDiagnostics?.IsTraceOn Then _
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                    "Detected that a Script error is being handled via an Error Task.", cintTraceDepth, 0, False,
                    genmTraceLineColor.Flow1)

            strResult = mobjAbort.ScriptError.ErrorLocTaskName
        Else
            If mobjDiagnostics?.IsTraceOn Then _
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                    "Detected that the Script is NOT in an Error Task.", cintTraceDepth, 0, False, genmTraceLineColor.Flow1)

            ' With one item or none on the stack there is no caller, and the result stays empty.
            If mobjStack.StackItems.Count > 1 Then
                'A StackCount of 1 (or 0) meant there is NO calling Task!!!  
                If mobjDiagnostics?.IsTraceOn Then _
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                        "Stack count is more than 1, so there IS a calling Task.", cintTraceDepth, 0, False, genmTraceLineColor.Flow1)

                ' Reads the item at position Count - 1; for example, with three stack items,
                ' position 2.
                strResult = mobjStack.StackItems(mobjStack.StackItems.Count - 1).TaskName
            Else
                If mobjDiagnostics?.IsTraceOn Then _
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                        "Stack count is 1 (or 0), therefore there is NO calling Task.", cintTraceDepth, 0, False, genmTraceLineColor.Flow1)
            End If
        End If

        blnSuccess = True

SafeExit:
        On Error Resume Next
        ' blnSuccess is still False when control comes here from ErrHandler, so a failure returns
        ' an empty string rather than a partial value.
        If blnSuccess = False Then
            strResult = String.Empty
        End If

        If mobjDiagnostics?.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(),
                "Returning -> (strResult='" & strResult & "')", cintTraceDepth, 0, False, genmTraceLineColor.Flow1)

            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(),
                cintTraceDepth, genmTraceLineColor.Flow1)
        End If

        GetSpecialTokenValue_CallingTask = strResult
        Exit Function

' The error is traced only when diagnostics exist and tracing is on. Control then goes to SafeExit
' instead of resuming.
ErrHandler:
        Dim intErrNum As Integer = Err.Number ' Cache error values.
        Dim strErrDescription As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then _
            If mobjDiagnostics.IsTraceOn Then _
                    mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum,
                    strErrDescription, cintTraceDepth, genmTraceLineColor.ErrorBasicItem)

        'BTN-392 - Don't resume from backup location, go to SafeExit.
        GoTo SafeExit
    End Function

#Region "Added for supporting Image references (BTN-41)"

    ''' <summary>
    ''' Returns the directory of the current target image, or an empty string when no image target
    ''' is set or the lookup fails.
    ''' </summary>
    Private Function GetSpecialTokenValue_ImageDirectory() As String

        Dim strResult As String = String.Empty

        On Error GoTo ErrHandler

        ' A missing image target is a normal case, not an error, so the default result is returned
        ' without tracing.
        If mobjTarget_Images Is Nothing Then
            ' OK, nothing to do here...
        Else
            strResult = mobjTarget_Images.GetImageDirectory
        End If

SafeExit:
        On Error Resume Next
 
        GetSpecialTokenValue_ImageDirectory = strResult
        Exit Function

ErrHandler:
        Dim intErrNum As Integer = Err.Number  ' Cache error values.
        Dim strErrDescription As String = Err.Description

        If mobjDiagnostics?.IsTraceOn Then _
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, _
                strErrDescription, cintTraceDepth, genmTraceLineColor.ErrorBasicItem)

        GoTo SafeExit
    End Function

    ''' <summary>
    ''' Returns the current target image's file value, or an empty string when there is no image
    ''' target or on error.
    ''' </summary>
    Private Function GetSpecialTokenValue_ImageFile() As String

        Dim strResult As String = String.Empty

        On Error GoTo ErrHandler

        If mobjTarget_Images Is Nothing Then
            ' OK, nothing to do here...
        Else
            strResult = mobjTarget_Images.GetImageFile
        End If

SafeExit:
        On Error Resume Next
 
        GetSpecialTokenValue_ImageFile = strResult
        Exit Function

ErrHandler:
        Dim intErrNum As Integer = Err.Number  ' Cache error values.
        Dim strErrDescription As String = Err.Description

        If mobjDiagnostics?.IsTraceOn Then _
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, _
                strErrDescription, cintTraceDepth, genmTraceLineColor.ErrorBasicItem)

        GoTo SafeExit
    End Function

    ''' <summary>
    ''' Returns the current target image's file extension, or an empty string when no image target
    ''' is set or on error.
    ''' </summary>
    Private Function GetSpecialTokenValue_ImageFileExt() As String

        Dim strResult As String = String.Empty

        On Error GoTo ErrHandler

        If mobjTarget_Images Is Nothing Then
            ' OK, nothing to do here...
        Else
            strResult = mobjTarget_Images.GetImageFileExt
        End If

SafeExit:
        On Error Resume Next
 
        GetSpecialTokenValue_ImageFileExt = strResult

        Exit Function

ErrHandler:
        Dim intErrNum As Integer = Err.Number  ' Cache error values.
        Dim strErrDescription As String = Err.Description

        If mobjDiagnostics?.IsTraceOn Then _
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, _
                strErrDescription, cintTraceDepth, genmTraceLineColor.ErrorBasicItem)

        GoTo SafeExit
    End Function

    ''' <summary>
    ''' Returns the current target image's height as text. The default is "0" rather than empty, so
    ''' the result still reads as a number.
    ''' </summary>
    Private Function GetSpecialTokenValue_ImageHeight() As String

        Dim strResult As String = "0"

        On Error GoTo ErrHandler

        If mobjTarget_Images Is Nothing Then
            ' OK, nothing to do here...
        Else
            ' If GetImageHeight raises, the assignment does not happen, and "0" is returned after
            ' the error is traced.
            strResult = mobjTarget_Images.GetImageHeight
        End If

SafeExit:
        On Error Resume Next
 
        GetSpecialTokenValue_ImageHeight = strResult

        Exit Function

ErrHandler:
        Dim intErrNum As Integer = Err.Number  ' Cache error values.
        Dim strErrDescription As String = Err.Description

        If mobjDiagnostics?.IsTraceOn Then _
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, _
                strErrDescription, cintTraceDepth, genmTraceLineColor.ErrorBasicItem)

        GoTo SafeExit
    End Function

    ''' <summary>
    ''' Returns the current target image's name, or an empty string when no image target is set or
    ''' on error.
    ''' </summary>
    Private Function GetSpecialTokenValue_ImageName() As String

        Dim strResult As String = String.Empty

        On Error GoTo ErrHandler

        If mobjTarget_Images Is Nothing Then
            ' OK, nothing to do here...
        Else
            strResult = mobjTarget_Images.GetImageName
        End If

SafeExit:
        On Error Resume Next

        GetSpecialTokenValue_ImageName = strResult

        Exit Function

ErrHandler:
        Dim intErrNum As Integer = Err.Number  ' Cache error values.
        Dim strErrDescription As String = Err.Description

        If mobjDiagnostics?.IsTraceOn Then _
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, _
                strErrDescription, cintTraceDepth, genmTraceLineColor.ErrorBasicItem)

        GoTo SafeExit
    End Function

    ''' <summary>
    ''' Returns the current target image's path, or an empty string when no image target is set or
    ''' on error.
    ''' </summary>
    Private Function GetSpecialTokenValue_ImagePath() As String

        Dim strResult As String = String.Empty

        On Error GoTo ErrHandler

        If mobjTarget_Images Is Nothing Then
            ' OK, nothing to do here...
        Else
            strResult = mobjTarget_Images.GetImagePath
        End If

SafeExit:
        On Error Resume Next

        GetSpecialTokenValue_ImagePath = strResult

        Exit Function

ErrHandler:
        Dim intErrNum As Integer = Err.Number  ' Cache error values.
        Dim strErrDescription As String = Err.Description

        If mobjDiagnostics?.IsTraceOn Then _
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, _
                strErrDescription, cintTraceDepth, genmTraceLineColor.ErrorBasicItem)

        GoTo SafeExit
    End Function

    ''' <summary>
    ''' Returns the current target image's width as text, with the same "0" default as the height.
    ''' </summary>
    Private Function GetSpecialTokenValue_ImageWidth() As String

        Dim strResult As String = "0"

        On Error GoTo ErrHandler

        If mobjTarget_Images Is Nothing Then
            ' OK, nothing to do here...
        Else
            strResult = mobjTarget_Images.GetImageWidth
        End If

SafeExit:
        On Error Resume Next

        GetSpecialTokenValue_ImageWidth = strResult
        Exit Function

ErrHandler:
        Dim intErrNum As Integer = Err.Number  ' Cache error values.
        Dim strErrDescription As String = Err.Description

        ' Errors are traced but not raised, so a failed read and a missing image target both
        ' return "0".
        If mobjDiagnostics?.IsTraceOn Then _
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, _
                strErrDescription, cintTraceDepth, genmTraceLineColor.ErrorBasicItem)

        GoTo SafeExit
    End Function

#End Region 'Added for supporting Image references (BTN-41)

#End Region 'Private Methods

#End Region 'Methods

End Class
