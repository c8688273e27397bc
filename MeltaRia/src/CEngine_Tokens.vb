Option Strict Off
Option Explicit On

Imports JalriRel
Imports FTScriptProject
Imports GalvoTra
Imports FTWin32
Imports LansaVik

' ##ModelId=3AF57EE8009C
<ComClass()>
Partial Public Class CEngine_Tokens

    '*******************
    ' # INSTANTIATE REFERENCE OBJECTS
    '*******************
    Private mobjVariables As CVariables
    ''' <summary>
    ''' Lookup lists supplied by the host through the LookupLists property.
    ''' </summary>
    Private mobjLookupLists As CLookupLists
    ''' <summary>
    ''' Built in the constructor and not exposed by any property; GetFunctionDefFromFormulaToken
    ''' resolves function names against it.
    ''' </summary>
    Private mobjFunctionDefs As CFunctionDefs

    ''' <summary>
    ''' Built in the constructor and exposed only through the read-only SpecialItems property, so
    ''' callers can use it but not replace it.
    ''' </summary>
    Private mobjSpecialItems As CSpecialItems
    ''' <summary>
    ''' Two separate key-definition sets of the same type, filled by different setup methods in the
    ''' constructor.
    ''' </summary>
    Private mobjCtrlKeyDefs As CHllapiCtrlKeyDefs
    Private mobjTandemCtrlKeyDefs As CHllapiCtrlKeyDefs

    ''' <summary>
    ''' Supplies QuoteWrap for string parameters and numeric-format conversion for double fields.
    ''' </summary>
    Private mobjFTWin32 As CWin32Helper
    Private mobjSessionSettings As CSessionSettings

    ''' <summary>
    ''' Core engine; assigning it through the Core property also links it back to this instance.
    ''' </summary>
    Private mobjCore As CCore
    Private mobjCurrentUser As CUser
    Private mobjScriptProject As CScriptProject
    Private mobjEngine_ScriptControl As CEngine_ScriptControl
    Private mobjAbort As CAbort

    ''' <summary>
    ''' Stack and loop trackers are shared state handed in by the host, not created here.
    ''' </summary>
    Private mobjStack As CStack
    Private mobjLoopTrackers As CLoopTrackers

    ''' <summary>
    ''' Optional tracer: every use is guarded by a Nothing check and IsTraceOn, so leaving it unset
    ''' simply disables tracing.
    ''' </summary>
    Private mobjDiagnostics As EvlaRo.CDiag

    ''' <summary>
    ''' Created in the constructor and never exposed by a property.
    ''' </summary>
    Private mobjDataGenerator As CGeneric_DataGenerator
    ''' <summary>
    ''' Database engine used by GetFieldTokenValue to read the current record's fields.
    ''' </summary>
    Private mobjEngine_Database As CEngine_Database

    Private mobjTarget_Images As QuaneRio.CTarget_Images
    ''' <summary>
    ''' Carries Error_Action, which EvaluateFormula reads and GetFieldTokenValue writes to report
    ''' failures.
    ''' </summary>
    Private mobjRunSettings As CRunSettings
    '*******************


    '*******************
    ' # ASSIGN REFERENCE OBJECTS
    '*******************
    Public Property Abort() As CAbort
        Get
            Abort = mobjAbort
        End Get
        Set(ByVal Value As CAbort)
            mobjAbort = Value
        End Set
    End Property
    ''' <summary>
    ''' Besides storing the core, the setter registers this instance as the core's token engine
    ''' whenever the new value is not Nothing.
    ''' </summary>
    Public Property Core() As CCore
        Get
            Core = mobjCore
        End Get
        Set(ByVal Value As CCore)
            mobjCore = Value
            ' The core hands token translation (CCore.TranslateEntireString) to this engine.
            If Value IsNot Nothing Then Value.TokenEngine = Me
        End Set
    End Property
    Public Property CurrentUser() As CUser
        Get
            CurrentUser = mobjCurrentUser
        End Get
        Set(ByVal Value As CUser)
            mobjCurrentUser = Value
        End Set
    End Property
    ''' <summary>
    ''' Write-only: the tracer is set from outside and only read internally.
    ''' </summary>
    Public WriteOnly Property Diagnostics() As EvlaRo.CDiag
        Set(ByVal Value As EvlaRo.CDiag)
            mobjDiagnostics = Value
        End Set
    End Property
    Public Property Engine_Database() As CEngine_Database
        Get
            Engine_Database = mobjEngine_Database
        End Get
        Set(ByVal Value As CEngine_Database)
            mobjEngine_Database = Value
        End Set
    End Property
    Public Property Engine_ScriptControl() As CEngine_ScriptControl
        Get
            Engine_ScriptControl = mobjEngine_ScriptControl
        End Get
        Set(ByVal Value As CEngine_ScriptControl)
            mobjEngine_ScriptControl = Value
        End Set
    End Property
    Public Property LookupLists() As CLookupLists
        Get
            LookupLists = mobjLookupLists
        End Get
        Set(ByVal value As CLookupLists)
            mobjLookupLists = value
        End Set
    End Property
    Public Property LoopTrackers() As CLoopTrackers
        Get
            LoopTrackers = mobjLoopTrackers
        End Get
        Set(ByVal Value As CLoopTrackers)
            mobjLoopTrackers = Value
        End Set
    End Property
    Public Property RunSettings() As CRunSettings
        Get
            RunSettings = mobjRunSettings
        End Get
        Set(ByVal Value As CRunSettings)
            mobjRunSettings = Value
        End Set
    End Property
    Public Property ScriptProject() As CScriptProject
        Get
            ScriptProject = mobjScriptProject
        End Get
        Set(ByVal Value As CScriptProject)
            mobjScriptProject = Value
        End Set
    End Property
    Public Property SessionSettings() As CSessionSettings
        Get
            SessionSettings = mobjSessionSettings
        End Get
        Set(ByVal Value As CSessionSettings)
            mobjSessionSettings = Value
        End Set
    End Property
    ''' <summary>
    ''' Read-only because the instance is created in the constructor and owned here.
    ''' </summary>
    Public ReadOnly Property SpecialItems() As CSpecialItems
        Get
            SpecialItems = mobjSpecialItems
        End Get
    End Property
    Public Property Stack() As CStack
        Get
            Stack = mobjStack
        End Get
        Set(ByVal value As CStack)
            mobjStack = value
        End Set
    End Property
    Public Property Target_Images() As QuaneRio.CTarget_Images
        Get
            Target_Images = mobjTarget_Images
        End Get
        Set(ByVal Value As QuaneRio.CTarget_Images)
            mobjTarget_Images = Value
        End Set
    End Property
    Public Property Variables() As CVariables
        Get
            Variables = mobjVariables
        End Get
        Set(ByVal Value As CVariables)
            mobjVariables = Value
        End Set
    End Property
    '*******************

    Public Sub New()
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'TO DETERMINE IF AN ABEND HAS OCCURRED AND TERMINATED THIS CLASS,
        'START THE APPLICATION FROM SOURCE CODE AND SET A BREAKPOINT IN
        'THE CATCH BLOCK OF THIS CONSTRUCTOR.
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Try
            ' Helper objects are created in this order; if any step throws, the Catch swallows it,
            ' the remaining fields stay Nothing and the constructor still completes.
            mobjFTWin32 = New CWin32Helper
            mobjSpecialItems = New CSpecialItems
            mobjCtrlKeyDefs = New CHllapiCtrlKeyDefs
            mobjTandemCtrlKeyDefs = New CHllapiCtrlKeyDefs
            ' Each key-definition set is created before its setup method is called on it, so the
            ' setup calls rely on the two New statements above.
            mobjCtrlKeyDefs.SetupHllapiCtrlKeyDefs(-1)
            mobjTandemCtrlKeyDefs.SetUpTandemHllapiCtrlKeyDefs(-1)
            mobjFunctionDefs = New CFunctionDefs
            mobjDataGenerator = New CGeneric_DataGenerator
        Catch oError As Exception
        End Try
    End Sub

    '##ModelId=3B1F779A0150
    'Removing all of the double quotes around the formula string.
    Public Function ConvertFormulaStringParamToLiteralString(ByVal strFormulaStringParam As String) As String
        ' Reverses ConvertLiteralStringToFormulaStringParam: drops one enclosing pair of quotes,
        ' then turns every doubled quote into a single one.
        On Error GoTo ErrorHandler
        Dim strTemp As String
        Dim lngErrNum As Integer
        Dim strErrDescr As String
        Dim strLiteralString As String
        Dim strFormulaString As String

        ' Holds the input as the result until the converted string is assigned below.
        ConvertFormulaStringParamToLiteralString = strFormulaStringParam
        strLiteralString = strFormulaStringParam

        ' Only a value both starting and ending with a quote is unwrapped; for "a""b" (quotes
        ' included) the inner text a""b is kept.
        If Left(strLiteralString, 1) = Chr(34) And Right(strLiteralString, 1) = Chr(34) Then
            'The string is an invalid Formula text string!
            'Remove the leading and trailing double quotes.
            strLiteralString = Mid(strLiteralString, 2, Len(strLiteralString) - 2)
            'New string should have double quotes within it.
        End If

        'Replacing internal double quotes ("") with a single double quote (").
        strLiteralString = Replace(strLiteralString, Chr(34) & Chr(34), Chr(34))

        ConvertFormulaStringParamToLiteralString = strLiteralString
        'Make sure there is no error!
        On Error Resume Next
        Exit Function

' Shared handler pattern: log the error when tracing, then Resume Next continues with the
' statement after the one that failed, so the method keeps going and returns whatever it has
' built.
ErrorHandler:
        lngErrNum = Err.Number
        strErrDescr = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescr, 0, genmTraceLineColor.genmTraceLineColorRed)
            End If
        End If
        ' A lone quote character passes the test above, but Mid then gets a length of -1 and
        ' fails; resuming here leaves the string unchanged, so a single " is returned as it came.
        Resume Next
    End Function

    '##ModelId=3B1F77950353
    'Removing all of the double quotes around the formula string.
    Public Sub ConvertFormulaStringParamsToLiteralStrings(ByVal aryFunctionParams() As String, ByRef objFunctionDef As CFunctionDef)
        ' Converts every element of the array in place; arrays are reference types, so the
        ' caller's array sees the change even though it is passed ByVal.
        On Error GoTo ErrorHandler
        Dim intIndex As Integer
        Dim lngErrNum As Integer
        Dim strErrDescr As String

        ' The function definition is needed only for the parameter types written to the trace, but
        ' without it nothing is converted at all.
        If (objFunctionDef Is Nothing) Then
            If Not (mobjDiagnostics Is Nothing) Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objFunctionDef IS NOTHING -> Exit Function!", 0, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False)
                End If
            End If
            Exit Sub
        End If

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                ' Parameter types in the function definition are indexed from 1, hence intIndex +
                ' 1 against the zero-based array.
                For intIndex = 0 To aryFunctionParams.GetUpperBound(0)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEF Conversion -> aryFunctionParams[" & intIndex & "] = genmParameterType=" & objFunctionDef.ParamType(intIndex + 1).ToString & " -> Value='" & aryFunctionParams(intIndex) & "'", 0, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False)
                Next intIndex
            End If
        End If

        ' An empty array has an upper bound of -1, so this loop does no work.
        For intIndex = 0 To aryFunctionParams.GetUpperBound(0)
            aryFunctionParams(intIndex) = ConvertFormulaStringParamToLiteralString(aryFunctionParams(intIndex))
        Next intIndex

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                For intIndex = 0 To aryFunctionParams.GetUpperBound(0)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFT Conversion -> aryFunctionParams[" & intIndex & "] = genmParameterType=" & objFunctionDef.ParamType(intIndex + 1).ToString & " -> Value='" & aryFunctionParams(intIndex) & "'", 0, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False)
                Next intIndex
            End If
        End If
        'Make sure there is no error! - Prevents recursive error handling!
        On Error Resume Next
        Exit Sub

ErrorHandler:
        lngErrNum = Err.Number
        strErrDescr = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescr, 0, genmTraceLineColor.genmTraceLineColorRed)
            End If
        End If
        Resume Next
    End Sub

    '##ModelId=3B1F77850252
    'Enclosing the string in double quotes.
    Public Function ConvertLiteralStringToFormulaStringParam(ByVal strLiteralStringValue As String, Optional ByVal blnReplaceInternalDoubleQuotes As Boolean = True, Optional ByVal blnSurroundWithDoubleQuotes As Boolean = True) As String
        ' For He said "hi" with both options on, the quotes are doubled first and the whole is
        ' then wrapped, giving "He said ""hi""".
        On Error GoTo ErrorHandler
        Dim strTemp As String
        Dim lngErrNum As Integer
        Dim strErrDescr As String
        Dim strFormulaString As String
        Dim strLiteralString As String

        ConvertLiteralStringToFormulaStringParam = strLiteralStringValue
        strFormulaString = strLiteralStringValue

        'Add '"' around the entire string!
        'Replacing single double quotes (") with '""'.
        If blnReplaceInternalDoubleQuotes Then
            strFormulaString = Replace(strFormulaString, Chr(34), Chr(34) & Chr(34))
        End If
        If blnSurroundWithDoubleQuotes Then
            strFormulaString = Chr(34) & strFormulaString & Chr(34)
        End If

        ConvertLiteralStringToFormulaStringParam = strFormulaString
        'Make sure there is no error!
        On Error Resume Next
        Exit Function

ErrorHandler:
        lngErrNum = Err.Number
        strErrDescr = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescr, 0, genmTraceLineColor.genmTraceLineColorRed)
            End If
        End If
        Resume Next
    End Function

    '##ModelId=3B1F76290287
    Public Sub ConvertLiteralStringsToFormulaStringParams(ByVal aryFunctionParams() As String, ByRef objFunctionDef As CFunctionDef)
        ' Applies ConvertLiteralStringToFormulaStringParam with its default options to every
        ' element, in place, the mirror of ConvertFormulaStringParamsToLiteralStrings.
        On Error GoTo ErrorHandler
        Dim intIndex As Integer
        Dim lngErrNum As Integer
        Dim strErrDescr As String

        If (objFunctionDef Is Nothing) Then
            If Not (mobjDiagnostics Is Nothing) Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "objFunctionDef IS NOTHING -> Exit Function!", 0, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False)
                End If
            End If
            Exit Sub
        End If

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                For intIndex = 0 To aryFunctionParams.GetUpperBound(0)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEF Conversion -> aryFunctionParams[" & intIndex & "] = genmParameterType=" & objFunctionDef.ParamType(intIndex + 1).ToString & " -> Value='" & aryFunctionParams(intIndex) & "'", 0, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False)
                Next intIndex
            End If
        End If

        For intIndex = 0 To aryFunctionParams.GetUpperBound(0)
            aryFunctionParams(intIndex) = ConvertLiteralStringToFormulaStringParam(aryFunctionParams(intIndex))
        Next intIndex

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                For intIndex = 0 To aryFunctionParams.GetUpperBound(0)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFT Conversion -> aryFunctionParams[" & intIndex & "] = genmParameterType=" & objFunctionDef.ParamType(intIndex + 1).ToString & " -> Value='" & aryFunctionParams(intIndex) & "'", 0, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False)
                Next intIndex
            End If
        End If

        'Make sure there is no error! - Prevents recursive error handling!
        On Error Resume Next
        Exit Sub

ErrorHandler:
        lngErrNum = Err.Number
        strErrDescr = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescr, 0, genmTraceLineColor.genmTraceLineColorRed)
            End If
        End If
        Resume Next
    End Sub

    '##ModelId=3B1F77520359
    Public Function GetFunctionDefFromFormulaToken(ByVal strFormula As String, ByRef objFunctionDef As CFunctionDef) As Boolean
        ' Returns True only when a function definition with the name before the first "(" is
        ' found; objFunctionDef is the output and is left untouched when no parentheses are
        ' present.
        On Error GoTo ErrorHandler
        Dim enumParamType As genmParameterType
        Dim intStartPos As Integer
        Dim intEndPos As Integer
        Dim strFunctionReturnValue As String
        Dim strFunctionName As String = String.Empty
        Dim lngErrNum As Integer
        Dim strErrDescr As String
        Dim strFormulaString As String = String.Empty

        GetFunctionDefFromFormulaToken = False

        ' Trimming first lets surrounding spaces through; [?LEFT(x,2)] becomes LEFT(x,2), and the
        ' "(" at position 5 gives the name LEFT.
        strFormulaString = Trim(strFormula)
        If Mid(strFormulaString, 1, 2) = "[?" And Right(strFormulaString, 1) = "]" Then
            strFormulaString = Mid(strFormulaString, 3, Len(strFormulaString) - 3)
        End If

        intStartPos = InStr(strFormulaString, "(")
        intEndPos = InStrRev(strFormulaString, ")")
        ' A closing ")" must exist somewhere, but its position is not otherwise used.
        If intStartPos = 0 Or intEndPos = 0 Then
            Exit Function
        End If

        strFunctionName = Trim(Left(strFormulaString, intStartPos - 1))

        ' When the name is not known the lookup result is assigned anyway, so the caller's
        ' reference takes that result and the return value stays False.
        objFunctionDef = mobjFunctionDefs.GetFunctionDefByName(strFunctionName)

        If Not (objFunctionDef Is Nothing) Then
            GetFunctionDefFromFormulaToken = True
        End If


        'Make sure there is no error!
        On Error Resume Next
        Exit Function

ErrorHandler:
        lngErrNum = Err.Number
        strErrDescr = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescr, 0, genmTraceLineColor.genmTraceLineColorRed)
            End If
        End If
        Resume Next
    End Function

    '##ModelId=3AF57EE803BE
    'This procedure uses the MS Script Control to evaluate the actual formula, after all of the Functions have been converted
    'into their script control readable result.
    Public Function EvaluateFormula(ByVal strFormula As String, ByRef strResult As String) As Boolean
        'Careful, the Script Control has a problem dealing with mixed numeric and string query concatenations,
        'e.g:  Where [field_name] = 123 CONCAT ' AND [field_name2] = '345'
        'returns the error 'Type Mismatch.'  You must must include the single quotes in the CONCAT parameter,
        'e.g:  Where [field_name] = 123 CONCAT "' AND [field_name2] = '345'"
        'The Function definition STR() provides for this.
        Dim vResult As Object = Nothing
        ' The [?...] wrapper is removed, the text is translated, functions are resolved by
        ' EvaluateAllFunctions and the script control produces the final value; True is returned
        ' only if both of the last two steps succeed.
        Dim strTranslatedString As String
        Dim strOriginalString As String = String.Empty
        On Error GoTo ErrorHandler

        EvaluateFormula = False
        strResult = ""
        strOriginalString = strFormula

        'Translating the entire string inside of the scope of a [?...] formula token.
        If Left(strFormula, 2) = "[?" And Right(strFormula, 1) = "]" Then strFormula = Mid(strFormula, 3, Len(strFormula) - 3)
        ' Translation runs before function evaluation, so tokens nested inside the formula are
        ' already replaced when functions and the script control see the text.
        strFormula = TranslateEntireString(strFormula, True)

        ' A translation failure is reported through run settings rather than a return value, so
        ' RunSettings must be assigned before this method is called.
        If mobjRunSettings.Error_Action.ErrorOccurred Then
            Exit Function
        End If

        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "TranslateEntireString('" & strOriginalString & "') => '" & strFormula & "'", 0, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False)
            End If
        End If

        'Must do this translation to a temp string, because if you try to do this as a direct assignment
        '  to the strFormula parameter, you get a nasty vbscript 5.x/6.x/7.x error.  Don't know why!
        strTranslatedString = strFormula

        ' EvaluateAllFunctions writes its converted expression into strResult, which is then
        ' passed to the script control as the expression to evaluate.
        If EvaluateAllFunctions(strTranslatedString, strResult) Then
            If mobjEngine_ScriptControl.Evaluate(strResult, vResult) Then
                ' With Option Strict Off the object result is converted to a string implicitly
                ' here.
                strResult = vResult
                EvaluateFormula = True
            Else
                ' Any failure leaves strResult empty, so an empty string with a False return means
                ' the formula could not be evaluated.
                strResult = ""
            End If
        Else
            strResult = ""
        End If

        'Make sure there is no error! - Prevents recursive error handling!
        On Error Resume Next
        'UPGRADE_NOTE: Object vResult may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        vResult = Nothing
        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDescr As String = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescr, 0, genmTraceLineColor.genmTraceLineColorRed)
            End If
        End If
        Resume Next
    End Function

    '##ModelId=3AF57EE803BF
    Public Function EvaluateParameter(ByVal strParameter As String, ByVal strParameterName As String, ByVal strFunctionName As String, ByVal venmParameterType As genmParameterType) As String
        ' Evaluates one function argument with the script control and returns it as text shaped
        ' for its declared type; an evaluation failure or an unsupported type yields an empty
        ' string.
        On Error GoTo ErrorHandler
        Dim vResult As Object = Nothing
        Dim strTempResult As String = String.Empty
        Dim strResultString As String = String.Empty
        Dim strParameterValue As String
        Dim dblParameterValue As Double
        Dim lngErrNum As Integer
        Dim strErrDescr As String

        EvaluateParameter = String.Empty

        Select Case venmParameterType
            Case genmParameterType.genmParameterTypeBool
                If mobjEngine_ScriptControl.Evaluate(strParameter, vResult) Then
                    ' A Boolean result is normalized through CBool, so any value the script
                    ' control treats as true comes back as True.
                    strResultString = CStr(CBool(vResult))
                Else
                    If Not (mobjDiagnostics Is Nothing) Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The Function expression, " & strFunctionName & ", could NOT be evaluated by the Microsoft Script Control! -> Return -> EvaluateAllFunctions = ''", 0, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False)
                        End If
                    End If
                    strResultString = ""
                End If

            Case genmParameterType.genmParameterTypeNumeric
                If mobjEngine_ScriptControl.Evaluate(strParameter, vResult) Then
                    strTempResult = CStr(vResult)
                    strTempResult = Trim(strTempResult)
                    ' The CDbl round trip normalizes the number, so a result of 007.50 comes back
                    ' as 7.5; both IsNumeric and CStr follow the current culture.
                    If IsNumeric(strTempResult) Then
                        strResultString = CStr(CDbl(strTempResult))
                    Else
                        If Not (mobjDiagnostics Is Nothing) Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The Function expression, " & strFunctionName & ", could NOT be evaluated by the Microsoft Script Control! -> Return -> EvaluateAllFunctions = ''", 0, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False)
                            End If
                        End If
                        strResultString = ""
                    End If

                    strParameterValue = String.Empty
                Else
                End If

            Case genmParameterType.genmParameterTypeString
                If mobjEngine_ScriptControl.Evaluate(strParameter, vResult) Then
                    ' String results are wrapped in double quotes so they can be placed back into
                    ' a script expression as a literal.
                    strResultString = CStr(vResult)
                    'Add the double quotes around the string!
                    strResultString = mobjFTWin32.QuoteWrap(strResultString, False)
                Else
                    If Not (mobjDiagnostics Is Nothing) Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The Function expression, " & strFunctionName & ", could NOT be evaluated by the Microsoft Script Control! -> Return -> EvaluateAllFunctions = ''", 0, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False)
                        End If
                    End If
                    strResultString = ""
                End If

            Case genmParameterType.genmParameterTypeVariant
                If mobjEngine_ScriptControl.Evaluate(strParameter, vResult) Then
                    ' Variant parameters are passed on as the raw converted text, with no quoting
                    ' or normalizing.
                    strResultString = CStr(vResult)
                Else
                    If Not (mobjDiagnostics Is Nothing) Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "The Function expression, " & strFunctionName & ", could NOT be evaluated by the Microsoft Script Control! -> Return -> EvaluateAllFunctions = ''", 0, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False)
                        End If
                    End If
                    strResultString = ""
                End If

            ' strParameterName is used only in this trace message; the result stays empty.
            Case Else
                If Not (mobjDiagnostics Is Nothing) Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Unexpected and Unsupported Type -> venmParameterType='" & venmParameterType.ToString & "' -> strParameter='" & strParameter & "' -> strParameterName='" & strParameterName & "' -> strFunctionName='" & strFunctionName & "'", 0, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False)
                    End If
                End If
        End Select

        EvaluateParameter = strResultString

        'Make sure there is no error!
        On Error Resume Next
        Exit Function

ErrorHandler:
        lngErrNum = Err.Number
        strErrDescr = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescr, 0, genmTraceLineColor.genmTraceLineColorRed)
            End If
        End If
        Resume Next
    End Function

    '##ModelId=3AF57EE803BB
    Public Function GetEmulatorKeyTokenValue(ByVal strEmulatorKeyToken As String) As String
        ' Returns the type part of the token as produced by GetInfoFromToken, not its value part;
        ' an empty string means the token could not be parsed.
        Dim lngErrNum As Integer
        Dim strErrDescr As String
        Dim strName As String = String.Empty
        Dim strValue As String = String.Empty
        Dim strType As String = String.Empty
        On Error GoTo ErrorHandler
        GetEmulatorKeyTokenValue = ""

        If Not (GetInfoFromToken(strEmulatorKeyToken, strName, strValue, strType, genmTokenType.genmTokenTypeNone, genmSpecialItemsCategory.genmSpecialItemsCategoryNone, "")) Then
            Exit Function
        End If

        GetEmulatorKeyTokenValue = strType

        'Make sure there is no error! - Prevents recursive error handling!
        On Error Resume Next
        Exit Function

ErrorHandler:
        lngErrNum = Err.Number
        strErrDescr = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescr, 0, genmTraceLineColor.genmTraceLineColorRed)
            End If
        End If
        Resume Next
    End Function

    Public Function GetFieldTokenValue(ByVal strFieldToken As String) As String
        'NOTE: THE PASSED STRING IS IN THE FORM '[?[FieldName]]'.

        On Error GoTo ErrorHandler

        ' Reads the named field from the database engine's current record and returns it as text;
        ' problems are reported through Error_Action and leave the result empty.
        Dim strFieldName As String
        Dim strFieldValue As String
        Dim lngErrNum As Integer
        Dim strErrDescr As String

        'assume
        GetFieldTokenValue = ""

        With mobjEngine_Database
            ' With no current record the error is flagged and the field lookup is skipped; if
            ' RunSettings is unassigned the method carries on to the field check instead.
            If .RecIsNothing Then
                If Not (mobjRunSettings Is Nothing) Then
                    Call mobjRunSettings.Error_Action.SetError(genmActionErrorType.genmActionErrorTypeNO_RECORDSET_FOR_SPECIFIED_TABLE, System.Reflection.MethodBase.GetCurrentMethod, "")
                    GoTo [Continue]
                End If
            End If

            'Get the field name from the inside of the token.
            strFieldName = Mid(strFieldToken, 3, Len(strFieldToken) - 3)
            'Determine if said field exists.
            If .FieldExists(strFieldName) Then
                strFieldValue = CStr(mobjEngine_Database.FieldVal(strFieldName))
                ' Only fields that map to a double are converted, so their text uses the US number
                ' format whatever the current culture is.
                If (.LegalizeFieldType(genmDataSourceType.genmDataSourceTypeTable, .FieldType(strFieldName)) = DAO.DataTypeEnum.dbDouble) Then
                    Call mobjFTWin32.ConvertNumericToUSFormat(strFieldValue)
                End If
                GetFieldTokenValue = strFieldValue
            Else
                If Not (mobjRunSettings Is Nothing) Then
                    Call mobjRunSettings.Error_Action.SetError(genmActionErrorType.genmActionErrorTypeUNRECOGNIZED_TOKEN, System.Reflection.MethodBase.GetCurrentMethod, strFieldName)
                    GoTo [Continue]
                End If
            End If
        End With
[Continue]:

        'Make sure there is no error! - Prevents recursive error handling!
        On Error Resume Next
        Exit Function

' Unlike the other handlers here there is no Resume: the error is recorded as unexpected in run
' settings and the function ends with whatever result was already set, normally empty.
ErrorHandler:
        lngErrNum = Err.Number
        strErrDescr = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error " & CStr(lngErrNum) & ": '" & strErrDescr, 0, 0, False, genmTraceLineColor.genmTraceLineColorBlack, True, False)
            End If
        End If
        If Not (mobjRunSettings Is Nothing) Then
            Call mobjRunSettings.Error_Action.SetUnexpectedError(lngErrNum, strErrDescr, System.Reflection.MethodBase.GetCurrentMethod)
        End If

    End Function

    ''' <summary>
    ''' Returns the image token exactly as passed; the empty-string assignment is replaced by the
    ''' Return on the next line.
    ''' </summary>
    Public Function GetImageTokenValue(ByVal strImagePathToken As String) As String
        On Error GoTo ErrorHandler
        'assume
        GetImageTokenValue = ""
        Return strImagePathToken

ErrorHandler:
        ' Any error is raised again to the caller with this method's name as the source, rather
        ' than being logged and skipped.
        Err.Raise(Err.Number, System.Reflection.MethodBase.GetCurrentMethod.ToString(), Err.Description)
    End Function

End Class
