' Holds one function parameter: its value (a CString constant, a CFormula or a nested CFunction),
' its declared variable type and whether it is optional. SetValue is the only place the value is
' stored. It checks the value's runtime type name and derives FunctionParamType and
' ParamIsFunction from it, so those two follow the value unless they are set again afterwards.
' Value and GetStringValue read the stored object back through the same three-way type switch, and
' GetStringValue turns it into text. Copy transfers another parameter's settings and ends with
' SetValue. Errors are shown in a message box or skipped with Resume Next rather than raised to
' the caller.
Option Strict Off
Option Explicit On

Imports GalvoTra

<ComClass()> Public Class CFunctionParam
    ''' <summary>
    ''' Holds a CString, CFormula or CFunction, or Nothing; only SetValue writes it.
    ''' </summary>
    Private mobjValue As Object
    Private mblnIsOptional As Boolean
    Private mblnParamIsFunction As Boolean
    ''' <summary>
    ''' Declared type of the parameter; when it is ptString, GetStringValue applies the quoting
    ''' options.
    ''' </summary>
    Private mvenmVariableType As genmParameterType
    ''' <summary>
    ''' SetValue overwrites this from the value's runtime type, so a value assigned through the
    ''' property lasts only until the next SetValue.
    ''' </summary>
    Private mvenmFunctionParamType As genmFunctionParamType

    Event FTNotify(ByVal strMsg As String)
    Event FTError(ByVal strMsg As String, ByVal strMsgTitle As String, ByVal intErrNum As Integer, ByVal intFlags As Integer)
    Event FTQuery(ByVal strMsg As String, ByVal strMsgTitle As String, ByRef btnResponse As genmMsgBoxResult, ByVal btnDefault As genmMsgBoxResult)

    Public Property FunctionParamType() As genmFunctionParamType
        Get
            FunctionParamType = mvenmFunctionParamType
        End Get
        Set(ByVal value As genmFunctionParamType)
            mvenmFunctionParamType = value
        End Set
    End Property

    Public ReadOnly Property FunctionParamTypeAsString() As String
        Get
            FunctionParamTypeAsString = mvenmFunctionParamType.ToString
        End Get
    End Property

    Public Property IsOptional() As Boolean
        Get
            IsOptional = mblnIsOptional
        End Get
        Set(ByVal value As Boolean)
            mblnIsOptional = value
        End Set
    End Property

    Public Property ParamIsFunction() As Boolean
        Get
            ParamIsFunction = mblnParamIsFunction
        End Get
        Set(ByVal value As Boolean)
            mblnParamIsFunction = value
        End Set
    End Property

    Public ReadOnly Property Value() As Object
        Get
            ' Any runtime error shows a message box, and Resume Next continues after the failing
            ' statement, so the getter returns Nothing or its last assignment instead of raising.
            On Error GoTo Value_Error

            If Not mobjValue Is Nothing Then
                ' Matches on the exact runtime type name, so only these three JalriRel types are
                ' returned. Any other stored type shows a message and yields Nothing.
                Select Case mobjValue.GetType.FullName
                    Case "JalriRel.CString"
                        Value = DirectCast(mobjValue, CString)
                    Case "JalriRel.CFormula"
                        Value = DirectCast(mobjValue, CFormula)
                    Case "JalriRel.CFunction"
                        Value = DirectCast(mobjValue, CFunction)
                    Case Else
                        MsgBox(Reflection.MethodInfo.GetCurrentMethod.ToString & ": mobjValue is NOT nothing -> FullName = '" & mobjValue.GetType.FullName & "' -> Return NOTHING!")
                        Value = Nothing
                End Select
            Else
                Value = Nothing
            End If

        Value_Exit:
            Exit Property

        Value_Error:
            MsgBox(Reflection.MethodInfo.GetCurrentMethod.ToString & " -> Error " & Err.Number & ": '" & Err.Description & "'", MsgBoxStyle.Exclamation)
            Resume Next

        End Get
    End Property

    Public Property VariableType() As genmParameterType
        Get
            VariableType = mvenmVariableType
        End Get
        Set(ByVal Value As genmParameterType)
            mvenmVariableType = Value
        End Set
    End Property

    ''' <summary>
    ''' Only ParamIsFunction and FunctionParamType are set here; IsOptional, VariableType and the
    ''' value keep their type defaults until assigned.
    ''' </summary>
    Public Sub New()
        Try
            mblnParamIsFunction = False
            mvenmFunctionParamType = genmFunctionParamType.fptUndefined
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' SetValue runs last, so it recomputes FunctionParamType and ParamIsFunction from the source's
    ''' value and overrides the two lines before it. For example, a source holding a CFormula gives
    ''' fptPropertyFunction and True, and a source with no value gives fptUndefined and False. A
    ''' Nothing source leaves this object unchanged, and errors are skipped silently.
    ''' </summary>
    Public Sub Copy(ByRef objSource As CFunctionParam)
        On Error GoTo Copy_Error

        If objSource Is Nothing Then Exit Sub

        IsOptional = objSource.IsOptional
        ParamIsFunction = objSource.ParamIsFunction
        VariableType = objSource.VariableType
        FunctionParamType = objSource.FunctionParamType
        SetValue(objSource.Value)

    Copy_Exit:
        Exit Sub

    Copy_Error:
        Resume Next

    End Sub

    ''' <summary>
    ''' Returns the stored value as text by calling that object's own GetStringValue. blnQuote and
    ''' blnRemoveQuote only matter for a CString when VariableType is ptString. A stored object of
    ''' any other type yields Nothing with no message.
    ''' </summary>
    Public Function GetStringValue(Optional ByVal blnQuote As Boolean = False, Optional ByVal blnRemoveQuote As Boolean = False) As String
        On Error GoTo GetStringValue_Error

        Dim objString As CString
        Dim objFunction As CFunction
        Dim objExpression As CFormula

        GetStringValue = Nothing
        If Not mobjValue Is Nothing Then
            Select Case mobjValue.GetType.FullName
                Case "JalriRel.CString"
                    objString = DirectCast(mobjValue, CString)
                    If mvenmVariableType = genmParameterType.ptString Then
                        ' blnRemoveQuote picks the string action passed to CString: split
                        ' expressions when True, concatenate characters when False.
                        If blnRemoveQuote = True Then
                            GetStringValue = objString.GetStringValue(blnQuote, genmStringAction.cStringSplitExpressions)
                        Else
                            GetStringValue = objString.GetStringValue(blnQuote, genmStringAction.dStringConcatenateChars)
                        End If
                    Else
                        GetStringValue = objString.GetStringValue
                    End If

                Case "JalriRel.CFormula"
                    objExpression = DirectCast(mobjValue, CFormula)
                    GetStringValue = objExpression.GetStringValue

                Case "JalriRel.CFunction"
                    objFunction = DirectCast(mobjValue, CFunction)
                    GetStringValue = objFunction.GetStringValue
            End Select
        ElseIf mvenmVariableType = genmParameterType.ptString Then
            GetStringValue = IIf(blnQuote = True, """""", Nothing)
        End If

    ' Normal flow falls through this label to release the local references and exit. Errors go to
    ' GetStringValue_Error, which resumes at the next statement, so failures never reach the
    ' caller.
    GetStringValue_SetNothing:
        On Error Resume Next
        objString = Nothing
        objFunction = Nothing
        objExpression = Nothing
        Exit Function

    GetStringValue_Error:
        Resume Next

    End Function

    ''' <summary>
    ''' Stores the value and classifies it by its runtime type name. A CString becomes an
    ''' fptConstant that is not a function. A CFormula becomes an fptPropertyFunction and a
    ''' CFunction an fptNativeFunction, both flagged as functions. Any other type shows a message
    ''' and resets the parameter, just as Nothing does.
    ''' </summary>
    Public Sub SetValue(ByRef objParamValue As Object)
        Dim intErrNumber As Integer
        Dim strErrDescription As String

        On Error GoTo SetValue_Error

        If Not (objParamValue Is Nothing) Then
            Select Case objParamValue.GetType.FullName
                Case "JalriRel.CString"
                    mvenmFunctionParamType = genmFunctionParamType.fptConstant
                    mobjValue = DirectCast(objParamValue, CString)
                    mblnParamIsFunction = False
                Case "JalriRel.CFormula"
                    mvenmFunctionParamType = genmFunctionParamType.fptPropertyFunction
                    mobjValue = DirectCast(objParamValue, CFormula)
                    mblnParamIsFunction = True
                Case "JalriRel.CFunction"
                    mvenmFunctionParamType = genmFunctionParamType.fptNativeFunction
                    mobjValue = DirectCast(objParamValue, CFunction)
                    mblnParamIsFunction = True
                Case Else
                    MsgBox(Reflection.MethodInfo.GetCurrentMethod.ToString & ": objParamValue is NOT nothing -> objParamValue.GetType.FullName = '" & objParamValue.GetType.FullName & "' -> Set mobjValue = NOTHING!")
                    mvenmFunctionParamType = genmFunctionParamType.fptUndefined
                    mobjValue = Nothing
                    mblnParamIsFunction = False
            End Select
        Else
            ' A Nothing value resets these three fields to the state the constructor leaves them
            ' in.
            mvenmFunctionParamType = genmFunctionParamType.fptUndefined
            mobjValue = Nothing
            mblnParamIsFunction = False
        End If

    SetValue_Exit:
        On Error Resume Next
        Exit Sub

    SetValue_Error:
        ' Err is read into locals before MsgBox runs, so the message reports the number and
        ' description of the original failure.
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        MsgBox(Reflection.MethodInfo.GetCurrentMethod.ToString & " -> Error " & intErrNumber & ": '" & strErrDescription & "'", MsgBoxStyle.Exclamation)
        Resume Next
    End Sub

End Class
