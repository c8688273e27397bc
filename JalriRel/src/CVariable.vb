Option Explicit On

Imports EvlaRo
Imports GalvoTra

<ComClass()> Public Class CVariable
    ' *************************************************************
    ' * File            : CVariable.cls
    ' * Module          : JalriRel
    ' *
    ' * Short Description:
    ' * A variable.
    ' *
    ' * Description:
    ' * A class object for variables.
    ' *
    ' *************************************************************

    Private mobjDiagnostics As CDiag

    ''' <summary>
    ''' Optional change tracker; SetValue only ever sets its Dirty flag to True when the stored
    ''' value changes, and nothing in this class lowers it again.
    ''' </summary>
    Private mobjDirty As CDirty
    Private mstrVariableName As String
    Private mstrDescription As String
    Private mstrNote As String
    ''' <summary>
    ''' Requested data type. The one-argument SetValue converts to it, but the DataType setter
    ''' changes it without converting the stored value, so the two can disagree until the next
    ''' SetValue.
    ''' </summary>
    Private mvenmVariableDataType As genmVariableDataType
    ''' <summary>
    ''' Stored value. Its runtime type (Boolean, String, Int16, Int32, Double, DateTime, Single or
    ''' Byte) decides the branch taken by Value, ValueCleared, ClearVariable and IsDifferentValue.
    ''' </summary>
    Private mobjVariableValue As Object             ' variant value
    ''' <summary>
    ''' Only stored here and carried over by Copy.
    ''' </summary>
    Private mblnInstantSave As Boolean

    '**************************************************************
    '*** Interfaces
    '**************************************************************

    Public Sub New()

        On Error GoTo EndSub

        ' A plain Object has the type name System.Object. ClearVariable below therefore takes its
        ' Case Else branch, so a new instance holds an empty String.
        mobjVariableValue = New Object

        mvenmVariableDataType = 0
        mstrVariableName = ""
        mstrDescription = ""
        mstrNote = ""

        ClearVariable()

        Exit Sub

' Constructor errors are read but neither traced nor shown, and execution continues with the next
' statement.
EndSub:
        With Err()
            Dim errNumber As Integer = .Number
            Dim errDescription As String = .Description
        End With

        Resume Next

    End Sub

    Public Property Name() As String
        Get
            Name = mstrVariableName
        End Get
        Set(ByVal value As String)
            mstrVariableName = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Description = mstrDescription
        End Get
        Set(ByVal value As String)
            mstrDescription = value
        End Set
    End Property

    Public Property Note() As String
        Get
            Note = mstrNote
        End Get
        Set(ByVal value As String)
            mstrNote = value
        End Set
    End Property

    Public Property DataType() As genmVariableDataType
        Get
            DataType = mvenmVariableDataType
        End Get
        Set(ByVal value As genmVariableDataType)
            mvenmVariableDataType = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the stored value converted to its own runtime type, which gives back the same value
    ''' for the eight handled types. Any other type is returned as its text. A failure is traced,
    ''' shown in a message box, and the getter then continues.
    ''' </summary>
    Public ReadOnly Property Value() As Object
        Get

            On Error GoTo EndSub

            Select Case mobjVariableValue.GetType().FullName
                Case "System.Boolean"
                    Value = CBool(mobjVariableValue)
                Case "System.String"
                    Value = mobjVariableValue.ToString
                Case "System.Int16"
                    Value = CShort(mobjVariableValue)
                Case "System.Int32"
                    Value = CInt(mobjVariableValue)
                Case "System.Double"
                    Value = CDbl(mobjVariableValue)
                Case "System.DateTime"
                    Value = CDate(mobjVariableValue)
                Case "System.Single"
                    Value = CSng(mobjVariableValue)
                Case "System.Byte"
                    Value = CByte(mobjVariableValue)
                Case Else
                    Value = mobjVariableValue.ToString
            End Select

            Exit Property

EndSub:
            With Err()
                Dim errNumber As Integer = .Number
                Dim errDescription As String = .Description

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Error " & errNumber & ": '" & errDescription, 0, 0, False, CType(0, genmTraceLineColor), True, False)
                End If

                MsgBox(Reflection.MethodBase.GetCurrentMethod.ToString & " -> Error " & errNumber & ": '" & errDescription & "'", MsgBoxStyle.Exclamation)

            End With

            Resume Next

        End Get
    End Property

    ''' <summary>
    ''' Gives the empty value for the current runtime type without changing anything: False, an
    ''' empty String, zero of the matching numeric type, or the current date and time for DateTime.
    ''' It has no error trap.
    ''' </summary>
    Public ReadOnly Property ValueCleared() As Object
        Get
            Select Case mobjVariableValue.GetType().FullName
                Case "System.Boolean"
                    ValueCleared = False
                Case "System.String"
                    ValueCleared = ""
                Case "System.Int16"
                    ValueCleared = CShort(0)
                Case "System.Int32"
                    ValueCleared = 0
                Case "System.Double"
                    ValueCleared = CDbl(0)
                Case "System.DateTime"
                    ValueCleared = CDate(Now)
                Case "System.Single"
                    ValueCleared = CSng(0)
                Case "System.Byte"
                    ValueCleared = CByte(0)
                Case Else
                    ValueCleared = ""
            End Select

        End Get
    End Property


    ''' <summary>
    ''' Optional tracer. When it is set and its tracing is on, trapped errors are added to it as
    ''' trace items naming the current method.
    ''' </summary>
    Public Property Diagnostics() As CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(value As CDiag)
            mobjDiagnostics = value
        End Set
    End Property

    Public Property Dirty() As CDirty
        Get
            Dirty = mobjDirty
        End Get
        Set(value As CDirty)
            mobjDirty = value
        End Set
    End Property

    Public Property InstantSave() As Boolean
        Get
            InstantSave = mblnInstantSave
        End Get
        Set(value As Boolean)
            mblnInstantSave = value
        End Set
    End Property

    ''' <summary>
    ''' Resets the value to the empty value of its current runtime type and keeps that type, so an
    ''' Int16 of 42 becomes an Int16 of 0. It neither changes DataType nor touches the dirty
    ''' tracker.
    ''' </summary>
    Sub ClearVariable()

        On Error GoTo EndSub

        ' ---- clear the variable value

        Select Case mobjVariableValue.GetType().FullName
            Case "System.Boolean"
                mobjVariableValue = False
            Case "System.String"
                mobjVariableValue = ""
            Case "System.Int16"
                mobjVariableValue = CShort(0)
            Case "System.Int32"
                mobjVariableValue = 0
            Case "System.Double"
                mobjVariableValue = CDbl(0)
            Case "System.DateTime"
                mobjVariableValue = CDate(Now)
            Case "System.Single"
                mobjVariableValue = CSng(0)
            Case "System.Byte"
                mobjVariableValue = CByte(0)
            Case Else
                mobjVariableValue = ""
        End Select

        Exit Sub

EndSub:
        With Err()
            Dim errNumber As Integer = .Number
            Dim errDescription As String = .Description

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Error " & errNumber & ": '" & errDescription, 0, 0, False, CType(0, genmTraceLineColor), True, False)
            End If

        End With

        Resume Next

    End Sub

    ''' <summary>
    ''' Returns False at once when the source is Nothing. Errors during the copy are traced and
    ''' execution resumes, so the function can still reach the True result.
    ''' </summary>
    Function Copy(objSourceVariable As CVariable) As Boolean

        On Error GoTo EndSub

        ' ---------------------------------------
        ' copies values from a source variable
        ' to the current one
        ' ---------------------------------------

        Copy = False

        If objSourceVariable Is Nothing Then
            Exit Function
        End If

        With objSourceVariable

            Name = .Name
            Description = .Description
            Note = .Note
            ' DataType must be copied before the value, because the one-argument SetValue converts
            ' to whatever DataType this instance holds at that moment.
            DataType = .DataType

            ' SetValue runs its dirty check against this instance's current tracker, because Dirty
            ' is only replaced on the next line.
            SetValue(.Value)

            Dirty = .Dirty
            InstantSave = .InstantSave

        End With

        Copy = True

        Exit Function

EndSub:
        With Err()
            Dim errNumber As Integer = .Number
            Dim errDescription As String = .Description

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Error " & errNumber & ": '" & errDescription, 0, 0, False, CType(0, genmTraceLineColor), True, False)
            End If

        End With

        Resume Next

    End Function

    ''' <summary>
    ''' Converts the argument to the stored value's runtime type before comparing. A stored Int32 of
    ''' 5 and the String "5" therefore count as equal, while types outside the listed ones compare
    ''' as text.
    ''' </summary>
    Function IsDifferentValue(objValueToCompare As Object) As Boolean

        On Error GoTo EndSub

        Dim blnReturn As Boolean

        blnReturn = False

        Select Case mobjVariableValue.GetType().FullName
            Case "System.Boolean"
                If CBool(mobjVariableValue) <> CBool(objValueToCompare) Then
                    blnReturn = True
                End If
            Case "System.String"
                If mobjVariableValue.ToString <> objValueToCompare.ToString Then
                    blnReturn = True
                End If
            Case "System.Int16"
                If CShort(mobjVariableValue) <> CShort(objValueToCompare) Then
                    blnReturn = True
                End If
            Case "System.Int32"
                If CInt(mobjVariableValue) <> CInt(objValueToCompare) Then
                    blnReturn = True
                End If
            Case "System.Double"
                If CDbl(mobjVariableValue) <> CDbl(objValueToCompare) Then
                    blnReturn = True
                End If
            Case "System.DateTime"
                If CDate(mobjVariableValue) <> CDate(objValueToCompare) Then
                    blnReturn = True
                End If
            Case "System.Single"
                If CSng(mobjVariableValue) <> CSng(objValueToCompare) Then
                    blnReturn = True
                End If
            Case "System.Byte"
                If CByte(mobjVariableValue) <> CByte(objValueToCompare) Then
                    blnReturn = True
                End If
            Case Else
                If mobjVariableValue.ToString <> objValueToCompare.ToString Then
                    blnReturn = True
                End If
        End Select

        IsDifferentValue = blnReturn

        On Error Resume Next

        Exit Function

EndSub:
        With Err()
            Dim errNumber As Integer = .Number
            Dim errDescription As String = .Description

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Error " & errNumber & ": '" & errDescription, 0, 0, False, CType(0, genmTraceLineColor), True, False)
            End If

        End With

        Resume Next

    End Function

    ''' <summary>
    ''' Stores a value using the current DataType by passing it to the overload below. Callers that
    ''' need a different type must use that overload.
    ''' </summary>
    Public Sub SetValue(varValue As Object, Optional blnSetDirtyFlag As Boolean = True)

        On Error GoTo EndSub

        SetValue(varValue, mvenmVariableDataType, blnSetDirtyFlag)

        Exit Sub

EndSub:
        With Err()
            Dim errNumber As Integer = .Number
            Dim errDescription As String = .Description

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Error " & errNumber & ": '" & errDescription, 0, 0, False, CType(0, genmTraceLineColor), True, False)
            End If

            MsgBox(Reflection.MethodBase.GetCurrentMethod.ToString & " -> Error " & errNumber & ": '" & errDescription & "'", MsgBoxStyle.Exclamation)

        End With

        Resume Next

    End Sub

    ''' <summary>
    ''' Normalizes the input to the requested type, stores it, and sets DataType to match. Nothing
    ''' and DBNull become the type's empty value, with Date using the current date and time.
    ''' Non-numeric input for Short, Integer, Double and Single becomes zero, and a non-date for
    ''' Date becomes Now. An unlisted type stores the text and sets DataType to undefined.
    ''' </summary>
    Public Sub SetValue(varValue As Object, venmDataType As genmVariableDataType, Optional blnSetDirtyFlag As Boolean = True)

        On Error GoTo EndSub

        Dim objOldObject As Object
        ' The replaced value is kept so the dirty check below can compare old and new.
        objOldObject = mobjVariableValue

        Select Case venmDataType
            Case genmVariableDataType.geVariableBoolean
                If varValue Is Nothing OrElse varValue.GetType().FullName = "System.DBNull" Then
                    varValue = False
                End If
                ' Numbers map to True when nonzero, so "2.5" gives True and "0" gives False. Text
                ' is trimmed and upper-cased, so " yes " or ".t." gives True, and any other text
                ' gives False.
                If IsNumeric(varValue) Then
                    If Val(varValue) <> 0 Then
                        varValue = True
                    Else
                        varValue = False
                    End If
                ElseIf (UCase$(Trim(CStr(varValue))) = "TRUE") _
                    Or (UCase$(Trim(CStr(varValue))) = "YES") _
                    Or (UCase$(Trim(CStr(varValue))) = "ON") _
                    Or (UCase$(Trim(CStr(varValue))) = ".T.") Then
                    varValue = True
                Else
                    varValue = False
                End If
                mvenmVariableDataType = genmVariableDataType.geVariableBoolean
                mobjVariableValue = CBool(varValue)
            Case genmVariableDataType.geVariableString
                If varValue Is Nothing OrElse varValue.GetType().FullName = "System.DBNull" Then
                    varValue = ""
                End If
                mvenmVariableDataType = genmVariableDataType.geVariableString
                mobjVariableValue = CStr(varValue)
            Case genmVariableDataType.geVariableShort
                If varValue Is Nothing OrElse varValue.GetType().FullName = "System.DBNull" Then
                    varValue = CShort(0)
                End If
                ' IsNumeric does not check range. Input "70000" passes, then CShort overflows with
                ' error 6. The handler resumes silently, so the old value stays while DataType is
                ' already Short.
                If Not IsNumeric(varValue) Then
                    varValue = CShort(0)
                End If
                mvenmVariableDataType = genmVariableDataType.geVariableShort
                mobjVariableValue = CShort(varValue)
            Case genmVariableDataType.geVariableInteger
                If varValue Is Nothing OrElse varValue.GetType().FullName = "System.DBNull" Then
                    varValue = 0
                End If
                If Not IsNumeric(varValue) Then
                    varValue = 0
                End If
                mvenmVariableDataType = genmVariableDataType.geVariableInteger
                ' CInt rounds halves to the even number, so 2.5 stores 2 and 3.5 stores 4.
                mobjVariableValue = CInt(varValue)
            Case genmVariableDataType.geVariableDouble
                If varValue Is Nothing OrElse varValue.GetType().FullName = "System.DBNull" Then
                    varValue = 0.0#
                End If
                If Not IsNumeric(varValue) Then
                    varValue = 0.0#
                End If
                mvenmVariableDataType = genmVariableDataType.geVariableDouble
                mobjVariableValue = CDbl(varValue)
            Case genmVariableDataType.geVariableDate
                If varValue Is Nothing OrElse varValue.GetType().FullName = "System.DBNull" Then
                    varValue = Now
                End If
                If Not IsDate(varValue) Then
                    varValue = Now
                End If
                mvenmVariableDataType = genmVariableDataType.geVariableDate
                mobjVariableValue = CDate(varValue)
            Case genmVariableDataType.geVariableSingle
                If varValue Is Nothing OrElse varValue.GetType().FullName = "System.DBNull" Then
                    varValue = 0.0!
                End If
                If Not IsNumeric(varValue) Then
                    varValue = 0.0!
                End If
                mvenmVariableDataType = genmVariableDataType.geVariableSingle
                mobjVariableValue = CSng(varValue)
            ' Byte has no numeric check. Non-numeric text fails inside CByte and reaches the
            ' handler, which shows a message and leaves the old value in place. Out-of-range
            ' numbers such as 300 overflow and are skipped without a message.
            Case genmVariableDataType.geVariableByte
                If varValue Is Nothing OrElse varValue.GetType().FullName = "System.DBNull" Then
                    varValue = CByte(0)
                End If
                mvenmVariableDataType = genmVariableDataType.geVariableByte
                mobjVariableValue = CByte(varValue)
            Case Else
                If varValue Is Nothing OrElse varValue.GetType().FullName = "System.DBNull" Then
                    varValue = ""
                End If
                mvenmVariableDataType = genmVariableDataType.geVariableUndefined
                mobjVariableValue = CStr(varValue)
        End Select

        ' set the dirty flag
        If blnSetDirtyFlag Then
            Dim blnSetDirty As Boolean
            blnSetDirty = False

            ' A change of runtime type counts as a change by itself, so replacing an Int32 0 with
            ' a String "0" marks the tracker dirty.
            If objOldObject.GetType().FullName <> mobjVariableValue.GetType().FullName Then
                blnSetDirty = True
            Else
                ' When the type is unchanged, the typed values are compared. Storing 5 over 5
                ' therefore leaves the tracker alone, and so does a failed conversion, since the
                ' old and new value are then the same object.
                Select Case mobjVariableValue.GetType().FullName
                    Case "System.Boolean"
                        If CBool(mobjVariableValue) <> CBool(objOldObject) Then
                            blnSetDirty = True
                        End If
                    Case "System.String"
                        If mobjVariableValue.ToString <> objOldObject.ToString Then
                            blnSetDirty = True
                        End If
                    Case "System.Int16"
                        If CShort(mobjVariableValue) <> CShort(objOldObject) Then
                            blnSetDirty = True
                        End If
                    Case "System.Int32"
                        If CInt(mobjVariableValue) <> CInt(objOldObject) Then
                            blnSetDirty = True
                        End If
                    Case "System.Double"
                        If CDbl(mobjVariableValue) <> CDbl(objOldObject) Then
                            blnSetDirty = True
                        End If
                    Case "System.DateTime"
                        If CDate(mobjVariableValue) <> CDate(objOldObject) Then
                            blnSetDirty = True
                        End If
                    Case "System.Single"
                        If CSng(mobjVariableValue) <> CSng(objOldObject) Then
                            blnSetDirty = True
                        End If
                    Case "System.Byte"
                        If CByte(mobjVariableValue) <> CByte(objOldObject) Then
                            blnSetDirty = True
                        End If
                    Case Else
                        If mobjVariableValue.ToString <> objOldObject.ToString Then
                            blnSetDirty = True
                        End If
                End Select
            End If

            ' With no tracker assigned, the comparison result is simply dropped.
            If blnSetDirty And Not (mobjDirty Is Nothing) Then
                mobjDirty.Dirty = True
            End If

        End If

        ' Errors from here on are ignored, so releasing the old reference cannot re-enter the
        ' handler.
        On Error Resume Next

        ' object destroy
        objOldObject = Nothing

        Exit Sub

EndSub:
        With Err()
            Dim errNumber As Integer = .Number
            Dim errDescription As String = .Description

            ' add to diagnostic
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Error " & errNumber & ": '" & errDescription, 0, 0, False, CType(0, genmTraceLineColor), True, False)
            End If

            ' exception handling
            If errNumber = 6 Then   ' Overflow
                ' Overflow (error 6) is traced but not shown. Execution resumes after the failing
                ' conversion, so the previous value is kept.
                Resume Next
            End If

            ' error output
            MsgBox(Reflection.MethodBase.GetCurrentMethod.ToString & " -> Error " & errNumber & ": '" & errDescription & "'", MsgBoxStyle.Exclamation, "Warning")

        End With

        ' Any other error is shown in a message box titled Warning and then skipped the same way,
        ' continuing with the statement after the one that failed.
        Resume Next

    End Sub

End Class
