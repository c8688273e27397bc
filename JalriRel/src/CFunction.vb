' Holds one function call within a formula. InitializeFunction looks up a definition by name,
' records its parameter count and category and prepares the parameter list. After that, SetParam,
' GetParam and IsFunction read and write individual parameter slots, numbered from 1.
' GetStringValue renders the call as text, dropping trailing empty optional arguments and
' bracketing functions of the custom category. Copy duplicates the name, count, category and
' parameters into new objects. Errors in most procedures are handled with Resume Next, so a
' failing statement is skipped rather than reported.
Option Explicit On

Imports System.Runtime.InteropServices
<ComClass()>
Public Class CFunction

    Private mobjFunctionParams As CFunctionParams
    Private mstrFunctionName As String
    Private mintParamCount As Integer
    Private mvenmFunctionCategory As GalvoTra.genmFunctionCategory
    Public ReadOnly Property FunctionCategory() As GalvoTra.genmFunctionCategory
        Get
            FunctionCategory = mvenmFunctionCategory
        End Get
    End Property

    Public Property FunctionName() As String
        Get
            FunctionName = mstrFunctionName
        End Get
        Set(Value As String)
            mstrFunctionName = Value
        End Set
    End Property


    Public ReadOnly Property FunctionParams() As CFunctionParams
        Get
            FunctionParams = mobjFunctionParams
        End Get
    End Property

    ''' <summary>
    ''' Reports the count taken from the definition, not from the live parameter list. Height
    ''' iterates over this value, while GetStringValue uses the list's own Count.
    ''' </summary>
    Public ReadOnly Property PropertiesCount() As Integer
        Get
            PropertiesCount = mintParamCount
        End Get

    End Property

    Public Sub New()

        Try
            mobjFunctionParams = New CFunctionParams
            mstrFunctionName = ""
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Copy(ByRef objSource As CFunction)

        On Error GoTo Error_Renamed

        If objSource Is Nothing Then Exit Sub

        FunctionName = objSource.FunctionName

        mintParamCount = objSource.PropertiesCount
        mvenmFunctionCategory = objSource.FunctionCategory
        ' A new parameter list is built before copying, so the copy and the source never share the
        ' list object.
        mobjFunctionParams = New CFunctionParams
        mobjFunctionParams.Copy(objSource.FunctionParams)

        Exit Sub
Error_Renamed:
        Resume Next
    End Sub

    Public Function GetParam(ByVal intParamNo As Integer) As Object

        On Error GoTo Error_Renamed

        GetParam = mobjFunctionParams(intParamNo).Value

        Exit Function
Error_Renamed:
        Resume Next

    End Function
    Public Function GetParamStr(ByVal intParamNo As Integer) As String

        On Error GoTo Error_Renamed


        GetParamStr = mobjFunctionParams.Item(intParamNo).GetStringValue(False, True)


        Exit Function
Error_Renamed:
        Resume Next

    End Function

    Public Function GetParamWrapped(ByVal intParamIndex As Integer) As CFunctionParam

        On Error GoTo Error_Renamed

        GetParamWrapped = mobjFunctionParams.Item(intParamIndex)

        Exit Function
Error_Renamed:
        Resume Next

    End Function

    Public Function GetStringValue() As String

        On Error GoTo Error_Renamed

        Dim objParam As CFunctionParam

        Dim intMaxLimit As Integer
        Dim strReturnString As String
        Dim aryStringVals() As String
        Dim intWriteIndex As Integer
        Dim blnFullyPopulated As Boolean

        intMaxLimit = mobjFunctionParams.Count

        ' Slot 0 stays unused; rendered values occupy slots 1 to Count.
        ReDim aryStringVals(intMaxLimit)

        ' Walks the parameters from last to first, so trailing optional ones can be trimmed before
        ' any earlier value is written.
        intWriteIndex = intMaxLimit
        While intWriteIndex >= 1

            objParam = mobjFunctionParams(intWriteIndex)

            strReturnString = objParam.GetStringValue(True)

            ' Until a value has been kept, an optional parameter that renders empty or as an empty
            ' quoted pair shrinks the array to end just before it. This ReDim discards contents,
            ' which does no harm because no slot has been written yet. For example, three
            ' parameters where the third is optional and empty give an array ending at 2, and then
            ' slots 2 and 1 are filled.
            If objParam.IsOptional And (strReturnString = vbNullString Or strReturnString = Chr(34) & Chr(34)) And blnFullyPopulated = False Then
                ReDim aryStringVals(intWriteIndex - 1)
            Else
                ' Once a value is kept, every earlier parameter is kept as well, even if empty, so
                ' argument positions stay aligned.
                blnFullyPopulated = True
                aryStringVals(intWriteIndex) = strReturnString
            End If

            objParam = Nothing

            intWriteIndex = intWriteIndex - 1

        End While

        Select Case LCase(mstrFunctionName)

            Case "datediff", "datepart"
                ' Applies to datediff and datepart only when nothing was trimmed: an empty
                ' second-to-last argument is filled with "1".
                If UBound(aryStringVals) = intMaxLimit Then
                    If aryStringVals(intMaxLimit - 1) = vbNullString Then
                        aryStringVals(intMaxLimit - 1) = "1"
                    End If
                End If

        End Select


        strReturnString = mstrFunctionName & "("

        ' Joins slots 1 to UBound with commas; when every parameter was trimmed, or none were
        ' defined, the result is just the name followed by "()".
        For intWriteIndex = 1 To UBound(aryStringVals)
            strReturnString = strReturnString & aryStringVals(intWriteIndex)

            If intWriteIndex <> UBound(aryStringVals) Then
                strReturnString = strReturnString & ","

            End If

        Next

        GetStringValue = strReturnString & ")"

        ' Wraps functions of the custom category, so "Name(a,b)" becomes "[?Name(a,b)]".
        If mvenmFunctionCategory = GalvoTra.genmFunctionCategory.Custom Then GetStringValue = "[?" & GetStringValue & "]"
        Exit Function
Error_Renamed:
        Resume Next

    End Function

    ''' <summary>
    ''' Reads the definition from a new CFunctionDefs on each call. The count and category are
    ''' copied from that definition before the parameter list is filled from it.
    ''' </summary>
    Public Sub InitializeFunction(ByVal strFunctionName As String)

        On Error GoTo Error_Renamed

        Dim objFunctionDef As CFunctionDef

        mstrFunctionName = strFunctionName

        Dim objFunctionDefs As New CFunctionDefs()

        objFunctionDef = objFunctionDefs.GetFunctionDefByName(strFunctionName)

        mintParamCount = objFunctionDef.ParamCount
        mvenmFunctionCategory = objFunctionDef.Category
        mobjFunctionParams.InitializeParameters(objFunctionDef)

        On Error Resume Next

        objFunctionDef = Nothing
        objFunctionDefs = Nothing

        Exit Sub
Error_Renamed:
        Resume Next

    End Sub

    Public Function IsFunction(ByVal intParamIndex As Integer) As Boolean

        On Error GoTo Error_Renamed

        IsFunction = mobjFunctionParams(intParamIndex).ParamIsFunction

        Exit Function
Error_Renamed:
        Resume Next

    End Function

    ''' <summary>
    ''' An index above the list's Count exits without any change. Otherwise the function flag is set
    ''' on the chosen parameter before its value.
    ''' </summary>
    Public Sub SetParam(ByVal intParamNo As Integer, ByRef objParamValue As Object, Optional ByVal blnParamIsFunction As Boolean = False)

        On Error GoTo Error_Renamed

        Dim objParam As CFunctionParam

        If intParamNo > mobjFunctionParams.Count Then
            Exit Sub
        End If

        objParam = mobjFunctionParams(intParamNo)
        With objParam
            .ParamIsFunction = blnParamIsFunction
            .SetValue(objParamValue)
        End With

        On Error Resume Next

        objParam = Nothing
        Exit Sub
Error_Renamed:
        Resume Next

    End Sub

End Class
