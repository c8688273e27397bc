' Holds one named, typed setting value and its default, and converts incoming values to the stored
' data type. SetValue and SetDefaultValue coerce input by the data type they are given and replace
' Nothing (and, in SetValue, DBNull) with a type-specific fallback. Each call also stores that
' type as the property's DataType, so the last call decides how later calls without a type
' convert. SetValue compares the new value with the old one and raises the flag on the CDirty
' object when they differ. The Value and DefaultValue getters cast the stored object back by its
' runtime type name. Errors are traced through the optional diagnostics object, and most members
' also show a message box before resuming at the next statement.
Option Explicit On
Imports System
Imports System.Reflection

''' <summary>
''' ComClass exposes the public members to COM clients as well as to .NET callers.
''' </summary>
<ComClass()> Public Class CProperty
    'local variable(s) to hold property value(s)
    Private mobjDiagnostics As EvlaRo.CDiag 'local copy
    ''' <summary>
    ''' Only SetValue writes to this object, and it only ever sets its flag to True, never clears
    ''' it.
    ''' </summary>
    Private mobjDirty As CDirty                    'local copy to hold dirty flag object
    Private mstrPropertyName As String            'Property-name to hold name
    ''' <summary>
    ''' Only stored here and never read by this class; Copy does not carry it over.
    ''' </summary>
    Private mvenmPropertyType As GalvoTra.genmPropertyType      'Property-type
    ''' <summary>
    ''' Changed by the DataType setter and by every SetValue or SetDefaultValue call, including
    ''' calls that name a type explicitly.
    ''' </summary>
    Private mvenmPropertyDataType As GalvoTra.genmPropertyDataType                   ' Property-datatype
    ''' <summary>
    ''' Starts as a plain Object from the constructor, so its runtime type is System.Object until
    ''' the first SetValue.
    ''' </summary>
    Private mobjPropertyValue As Object              'Property-value
    Private mobjDefaultValue As Object               'Default value
    ''' <summary>
    ''' Stored and copied only; nothing in this class reads it to trigger a save.
    ''' </summary>
    Private mblnInstantSave As Boolean              'if the property will automaticly save all changes prior to the call to the LoadData/SaveData class
    Public Property DataType() As GalvoTra.genmPropertyDataType
        Get
            DataType = mvenmPropertyDataType
        End Get
        Set(ByVal Value As GalvoTra.genmPropertyDataType)

            ' Setting the type does not convert the stored value; the new type only governs the
            ' next SetValue or SetDefaultValue call made without a type.
            mvenmPropertyDataType = Value

        End Set
    End Property
    Public ReadOnly Property DefaultValue() As Object
        Get
            On Error GoTo DefaultValue_Error
            ' Dispatches on the runtime type of the stored default, not on the DataType field. For
            ' example, after SetDefaultValue(5, dtypInt32) the Int32 case returns 5, while an
            ' untouched default is a plain Object and falls to Case Else.
            Select Case mobjDefaultValue.GetType().FullName
                Case "System.Boolean"
                    DefaultValue = CBool(mobjDefaultValue)
                Case "System.String"
                    DefaultValue = mobjDefaultValue.ToString
                Case "System.Int16"
                    DefaultValue = CShort(mobjDefaultValue)
                Case "System.Int32"
                    DefaultValue = CInt(mobjDefaultValue)
                Case "System.Double"
                    DefaultValue = CDbl(mobjDefaultValue)
                Case "System.DateTime"
                    DefaultValue = CDate(mobjDefaultValue)
                Case "System.Single"
                    DefaultValue = CSng(mobjDefaultValue)
                Case "System.Byte"
                    DefaultValue = CByte(mobjDefaultValue)
                ' As in Value, a COM picture arriving through interop may report the runtime
                ' wrapper type, so both names are cast to StdPicture.
                Case "stdole.StdPicture", "System.__ComObject"
                    DefaultValue = CType(mobjDefaultValue, stdole.StdPicture)
                Case Else
                    ' Unlike Value, there is no dtypObject check here, so an object default comes
                    ' back as its ToString text.
                    DefaultValue = mobjDefaultValue.ToString


            End Select

DefaultValue_Exit:
            Exit Property

' Traces the error when tracing is on, shows a message box, then resumes after the failing
' statement, so the getter can return Nothing.
DefaultValue_Error:
            Dim lngError As Integer
            Dim strError As String

            lngError = Err.Number
            strError = Err.Description

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error " & lngError & ": '" & strError & "'")

                End If
            End If
            MsgBox(MethodBase.GetCurrentMethod().ToString & " -> Error " & lngError & ": '" & strError & "'", MsgBoxStyle.Exclamation)
            Resume Next

        End Get
    End Property
    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Diagnostics = mobjDiagnostics

        End Get
        Set(ByVal Value As EvlaRo.CDiag)

            mobjDiagnostics = Value

        End Set
    End Property
    Public Property Dirty() As CDirty
        Get
            Dirty = mobjDirty

        End Get
        Set(ByVal Value As CDirty)

            mobjDirty = Value

        End Set
    End Property
    Public Property InstantSave() As Boolean
        Get
            InstantSave = mblnInstantSave
        End Get
        Set(ByVal Value As Boolean)
            mblnInstantSave = Value
        End Set
    End Property
    Public Property Name() As String
        Get
            Name = mstrPropertyName

        End Get
        Set(ByVal Value As String)

            mstrPropertyName = Value

        End Set
    End Property


    Public Property PropertyType() As GalvoTra.genmPropertyType
        Get
            PropertyType = mvenmPropertyType
        End Get
        Set(ByVal Value As GalvoTra.genmPropertyType)
            mvenmPropertyType = Value
        End Set
    End Property
    Public ReadOnly Property Value() As Object
        Get
            On Error GoTo Value_Error
            ' Like DefaultValue, the cast is chosen by the stored object's runtime type name,
            ' which SetValue keeps in step with the data type it last used.
            Select Case mobjPropertyValue.GetType().FullName
                Case "System.Boolean"
                    Value = CBool(mobjPropertyValue)
                Case "System.String"
                    Value = mobjPropertyValue.ToString
                Case "System.Int16"
                    Value = CShort(mobjPropertyValue)
                Case "System.Int32"
                    Value = CInt(mobjPropertyValue)
                Case "System.Double"
                    Value = CDbl(mobjPropertyValue)
                Case "System.DateTime"
                    Value = CDate(mobjPropertyValue)
                Case "System.Single"
                    Value = CSng(mobjPropertyValue)
                Case "System.Byte"
                    Value = CByte(mobjPropertyValue)
                Case "stdole.StdPicture", "System.__ComObject"
                    Value = CType(mobjPropertyValue, stdole.StdPicture)
                Case Else
                    ' Before any SetValue the stored value is a plain Object, so Value returns the
                    ' text "System.Object" unless the data type is dtypObject.
                    If mvenmPropertyDataType = GalvoTra.genmPropertyDataType.dtypObject Then
                        ' Returns the object itself, so callers of a dtypObject property get the
                        ' instance and not its text.
                        Value = mobjPropertyValue
                    Else
                        Value = mobjPropertyValue.ToString
                    End If

            End Select

Value_Exit:
            Exit Property

Value_Error:
            Dim lngError As Integer
            Dim strError As String

            lngError = Err.Number
            strError = Err.Description

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error " & lngError & ": '" & strError & "'")

                End If
            End If
            ' The message box appears even with diagnostics off; Resume Next then continues after
            ' the statement that failed.
            MsgBox(MethodBase.GetCurrentMethod().ToString & " -> Error " & lngError & ": '" & strError & "'", MsgBoxStyle.Exclamation)
            Resume Next

        End Get
    End Property
    '------------------------------------------------------------------------------------------------------------------------------------------------------
    'Class initialize/terminate events
    '------------------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub New()
        On Error GoTo Class_Initialize_Error

        ' Both values start as non-Nothing objects so the GetType calls in the getters and in
        ' SetValue's change check have something to inspect.
        mobjPropertyValue = New Object
        mobjDefaultValue = New Object
        ' With dtypString as the starting type, SetValue without a type converts to text until a
        ' typed call or the DataType setter changes it.
        mvenmPropertyDataType = GalvoTra.genmPropertyDataType.dtypString
        mstrPropertyName = vbNullString
        mvenmPropertyType = GalvoTra.genmPropertyType.typProperty


Class_Initialize_Exit:
        Exit Sub

Class_Initialize_Error:
        Dim lngError As Integer
        Dim strError As String


        lngError = Err.Number
        strError = Err.Description

        ' The constructor's handler records nothing and shows nothing; it only resumes.
        Resume Next

    End Sub
    '------------------------------------------------------------------------------------------------------------------------------------------------------
    ' public methods
    '------------------------------------------------------------------------------------------------------------------------------------------------------
    Public Function Copy(ByVal objSourceProperty As CProperty) _
        As Boolean
        On Error GoTo Copy_Error
        ' Returns False for a Nothing source and True once all assignments have run.
        Copy = False
        If objSourceProperty Is Nothing Then
            Exit Function
        Else
            With objSourceProperty
                ' Name and DataType are copied first so the SetValue call below converts the
                ' source value with the source's data type.
                Me.Name = .Name
                Me.DataType = .DataType
                ' The source Value passes through its getter's cast; SetValue then compares it
                ' with this instance's current value and flags this instance's existing Dirty
                ' object, before that object is replaced below.
                Me.SetValue(.Value)
                Me.SetDefaultValue(.DefaultValue)
                ' After this line, later SetValue calls report changes to the Dirty object the
                ' source holds. Diagnostics and PropertyType are not copied.
                Me.Dirty = .Dirty
                Me.InstantSave = .InstantSave
            End With
            Copy = True
        End If
Copy_Exit:
        Exit Function

' Unlike the other handlers, this one only traces and shows no message box before resuming.
Copy_Error:
        Dim lngError As Integer
        Dim strError As String


        lngError = Err.Number
        strError = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error " & lngError & ": '" & strError & "'")
            End If
        End If
        Resume Next

    End Function
    '------------------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub SetDefaultValue(ByVal varDefaultValue As Object)
        On Error GoTo SetDefaultValue_Error

        ' Passes the current data type, so the default is converted the same way a SetValue call
        ' without a type would convert the value.
        SetDefaultValue(varDefaultValue, mvenmPropertyDataType)


SetDefaultValue_Exit:
        Exit Sub

SetDefaultValue_Error:
        Dim lngError As Integer
        Dim strError As String


        lngError = Err.Number
        strError = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error " & lngError & ": '" & strError & "'")

            End If
        End If
        MsgBox(MethodBase.GetCurrentMethod().ToString & " -> Error " & lngError & ": '" & strError & "'", MsgBoxStyle.Exclamation)
        Resume Next

    End Sub
    '------------------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub SetDefaultValue(ByVal varDefaultValue As Object, ByVal venmDataType As GalvoTra.genmPropertyDataType)

        On Error GoTo SetDefaultValue_Error
        '-------------------------------------------------------------------------------------------------------------------------------------------------
        Select Case venmDataType
            Case GalvoTra.genmPropertyDataType.dtypBool
                If varDefaultValue Is Nothing Then
                    varDefaultValue = False
                End If
                mvenmPropertyDataType = GalvoTra.genmPropertyDataType.dtypBool
                mobjDefaultValue = CBool(varDefaultValue)
            Case GalvoTra.genmPropertyDataType.dtypString
                If varDefaultValue Is Nothing Then
                    varDefaultValue = ""
                End If
                mvenmPropertyDataType = GalvoTra.genmPropertyDataType.dtypString
                mobjDefaultValue = CStr(varDefaultValue)
            Case GalvoTra.genmPropertyDataType.dtypInt16
                If varDefaultValue Is Nothing Then
                    varDefaultValue = CShort(0)
                End If
                mvenmPropertyDataType = GalvoTra.genmPropertyDataType.dtypInt16
                mobjDefaultValue = CShort(varDefaultValue)
            Case GalvoTra.genmPropertyDataType.dtypInt32
                If varDefaultValue Is Nothing Then
                    varDefaultValue = 0
                End If
                mvenmPropertyDataType = GalvoTra.genmPropertyDataType.dtypInt32
                mobjDefaultValue = CInt(varDefaultValue)
            Case GalvoTra.genmPropertyDataType.dtypDouble
                If varDefaultValue Is Nothing Then
                    varDefaultValue = 0.0
                End If
                mvenmPropertyDataType = GalvoTra.genmPropertyDataType.dtypDouble
                mobjDefaultValue = CDbl(varDefaultValue)
            Case GalvoTra.genmPropertyDataType.dtypDate
                If varDefaultValue Is Nothing Then
                    ' A missing date default becomes the time of this call, not a fixed date.
                    varDefaultValue = Now
                End If
                mvenmPropertyDataType = GalvoTra.genmPropertyDataType.dtypDate
                mobjDefaultValue = CDate(varDefaultValue)
            Case GalvoTra.genmPropertyDataType.dtypSingle
                If varDefaultValue Is Nothing Then
                    ' The fallback is a Double literal; CSng below narrows it to Single.
                    varDefaultValue = 0.0#
                End If
                mvenmPropertyDataType = GalvoTra.genmPropertyDataType.dtypSingle
                mobjDefaultValue = CSng(varDefaultValue)
            Case GalvoTra.genmPropertyDataType.dtypByte
                If varDefaultValue Is Nothing Then
                    varDefaultValue = CByte(0)
                End If
                mvenmPropertyDataType = GalvoTra.genmPropertyDataType.dtypByte
                mobjDefaultValue = CByte(varDefaultValue)
            ' Stored without conversion, so the default keeps whatever runtime type the caller
            ' passed.
            Case GalvoTra.genmPropertyDataType.dtypObject
                If varDefaultValue Is Nothing Then
                    varDefaultValue = New Object
                End If
                mvenmPropertyDataType = GalvoTra.genmPropertyDataType.dtypObject
                mobjDefaultValue = varDefaultValue
            ' Any data type not listed falls back to text and rewrites the DataType to dtypString.
            Case Else
                If varDefaultValue Is Nothing Then
                    varDefaultValue = ""
                End If
                mvenmPropertyDataType = GalvoTra.genmPropertyDataType.dtypString
                mobjDefaultValue = CStr(varDefaultValue)
        End Select
        '-------------------------------------------------------------------------------------------------------------------------------------------------


SetDefaultValue_Exit:
        Exit Sub

SetDefaultValue_Error:
        Dim lngError As Integer
        Dim strError As String

        lngError = Err.Number
        strError = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error " & lngError & ": '" & strError & "'")

            End If
        End If
        MsgBox(MethodBase.GetCurrentMethod().ToString & " -> Error " & lngError & ": '" & strError & "'", MsgBoxStyle.Exclamation)
        Resume Next

    End Sub
    '------------------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub SetValue(ByVal varValue As Object, Optional ByVal blnSetDirtyFlag As Boolean = True)
        On Error GoTo SetValue_Error

        ' Uses the current data type, so the value keeps the kind the property already has unless
        ' a typed overload changed it.
        SetValue(varValue, mvenmPropertyDataType, blnSetDirtyFlag)

SetValue_Exit:
        Exit Sub

SetValue_Error:
        Dim lngError As Integer
        Dim strError As String


        lngError = Err.Number
        strError = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error " & lngError & ": '" & strError & "'")
            End If
        End If
        MsgBox(MethodBase.GetCurrentMethod().ToString & " -> Error " & lngError & ": '" & strError & "'", MsgBoxStyle.Exclamation)
        Resume Next

    End Sub
    '------------------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub SetValue(ByVal varValue As Object, ByVal venmDataType As GalvoTra.genmPropertyDataType, Optional ByVal blnSetDirtyFlag As Boolean = True)

        On Error GoTo SetValue_Error
        Dim varOldValue As Object 'holds old property value

        'store existing value
        varOldValue = mobjPropertyValue
        'set value & check if has changed- if so set dirty flag
        '-------------------------------------------------------------------------------------------------------------------------------------------------
        Select Case venmDataType
            Case GalvoTra.genmPropertyDataType.dtypBool
                ' DBNull is detected by type name, so a database null becomes False here just like
                ' Nothing.
                If ((varValue Is Nothing) OrElse (varValue.GetType().FullName = "System.DBNull")) Then
                    varValue = False
                End If
                ' Empty text falls back to the default, which CBool then converts; with the
                ' constructor's plain Object default that conversion raises an error handled
                ' below.
                If varValue.ToString = vbNullString Then varValue = mobjDefaultValue
                mvenmPropertyDataType = GalvoTra.genmPropertyDataType.dtypBool
                mobjPropertyValue = CBool(varValue)

            Case GalvoTra.genmPropertyDataType.dtypString
                If ((varValue Is Nothing) OrElse (varValue.GetType().FullName = "System.DBNull")) Then
                    varValue = ""
                End If
                mvenmPropertyDataType = GalvoTra.genmPropertyDataType.dtypString
                ' Numbers, dates and other values are turned into their text by CStr, so
                ' SetValue(12) on a string property stores "12".
                mobjPropertyValue = CStr(varValue)

            Case GalvoTra.genmPropertyDataType.dtypInt16
                If ((varValue Is Nothing) OrElse (varValue.GetType().FullName = "System.DBNull")) Then
                    varValue = CShort(0)
                End If
                ' Only strings are checked: SetValue("abc") with a default of Short 7 stores 7,
                ' while "12" stores 12. A non-numeric object that is not a string goes straight to
                ' CShort.
                If (varValue.GetType().FullName = "System.String") AndAlso (IsNumeric(varValue) = False) Then varValue = mobjDefaultValue
                mvenmPropertyDataType = GalvoTra.genmPropertyDataType.dtypInt16
                ' The type field is already assigned when this conversion runs, so an out-of-range
                ' input such as 40000 reaches the handler with the new DataType set and the
                ' previous value kept.
                mobjPropertyValue = CShort(varValue)

            Case GalvoTra.genmPropertyDataType.dtypInt32
                If ((varValue Is Nothing) OrElse (varValue.GetType().FullName = "System.DBNull")) Then
                    varValue = 0
                End If
                ' Same rule as Int16: a non-numeric string is replaced by the default before CInt
                ' converts it.
                If ((varValue.GetType().FullName = "System.String") AndAlso (IsNumeric(varValue) = False)) Then varValue = mobjDefaultValue
                mvenmPropertyDataType = GalvoTra.genmPropertyDataType.dtypInt32
                mobjPropertyValue = CInt(varValue)

            Case GalvoTra.genmPropertyDataType.dtypDouble
                If ((varValue Is Nothing) OrElse (varValue.GetType().FullName = "System.DBNull")) Then
                    varValue = 0.0
                End If
                If ((varValue.GetType().FullName = "System.String") AndAlso (IsNumeric(varValue) = False)) Then varValue = mobjDefaultValue
                mvenmPropertyDataType = GalvoTra.genmPropertyDataType.dtypDouble
                mobjPropertyValue = CDbl(varValue)

            Case GalvoTra.genmPropertyDataType.dtypDate
                If ((varValue Is Nothing) OrElse (varValue.GetType().FullName = "System.DBNull")) Then
                    ' A missing date becomes the current time, which differs from the old value
                    ' and so normally marks the property dirty.
                    varValue = Now
                End If
                ' Empty text uses the default instead; CDate then parses any other string, and
                ' unparsable text raises an error handled below.
                If (varValue.ToString = vbNullString) Then varValue = mobjDefaultValue
                mvenmPropertyDataType = GalvoTra.genmPropertyDataType.dtypDate
                mobjPropertyValue = CDate(varValue)

            Case GalvoTra.genmPropertyDataType.dtypSingle
                If ((varValue Is Nothing) OrElse (varValue.GetType().FullName = "System.DBNull")) Then
                    varValue = 0.0
                End If
                If ((varValue.GetType().FullName = "System.String") AndAlso (IsNumeric(varValue) = False)) Then varValue = mobjDefaultValue
                mvenmPropertyDataType = GalvoTra.genmPropertyDataType.dtypSingle
                mobjPropertyValue = CSng(varValue)

            Case GalvoTra.genmPropertyDataType.dtypByte
                ' No numeric or range check is made here, so input such as 300 or "abc" fails in
                ' CByte and goes to the handler.
                If ((varValue Is Nothing) OrElse (varValue.GetType().FullName = "System.DBNull")) Then
                    varValue = CByte(0)
                End If
                mvenmPropertyDataType = GalvoTra.genmPropertyDataType.dtypByte
                mobjPropertyValue = CByte(varValue)


            Case GalvoTra.genmPropertyDataType.dtypObject
                If varValue Is Nothing Then
                    varValue = New Object
                End If

                ' This branch stores DBNull as it is.
                ' Only Nothing is replaced.
                mvenmPropertyDataType = GalvoTra.genmPropertyDataType.dtypObject
                mobjPropertyValue = varValue

            Case Else
                If ((varValue Is Nothing) OrElse (varValue.GetType().FullName = "System.DBNull")) Then
                    varValue = ""
                End If

                mvenmPropertyDataType = GalvoTra.genmPropertyDataType.dtypString
                ' Unknown data types are stored as text and switch the property to dtypString.
                mobjPropertyValue = CStr(varValue)

        End Select
        '-------------------------------------------------------------------------------------------------------------------------------------------------
        If blnSetDirtyFlag = True Then
            Dim blnChanged As Boolean
            'there seems to be a bug with the VB.Val function, it sometimes 
            ' evaluates two different strings as the same. Since we don't need to convert
            ' to a numeric value (the long string should be OK), use another function
            'to compare the 2 strings.
            blnChanged = False
            'check if the types have changed
            If (varOldValue.GetType().FullName = mobjPropertyValue.GetType().FullName) = False Then
                'has changed
                blnChanged = True

            Else
                ' With equal types, values are compared as that type, so a Double 1.5 set again to
                ' 1.5 leaves the flag alone.
                Select Case mobjPropertyValue.GetType().FullName
                    Case "System.Boolean"
                        If CBool(mobjPropertyValue) <> CBool(varOldValue) Then
                            blnChanged = True
                        End If

                    Case "System.String"
                        If CStr(mobjPropertyValue) <> CStr(varOldValue) Then
                            blnChanged = True
                        End If

                    Case "System.Int16"
                        If CShort(mobjPropertyValue) <> CShort(varOldValue) Then
                            blnChanged = True
                        End If

                    Case "System.Int32"
                        If CInt(mobjPropertyValue) <> CInt(varOldValue) Then
                            blnChanged = True
                        End If

                    Case "System.Double"
                        If CDbl(mobjPropertyValue) <> CDbl(varOldValue) Then
                            blnChanged = True
                        End If

                    Case "System.DateTime"
                        If CDate(mobjPropertyValue) <> CDate(varOldValue) Then
                            blnChanged = True
                        End If
                    Case "System.Single"
                        If CSng(mobjPropertyValue) <> CSng(varOldValue) Then
                            blnChanged = True
                        End If
                    Case "System.Byte"
                        If CByte(mobjPropertyValue) <> CByte(varOldValue) Then
                            blnChanged = True
                        End If


                    Case Else
                        ' Other types are compared by text; two distinct plain Objects both read
                        ' "System.Object" and count as unchanged, and COM pictures are compared by
                        ' their ToString text.
                        If mobjPropertyValue.ToString <> varOldValue.ToString Then
                            blnChanged = True
                        End If

                End Select
            End If
            'update the dirty flag
            If blnChanged = True And mobjDirty IsNot Nothing Then
                mobjDirty.Dirty = True
            End If
        End If
        ' Switches to Resume Next so clearing the local can never jump into the handler after the
        ' work is done.
        On Error Resume Next
        varOldValue = Nothing
SetValue_Exit:
        Exit Sub

SetValue_Error:
        Dim lngError As Integer
        Dim strError As String


        lngError = Err.Number
        strError = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error " & lngError & ": '" & strError & "'")
            End If
        End If
        MsgBox(MethodBase.GetCurrentMethod().ToString & " -> Error " & lngError & ": '" & strError & "'", MsgBoxStyle.Exclamation)
        ' Resumes after the failing line, so the dirty check still runs and compares the unchanged
        ' value with the old one.
        Resume Next

    End Sub
End Class
