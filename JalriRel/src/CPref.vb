Option Strict On
Option Explicit On

Imports MiraRex
Imports GalvoTra

<ComClass()>
Public Class CPref

    Private mintParentPrefType As Integer = 0                   ' //stores parent pref type
    Private mintParentPrefIndex As Integer = 0                  ' //Stores parent pref index
    Private mintPrefCategory As Integer = 0                     ' //stores the pref category
    Private mvenmPrefType As Integer = 0                        ' // stores the Pref type
    Private mintPrefIndex As Integer = 0                        ' //used to keep track of the unique index key for each preference
    ''' <summary>
    ''' Starts as a plain Object whose type name is System.Object; SetValue relies on that name
    ''' differing from any typed value.
    ''' </summary>
    Private mobjPrefValue As Object = New Object                ' //stores the current value for this preference
    ''' <summary>
    ''' Starts as a plain Object until SetDefaultValue stores a typed default.
    ''' </summary>
    Private mobjDefaultValue As Object = New Object             ' //stores the default value for this preference
    Private mvenmPrefDataType As genmPrefDataType = 0           ' // stores the Pref Data type
    ''' <summary>
    ''' Raised by SetValue when the value changes; cleared only through the Dirty property.
    ''' </summary>
    Private mblnDirty As Boolean = False                        ' //used to let us know if this guy is changed and we should save it
    Private mblnInstantSave As Boolean = False                  ' //used to let our save process know if this is an instant save or not


    ''' <summary>
    ''' COM clients create the class through this parameterless constructor.
    ''' </summary>
    Public Sub New()
        On Error GoTo ErrorHandler

        ' * Description -> Our default creator, stuff our defaults in
        ' * Created   - 2.2.02

        Exit Sub

ErrorHandler:
        Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next
    End Sub
    Public Function Copy(objSourcePref As CPref) As Boolean
        On Error GoTo ErrorHandler

        ' * Created   - 2.2.02

        Dim blnSuccess As Boolean                                   ' //Our return status

        Dim objSettings As CPref

        blnSuccess = False

        ' With no source, nothing is copied and False is returned.
        If objSourcePref Is Nothing Then
            Exit Function
        End If

        objSettings = CType(objSourcePref, CPref)               ' //pass these refs to our assist object for readability

        Me.ParentPrefType = objSettings.ParentPrefType
        Me.ParentPrefIndex = objSettings.ParentPrefIndex
        Me.PrefCategory = objSettings.PrefCategory
        Me.PrefType = objSettings.PrefType
        Me.PrefIndex = objSettings.PrefIndex
        Me.PrefDataType = objSettings.PrefDataType

        ' // We set the value and the DefaultValue through our setters just in case there's any conversion
        ' // The Dirty flag is copied from the source afterwards
        Me.SetValue(objSettings.Value, True)
        Me.SetDefaultValue(objSettings.DefaultValue)

        ' Copied after SetValue so the source's flag replaces whatever SetValue raised.
        Me.Dirty = objSettings.Dirty
        Me.InstantSave = objSettings.InstantSave

        objSettings = Nothing
        blnSuccess = True

        Copy = blnSuccess

        Exit Function

ErrorHandler:
        Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Converts using the stored data type. If none was set, the field still holds 0 and the Select
    ''' decides by that value.
    ''' </summary>
    Public Sub SetDefaultValue(varDefaultValue As Object)
        On Error GoTo ErrorHandler

        ' * Description -> This function allows us to set this object's default value withOUT having to specify the datatype.
        ' *                The current data type of this preference is used
        ' * Created   - 1.1 -> 1.9.01

        SetDefaultValue(varDefaultValue, mvenmPrefDataType)

        Exit Sub

ErrorHandler:
        MsgBox("Error: " & Err.Number & " -> Description:" & Err.Description)
        Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' The data type passed here replaces the preference's data type, so a call can retype the
    ''' preference. Unrecognised types store the value as text and record the type as Unknown.
    ''' </summary>
    Public Sub SetDefaultValue(varDefaultValue As Object, venmDataType As genmPrefDataType)
        On Error GoTo ErrorHandler

        ' * Description -> This function allows us to set our default value and assign our datatype as well
        ' * Created   - 2.2.00

        Select Case venmDataType

            Case genmPrefDataType.genmPrefDataType_Bool
                If varDefaultValue Is Nothing Then varDefaultValue = False
                mvenmPrefDataType = genmPrefDataType.genmPrefDataType_Bool
                mobjDefaultValue = CBool(varDefaultValue)
            Case genmPrefDataType.genmPrefDataType_String
                If varDefaultValue Is Nothing Then varDefaultValue = ""
                mvenmPrefDataType = genmPrefDataType.genmPrefDataType_String
                mobjDefaultValue = CStr(varDefaultValue)
            Case genmPrefDataType.genmPrefDataType_Short
                If varDefaultValue Is Nothing Then varDefaultValue = CShort(0)
                mvenmPrefDataType = genmPrefDataType.genmPrefDataType_Short
                mobjDefaultValue = CShort(varDefaultValue)
            Case genmPrefDataType.genmPrefDataType_Int
                If varDefaultValue Is Nothing Then varDefaultValue = 0
                mvenmPrefDataType = genmPrefDataType.genmPrefDataType_Int
                mobjDefaultValue = CInt(varDefaultValue)
            Case genmPrefDataType.genmPrefDataType_Double
                If varDefaultValue Is Nothing Then varDefaultValue = 0.0#
                mvenmPrefDataType = genmPrefDataType.genmPrefDataType_Double
                mobjDefaultValue = CDbl(varDefaultValue)
            Case genmPrefDataType.genmPrefDataType_Date
                ' A missing date default becomes the current time at the moment of the call, so
                ' two calls give different defaults.
                If varDefaultValue Is Nothing Then varDefaultValue = Now
                mvenmPrefDataType = genmPrefDataType.genmPrefDataType_Date
                mobjDefaultValue = CDate(varDefaultValue)
            Case genmPrefDataType.genmPrefDataType_Single
                If varDefaultValue Is Nothing Then varDefaultValue = CSng(0.0#)
                mvenmPrefDataType = genmPrefDataType.genmPrefDataType_Single
                mobjDefaultValue = CSng(varDefaultValue)
            Case genmPrefDataType.genmPrefDataType_Byte
                If varDefaultValue Is Nothing Then varDefaultValue = CByte(0)
                mvenmPrefDataType = genmPrefDataType.genmPrefDataType_Byte
                mobjDefaultValue = CByte(varDefaultValue)
            Case Else
                If varDefaultValue Is Nothing Then varDefaultValue = ""
                mvenmPrefDataType = genmPrefDataType.genmPrefDataType_Unknown
                mobjDefaultValue = CStr(varDefaultValue)

        End Select

        Exit Sub

ErrorHandler:
        MsgBox("Error " & Err.Number & ":  " & Err.Description, vbExclamation)
        Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Uses whatever data type is already stored; pass False to set a value without touching Dirty,
    ''' as when loading saved values.
    ''' </summary>
    Public Sub SetValue(varValue As Object, Optional blnSetDirtyFlag As Boolean = True)
        On Error GoTo ErrorHandler

        ' * Description -> This function allows us to set our value without having to specify it's data type or set it's Dirty flag
        ' *                The current data type of this preference is used
        ' * Created   - 1.1 -> 1.8.01

        Call SetValue(varValue, mvenmPrefDataType, blnSetDirtyFlag)

        Exit Sub

ErrorHandler:
        ' The overload below has already shown the message; the error is passed on to the caller.
        Dim intErrorNumber As Integer = Err.Number
        Dim strSystemError As String = Err.Description
        Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod(), intErrorNumber, strSystemError)
        Err.Raise(intErrorNumber, , strSystemError)
    End Sub
    ''' <summary>
    ''' Every branch records the data type before converting, and Nothing is replaced by that type's
    ''' zero, empty string, False or current time.
    ''' </summary>
    Public Sub SetValue(varValue As Object, venmDataType As genmPrefDataType, Optional blnSetDirtyFlag As Boolean = True)
        On Error GoTo ErrorHandler

        ' * Description -> This function allows us to set our value accordingly, we pass our datatype
        ' * Created   - 1.1 -> 1.8.01

        Dim varOldPrefValue As Object                         ' //stores the pref's previous value. Used to set the dirty flag if need be
        Dim blnDirty As Boolean = False                     ' //used if we want to set dirty based on the pre-any new Pref value

        ' The previous value is captured before conversion so the dirty test compares old and new
        ' stored values, not the raw input.
        varOldPrefValue = mobjPrefValue
        Dim venmOldDataType As genmPrefDataType = mvenmPrefDataType

        Select Case venmDataType

            Case genmPrefDataType.genmPrefDataType_Bool
                If varValue Is Nothing Then varValue = False
                mvenmPrefDataType = genmPrefDataType.genmPrefDataType_Bool
                If varValue.ToString() = "" Then
                    ' An empty string falls back to the default value, so SetDefaultValue should
                    ' run before SetValue; until then the default is a plain Object and cannot
                    ' convert to Boolean.
                    varValue = mobjDefaultValue
                End If
                mobjPrefValue = CBool(varValue)
            Case genmPrefDataType.genmPrefDataType_String
                If varValue Is Nothing Then varValue = ""
                mvenmPrefDataType = genmPrefDataType.genmPrefDataType_String
                ' Strings take any input unchanged; an empty string is stored as empty, not
                ' replaced by the default.
                mobjPrefValue = CStr(varValue)
            Case genmPrefDataType.genmPrefDataType_Short
                If varValue Is Nothing Then varValue = CShort(0)
                mvenmPrefDataType = genmPrefDataType.genmPrefDataType_Short

                ' Only string input is screened with IsNumeric; a non-numeric string falls back to
                ' the typed default. With an Int default of 5, "abc" stores 5 and "12" stores 12.
                ' Numbers outside the type's range still raise overflow, for example 40000 as
                ' Short.
                If varValue.GetType().FullName = "System.String" Then
                    If Not IsNumeric(varValue) Then
                        varValue = mobjDefaultValue
                    End If
                End If

                mobjPrefValue = CShort(varValue)
            Case genmPrefDataType.genmPrefDataType_Int
                If varValue Is Nothing Then varValue = 0
                mvenmPrefDataType = genmPrefDataType.genmPrefDataType_Int

                If varValue.GetType().FullName = "System.String" Then
                    If Not IsNumeric(varValue) Then
                        varValue = mobjDefaultValue
                    End If
                End If

                mobjPrefValue = CInt(varValue)
            Case genmPrefDataType.genmPrefDataType_Double
                If varValue Is Nothing Then varValue = 0.0#
                mvenmPrefDataType = genmPrefDataType.genmPrefDataType_Double

                If varValue.GetType().FullName = "System.String" Then
                    If Not IsNumeric(varValue) Then
                        varValue = mobjDefaultValue
                    End If
                End If

                mobjPrefValue = CDbl(varValue)
            Case genmPrefDataType.genmPrefDataType_Date
                If varValue Is Nothing Then varValue = Now
                mvenmPrefDataType = genmPrefDataType.genmPrefDataType_Date
                ' As with Boolean, only an empty string falls back to the default; any other text
                ' must parse as a date.
                If varValue.ToString() = "" Then
                    varValue = mobjDefaultValue
                End If
                mobjPrefValue = CDate(varValue)
            Case genmPrefDataType.genmPrefDataType_Single
                If varValue Is Nothing Then varValue = CSng(0.0#)
                mvenmPrefDataType = genmPrefDataType.genmPrefDataType_Single

                If varValue.GetType().FullName = "System.String" Then
                    If Not IsNumeric(varValue) Then
                        varValue = mobjDefaultValue
                    End If
                End If

                mobjPrefValue = CSng(varValue)
            Case genmPrefDataType.genmPrefDataType_Byte
                If varValue Is Nothing Then varValue = CByte(0)
                mvenmPrefDataType = genmPrefDataType.genmPrefDataType_Byte
                ' Byte has no IsNumeric screening, so a non-numeric string goes straight to CByte,
                ' and values outside 0 to 255 raise overflow.
                mobjPrefValue = CByte(varValue)
            Case Else
                If varValue Is Nothing Then varValue = ""
                mvenmPrefDataType = genmPrefDataType.genmPrefDataType_Unknown
                mobjPrefValue = CStr(varValue)
        End Select


        ' // Now try to set the dirty flag
        If blnSetDirtyFlag = True Then

            ' Once dirty, a preference stays dirty here; SetValue never clears the flag, only the
            ' Dirty setter does, so comparisons are skipped.
            If mblnDirty = True Then Exit Sub

            ' A change of stored type counts as a change by itself. After construction the old
            ' value is a plain Object, so the first SetValue with the dirty flag always marks the
            ' preference dirty, even when the new value equals the default.
            If varOldPrefValue.GetType().FullName <> mobjPrefValue.GetType().FullName Then
                blnDirty = True
            Else

                ' Types match here, so each value is converted to that type and compared, for
                ' example two Int32 values 3 and 3 leave Dirty unchanged.
                Select Case mobjPrefValue.GetType().FullName
                    Case "System.Boolean"
                        If CBool(mobjPrefValue) <> CBool(varOldPrefValue) Then
                            blnDirty = True
                        End If
                    Case "System.String"
                        If CStr(mobjPrefValue) <> CStr(varOldPrefValue) Then
                            blnDirty = True
                        End If
                    Case "System.Int16"
                        If CShort(mobjPrefValue) <> CShort(varOldPrefValue) Then
                            blnDirty = True
                        End If
                    Case "System.Int32"
                        If CInt(mobjPrefValue) <> CInt(varOldPrefValue) Then
                            blnDirty = True
                        End If
                    Case "System.Double"
                        If CDbl(mobjPrefValue) <> CDbl(varOldPrefValue) Then
                            blnDirty = True
                        End If
                    Case "System.DateTime"
                        If CDate(mobjPrefValue) <> CDate(varOldPrefValue) Then
                            blnDirty = True
                        End If
                    Case "System.Single"
                        If CSng(mobjPrefValue) <> CSng(varOldPrefValue) Then
                            blnDirty = True
                        End If
                    Case "System.Byte"
                        If CByte(mobjPrefValue) <> CByte(varOldPrefValue) Then
                            blnDirty = True
                        End If
                    Case Else
                        ' Any other type is compared by its text form.
                        If mobjPrefValue.ToString() <> varOldPrefValue.ToString() Then
                            blnDirty = True
                        End If
                End Select
            End If

            ' // Alright, we successfully changed the value on the fly, let's mark this guy as dirty so it gets saved or restored
            If blnDirty = True Then
                ' Dirty is only ever raised here, never lowered.
                mblnDirty = True
            End If

        End If

        Exit Sub

ErrorHandler:
        ' A failed conversion restores the previous value and data type and passes the error on
        ' to the caller.
        Dim intErrorNumber As Integer = Err.Number
        Dim strSystemError As String = Err.Description
        mobjPrefValue = varOldPrefValue
        mvenmPrefDataType = venmOldDataType
        MsgBox("Error " & intErrorNumber & ":  " & strSystemError, vbExclamation)
        Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod(), intErrorNumber, strSystemError)
        Err.Raise(intErrorNumber, , strSystemError)
    End Sub
    Public Function Write() As Boolean
        On Error GoTo ErrorHandler

        ' * Created   - 2.11.02


        ' // Can't write an indivdual value here, I'll need to use a higher-level object to accomplish the writing

        MsgBox("To Do -> Implement this Function -> CPref.Write()!")

        Write = True

        Exit Function

ErrorHandler:
        Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Returns the default cast back to its stored runtime type. Before any SetDefaultValue the
    ''' field is a plain Object and falls to Case Else, returning the text "System.Object".
    ''' </summary>
    Public ReadOnly Property DefaultValue() As Object
        Get
            ' * Created   - 2.2.02

            Select Case mobjDefaultValue.GetType().FullName
                Case "System.Boolean"
                    DefaultValue = CBool(mobjDefaultValue)
                Case "System.String"
                    DefaultValue = CStr(mobjDefaultValue.ToString())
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
                Case Else
                    DefaultValue = CStr(mobjDefaultValue.ToString())
            End Select
        End Get
    End Property
    Public Property Dirty() As Boolean
        Get
            ' * Created   - 2.11.02

            Dirty = mblnDirty
        End Get
        Set(value As Boolean)
            ' * Created   - 2.11.02

            mblnDirty = value
        End Set
    End Property
    Public Property InstantSave() As Boolean
        Get
            ' * Created   - 2.11.02

            InstantSave = mblnInstantSave
        End Get
        Set(value As Boolean)
            ' * Created   - 2.11.02

            mblnInstantSave = value
        End Set
    End Property
    Public Property ParentPrefIndex() As Integer
        Get
            ' * Description -> Index of the parent of this object
            ' * Created   - 2.2.02

            ParentPrefIndex = mintParentPrefIndex
        End Get
        Set(value As Integer)
            ' * Description -> Index of the parent of this object
            ' * Created   - 2.2.02

            mintParentPrefIndex = value
        End Set
    End Property
    ''' <summary>
    ''' Setting this does not convert the stored value or default; only SetValue and SetDefaultValue
    ''' convert.
    ''' </summary>
    Public Property PrefDataType() As genmPrefDataType
        Get
            ' * Description -> type of our current pref
            ' * Created   - 1.1 - 1.8.01

            PrefDataType = mvenmPrefDataType
        End Get
        Set(value As genmPrefDataType)
            ' * Description -> type of our current pref
            ' * Created   - 1.1 - 1.8.01

            mvenmPrefDataType = value
        End Set
    End Property
    Public Property ParentPrefType() As Integer
        Get
            ' * Description -> Type of the parent of this object
            ' * Created   - 2.2.02

            ParentPrefType = mintParentPrefType
        End Get
        Set(value As Integer)
            ' * Description -> Type of the parent of this object
            ' * Created   - 2.2.02

            mintParentPrefType = value
        End Set
    End Property
    Public Property PrefCategory() As Integer
        Get
            ' * Description -> each preference object has a category with which it falls into, this is the category property which ties
            ' *                into our category in the table
            ' * Created   - 1.1 - 1.8.01

            PrefCategory = mintPrefCategory
        End Get
        Set(value As Integer)
            ' * Description -> each preference object has a category with which it falls into, this is the category property which ties
            ' *                into our category in the table
            ' * Created   - 1.1 - 1.8.01

            mintPrefCategory = value
        End Set
    End Property
    Public Property PrefIndex() As Integer
        Get
            ' * Created   - 2.2.02

            PrefIndex = mintPrefIndex
        End Get
        Set(value As Integer)
            ' * Created   - 2.2.02

            mintPrefIndex = value
        End Set
    End Property
    Public Property PrefType() As Integer
        Get
            ' * Description -> each preference object has a category with which it falls into, this is the preference property (trivial/serious, etc)
            ' * Created   - 1.1 - 1.8.01

            PrefType = mvenmPrefType
        End Get
        Set(value As Integer)
            ' * Description -> each preference object has a category with which it falls into, this is the preference property (trivial/serious, etc)
            ' * Created   - 1.1 - 1.8.01

            mvenmPrefType = value
        End Set
    End Property
    ''' <summary>
    ''' Same rule as DefaultValue: an unset value comes back as the text "System.Object".
    ''' </summary>
    Public ReadOnly Property Value() As Object
        Get
            On Error GoTo ErrorHandler

            ' * Description -> Returns the value for our Pref
            ' * Created   - 1.10.01

            Select Case mobjPrefValue.GetType().FullName
                Case "System.Boolean"
                    Value = CBool(mobjPrefValue)
                Case "System.String"
                    Value = CStr(mobjPrefValue.ToString())
                Case "System.Int16"
                    Value = CShort(mobjPrefValue)
                Case "System.Int32"
                    Value = CInt(mobjPrefValue)
                Case "System.Double"
                    Value = CDbl(mobjPrefValue)
                Case "System.DateTime"
                    Value = CDate(mobjPrefValue)
                Case "System.Single"
                    Value = CSng(mobjPrefValue)
                Case "System.Byte"
                    Value = CByte(mobjPrefValue)
                Case Else
                    Value = CStr(mobjPrefValue.ToString())
            End Select

            Exit Property
            ' -----------------------------------------------------
            '
            '           Manage errors for this file
            ' -----------------------------------------------------
ErrorHandler:

            ' Err is copied first so the message box and the debug log report the same error.
            Dim intErrorNumber As Integer               ' //If an error occurs, track the error number
            Dim strSystemError As String                ' //If an error occurs, track the system error desc

            ' // First, let's save any system level error stuff
            intErrorNumber = Err.Number
            strSystemError = Err.Description

            MsgBox("Error " & intErrorNumber & ":  " & strSystemError, vbExclamation)
            Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod(), intErrorNumber, strSystemError)
            Resume Next
        End Get
    End Property

End Class
