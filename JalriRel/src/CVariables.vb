' Keeps a collection of CVariable objects on top of CGeneric_Collection, where each entry is
' stored under a key that CWin32Helper.GenerateKey builds from the variable name, and lets callers
' add, look up, change, clear and remove them. Most mutating methods first check VariableExists,
' then change the variable, raise the matching event so listeners can follow the collection, and
' mark the shared CDirty object. Errors are trapped by On Error handlers that copy the error
' number and description into locals and then either jump to the exit label or resume at the next
' statement, so callers see failure only through a False result or Nothing. RebuildVariable joins
' values split across numbered companion variables back into one dynamic variable and then drops
' the companions.
Option Strict Off
Option Explicit On

Imports FTWin32

''' <summary>
''' ComClass exposes the class and its public events to COM clients; the inherited collection holds
''' CVariable objects, addressed either by 1-based position or by a key generated from the name.
''' </summary>
<ComClass()>
Public Class CVariables
    Inherits FTCollection.CGeneric_Collection
#Region "New Members"
    ''' <summary>
    ''' Shared dirty tracker supplied by the owner through Dirty; the mutating methods set its Dirty
    ''' flag to True, and only AddVariableByName checks that it has been assigned.
    ''' </summary>
    Private mobjDirty As CDirty
    ''' <summary>
    ''' Builds the lookup key from a variable name, so adds, lookups and removals by name all use
    ''' the same key form.
    ''' </summary>
    Private mobjFTWin32 As CWin32Helper
    ''' <summary>
    ''' Optional trace sink; each use is guarded by a Nothing check and by IsTraceOn.
    ''' </summary>
    Private mobjDiagnostics As EvlaRo.CDiag
    ''' <summary>
    ''' Raised by both add methods after the entry is stored.
    ''' </summary>
    Public Event VariableAdded(ByVal strVariableName As String, ByVal varValue As Object, ByVal venmVariableDataType As GalvoTra.genmVariableDataType)
    ''' <summary>
    ''' Carries both the old and the new name so listeners can re-key their own view when
    ''' UpdateVariable renames a variable; for plain value changes both names are the same.
    ''' </summary>
    Public Event VariableChanged(ByVal strOrigVariableName As String, ByVal strNewVariableName As String, ByVal varValue As Object, ByVal venmVariableDataType As GalvoTra.genmVariableDataType, ByVal strNote As String, ByVal strDescription As String)
    ''' <summary>
    ''' Raised by DeleteVariable for one name, and by DeleteAllVariables for each entry when it is
    ''' asked to raise events.
    ''' </summary>
    Public Event VariableDeleted(ByVal strVariableName As String)
    ''' <summary>
    ''' Raised only from TriggerLoadComplete.
    ''' </summary>
    Public Event VariableFinishedLoading()
    ''' <summary>
    ''' Raised only from HighlightVariable.
    ''' </summary>
    Public Event HighlightVariableEvent(ByVal strVariableName As String)
    ''' <summary>
    ''' Returns the number of stored entries, which is also the upper bound of the 1-based position
    ''' loops in RebuildVariable.
    ''' </summary>
    Public Overrides ReadOnly Property Count() As Integer
        Get
            Return MyBase.Count()
        End Get
    End Property
    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Return mobjDiagnostics
        End Get
        Set(ByVal objDiag As EvlaRo.CDiag)
            mobjDiagnostics = objDiag
        End Set
    End Property

    Public Property Dirty() As CDirty
        Get
            Dirty = mobjDirty
        End Get
        Set(ByVal cdcValue As CDirty)
            mobjDirty = cdcValue
        End Set
    End Property
    ''' <summary>
    ''' Looks up by position and returns Nothing instead of raising when ItemExists reports no entry
    ''' there; Variable(Integer) behaves the same way.
    ''' </summary>
    Public ReadOnly Property Item(ByVal intPositionIndex As Integer) As CVariable
        Get
            If MyBase.ItemExists(intPositionIndex) Then
                Item = CType(MyBase.ItemByIndex(intPositionIndex), CVariable)
            Else
                Item = Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property Variable(ByVal intPositionIndex As Integer) As CVariable
        Get
            If MyBase.ItemExists(intPositionIndex) Then
                Variable = CType(MyBase.ItemByIndex(intPositionIndex), CVariable)
            Else
                Variable = Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Looks up by name through the generated key; an unknown name yields Nothing.
    ''' </summary>
    Public ReadOnly Property Variable(ByVal strVariableName As String) As CVariable
        Get
            If MyBase.ItemExists(mobjFTWin32.GenerateKey(strVariableName)) Then
                Variable = CType(MyBase.ItemByKey(mobjFTWin32.GenerateKey(strVariableName)), CVariable)
            Else
                Variable = Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property VariableByName(ByVal strVariableName As String) As CVariable
        Get
            Return Variable(strVariableName)
        End Get
    End Property
    Public ReadOnly Property VariableExists(ByVal strVariableName As String) As Boolean
        Get
            ' Added handler to prevent the error returned when the variable isn't found.
            Dim strIndexKey As String = String.Empty
            On Error GoTo ErrHandler

            VariableExists = False

            ' If GenerateKey or ItemExists raises, the handler jumps to the exit label and the
            ' result stays at the False assigned above.
            strIndexKey = mobjFTWin32.GenerateKey(strVariableName)
            VariableExists = MyBase.ItemExists(strIndexKey)

ErrHandlerExit:
            On Error Resume Next
            strIndexKey = Nothing

            Exit Property

ErrHandler:
            Dim lngErrNum As Integer = Err.Number
            Dim strErrDesc As String = Err.Description

            GoTo ErrHandlerExit
        End Get
    End Property
    ''' <summary>
    ''' A failure while creating the key helper is swallowed, leaving mobjFTWin32 as Nothing;
    ''' VariableExists then reports False for every name because its call to GenerateKey raises and
    ''' is trapped.
    ''' </summary>
    Public Sub New()
        ' object construction
        Try
            mobjFTWin32 = New CWin32Helper()
        Catch ex As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Returns False without changes when the name is already present or a step fails before the
    ''' Add, and True once the variable is stored. blnSetDirtyFlag is passed only to the variable's
    ''' own SetValue, while the collection's CDirty object is marked regardless.
    ''' </summary>
    Public Function AddVariableByName(ByVal strVariableName As String, ByVal venmVariableDataType As GalvoTra.genmVariableDataType, Optional ByVal varValue As Object = "", Optional ByVal strDescription As String = "", Optional ByVal strNote As String = "", Optional ByVal blnSetDirtyFlag As Boolean = True) As Boolean
        Const cstrModule As String = "clsVariables.vb"
        Const cstrFunction As String = "AddVariableByName"
        Dim objVariable As CVariable

        On Error GoTo ErrHandler

        AddVariableByName = False

        'Don't proceed if the variable already exists
        If VariableExists(strVariableName) Then
            GoTo ErrHandlerExit

        End If

        objVariable = New CVariable
        With objVariable
            .Name = strVariableName
            .DataType = venmVariableDataType
            .SetValue(varValue, blnSetDirtyFlag)
            .Description = strDescription
            .Note = strNote

        End With

        'Now add the variable to the collection using the variable name as the index value
        Add(objVariable, mobjFTWin32.GenerateKey(strVariableName))
        ' The event reports the value as passed in, not as read back from the variable after
        ' SetValue.
        RaiseEvent VariableAdded(strVariableName, varValue, venmVariableDataType)
        AddVariableByName = True

        ' This is the only method here that checks for a missing dirty tracker before marking it.
        If (Not mobjDirty Is Nothing) Then
            mobjDirty.Dirty = True

        End If

' Shared exit for success, duplicates and errors; On Error Resume Next keeps the cleanup from
' raising.
ErrHandlerExit:
        On Error Resume Next
        objVariable = Nothing

        Exit Function

' The error is read into locals and not rethrown, so the only visible sign of failure is the False
' result.
ErrHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        GoTo ErrHandlerExit

    End Function

    ''' <summary>
    ''' Stores an already built variable under the key generated from its Name and raises
    ''' VariableAdded with the variable's own value and type; a duplicate name returns False with
    ''' nothing changed.
    ''' </summary>
    Public Function AddVariableByObject(ByVal objVariable As CVariable) As Boolean
        On Error GoTo ErrHandler

        'NOTE: when adding a variable using this function, it is assumed that 
        ' the variable does not require the DIRTY flag to be set (i.e. being loaded)
        '
        AddVariableByObject = False
        With objVariable
            'Don't proceed if the variable already exists
            If VariableExists(.Name) Then
                Exit Function
            End If

            'Add the variable to the collection and set the Dirty Flag
            MyBase.Add(objVariable, mobjFTWin32.GenerateKey(objVariable.Name))
            RaiseEvent VariableAdded(.Name, .Value, .DataType)
        End With

        AddVariableByObject = True

        mobjDirty.Dirty = True

        Exit Function

ErrHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        ' Resume Next continues with the statement after the one that failed, so the remaining
        ' steps still run.
        Resume Next

    End Function

    ''' <summary>
    ''' Empties the base collection, discarding any exception, without raising VariableDeleted or
    ''' touching the dirty tracker; DeleteAllVariables is the variant that can notify listeners.
    ''' </summary>
    Public Overrides Sub Clear()
        Try
            MyBase.Clear()
        Catch excep As System.Exception

        End Try
    End Sub
    ''' <summary>
    ''' Clears each stored variable through ClearVariable, so each change raises its own
    ''' VariableChanged event and marks the dirty tracker; enumerating while clearing works because
    ''' ClearVariable changes values but never adds or removes entries.
    ''' </summary>
    Public Sub ClearAllVariableValues()
        Const cstrModule As String = "clsVariables.vb"
        Const cstrFunction As String = "ClearAllVariableValues"
        Dim objVariable As CVariable
        Dim objEnum As System.Collections.IEnumerator

        On Error GoTo ErrHandler

        objEnum = GetEnumerator()
        While objEnum.MoveNext
            objVariable = CType(objEnum.Current, CVariable)
            ClearVariable(objVariable.Name)

        End While
        ' Releases the enumerator when it supports IDisposable.
        If TypeOf objEnum Is IDisposable Then
            TryCast(objEnum, IDisposable).Dispose()

        End If

        On Error Resume Next

        Exit Sub

ErrHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        Resume Next

    End Sub
    ''' <summary>
    ''' Resets one variable's value; VariableChanged is raised only when IsDifferentValue reports
    ''' that the cleared value differs from the cached original, so clearing a variable whose value
    ''' does not change raises no event, but the dirty tracker is marked either way.
    ''' </summary>
    Public Sub ClearVariable(ByVal strVariableName As String)
        Const cstrModule As String = "clsVariables.vb"
        Const cstrFunction As String = "ClearVariable"
        Dim objVariable As CVariable = Nothing
        Dim objOrigValue As Object = Nothing

        On Error GoTo ErrHandler

        'Don't proceed if the variable doesn't exist.
        If VariableExists(strVariableName) = False Then
            GoTo ErrHandlerExit

        End If

        objVariable = Variable(mobjFTWin32.GenerateKey(strVariableName))
        With objVariable
            'Cache the original value.
            objOrigValue = .Value

            'Clear the value.
            .ClearVariable()

            'Check if the variable changed
            If .IsDifferentValue(objOrigValue) Then
                ' The name is reported as the caller supplied it, in both the old and the new name
                ' positions.
                RaiseEvent VariableChanged(strVariableName, strVariableName, .Value, .DataType, .Note, .Description)

            End If

        End With

        'Setting the dirty flag this way assumes that all variables require a checkpoint save
        mobjDirty.Dirty = True

ErrHandlerExit:
        On Error Resume Next
        objVariable = Nothing
        objOrigValue = Nothing

        Exit Sub

ErrHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        Resume Next
    End Sub
    ''' <summary>
    ''' Removes every variable; with blnRaiseEvents True, VariableDeleted is raised for each entry
    ''' first, while all are still in the collection, so handlers can still look them up. The dirty
    ''' tracker is not marked here.
    ''' </summary>
    Public Sub DeleteAllVariables(ByVal blnRaiseEvents As Boolean)
        Const cstrModule As String = "clsVariables.vb"
        Const cstrFunction As String = "DeleteAllVariables"
        Dim objVariable As CVariable
        Dim objEnum As System.Collections.IEnumerator

        On Error GoTo ErrHandler

        If blnRaiseEvents Then
            objEnum = GetEnumerator()
            While objEnum.MoveNext
                objVariable = CType(objEnum.Current, CVariable)
                RaiseEvent VariableDeleted(objVariable.Name)

            End While
            If TypeOf objEnum Is IDisposable Then
                TryCast(objEnum, IDisposable).Dispose()

            End If

        End If

        ' MyBase.Clear is called directly, bypassing the overridden Clear and its exception
        ' handling; a failure here goes to ErrHandler instead.
        MyBase.Clear()

        On Error Resume Next

        Exit Sub

ErrHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        Resume Next

    End Sub
    ''' <summary>
    ''' Removes by generated key, then raises VariableDeleted and marks the dirty tracker; if Remove
    ''' raises, the handler ends the method, so neither the event nor the dirty flag follows.
    ''' </summary>
    Public Sub DeleteVariable(ByVal strVariableName As String)
        Const cstrModule As String = "clsVariables.vb"
        Const cstrFunction As String = "DeleteVariable"

        On Error GoTo ErrHandler

        MyBase.Remove(mobjFTWin32.GenerateKey(strVariableName))

        RaiseEvent VariableDeleted(strVariableName)
        mobjDirty.Dirty = True

        On Error Resume Next

        Exit Sub

ErrHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
    End Sub

    ''' <summary>
    ''' Only relays the name to HighlightVariableEvent listeners; the collection is not changed and
    ''' the name is not checked.
    ''' </summary>
    Public Sub HighlightVariable(ByVal strVariableName As String)
        On Error GoTo ErrHandler

        RaiseEvent HighlightVariableEvent(strVariableName)

        Exit Sub

ErrHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        Resume Next

    End Sub
    ''' <summary>
    ''' Reassembles values stored in pieces: for each variable whose DataType is
    ''' genmDataTypeDynamic, RebuildVariableValue joins its value with those of Name_2, Name_3 and
    ''' so on, the joined text is stored with the dirty flag set, and the numbered pieces used are
    ''' then removed. For example Body of 255 characters, Body_2 of 255 and Body_3 of 10 become one
    ''' 520-character Body, and Body_2 and Body_3 are deleted.
    ''' </summary>
    Public Sub RebuildVariable()
        Dim objParsedVariables As CVariables
        Dim objVariable As CVariable
        Dim lngIndex As Integer

        On Error GoTo ErrHandler

        'Does the variable require rebuilding?
        objParsedVariables = New CVariables
        With Me
            ' Count is read once when the loop starts, and positions run from 1.
            For lngIndex = 1 To .Count()
                objVariable = CType(MyBase.ItemByIndex(lngIndex), CVariable)
                If objVariable.DataType = GalvoTra.genmVariableDataType.genmDataTypeDynamic Then
                    'Rebuild the variable
                    objVariable.SetValue(RebuildVariableValue(objVariable.Name, objParsedVariables, 1), True)

                    If Not (mobjDiagnostics Is Nothing) Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod,
                                                         "After call to RebuildVariableValue() " & objVariable.Name & " has [" & Len(objVariable.Value) & "] characters.",
                                                         0, 0, False, GalvoTra.genmTraceLineColor.genmTraceLineColorDefault, True, False)
                        End If
                    End If

                End If
            Next lngIndex

            'Delete the parsedvariables
            For lngIndex = 1 To objParsedVariables.Count
                ' This second pass runs only after every dynamic variable has been rebuilt, so
                ' deleting pieces does not shift the positions the first loop walks.
                objVariable = CType(objParsedVariables.[ItemByIndex](lngIndex), CVariable)
                If Not (mobjDiagnostics Is Nothing) Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod,
                                                   "Removing variable (" & objVariable.Name & ") from the collection.",
                                                   0, 0, False, GalvoTra.genmTraceLineColor.genmTraceLineColorDefault, True, False)
                    End If
                End If
                ' Each piece is removed by its generated key; removal here raises no
                ' VariableDeleted event and does not mark the dirty tracker directly.
                MyBase.Remove(mobjFTWin32.GenerateKey(objVariable.Name))

            Next lngIndex

        End With

        On Error Resume Next
        objVariable = Nothing
        objParsedVariables = Nothing
        Exit Sub

' The error is traced when tracing is on and execution resumes at the next statement, so one
' failing variable does not stop the loop over the others.
ErrHandler:
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, " -> Error " & Err.Number & ": '" & Err.Description & "'", 1, 0, True, GalvoTra.genmTraceLineColor.genmTraceLineColorDefault, True, False)
            End If
        End If
        Resume Next

    End Sub

    ''' <summary>
    ''' Recursively joins one split value: index 1 reads the base name, higher indexes read
    ''' Name_index. A piece longer than 254 characters means another piece follows, so the next
    ''' index is appended; 254 characters or fewer ends the chain. A missing piece also ends it,
    ''' contributing Nothing, which concatenates as an empty string. Each piece above index 1 is
    ''' collected in objVariablesToRemove; the base variable is kept.
    ''' </summary>
    Private Function RebuildVariableValue(ByVal strVariableName As String, ByVal objVariablesToRemove As CVariables, Optional ByVal intIndex As Integer = 1) As String
        Dim strLine As String
        Dim strTemp As String

        On Error GoTo ErrHandler

        RebuildVariableValue = Nothing
        ' Without a list to collect pieces the result stays Nothing.
        If (objVariablesToRemove Is Nothing) Then GoTo ErrHandlerExit

        If intIndex > 1 Then
            strTemp = strVariableName & "_" & intIndex
        Else
            strTemp = strVariableName
        End If

        If VariableExists(strTemp) Then
            strLine = RetrieveVariableValue(strTemp, Nothing)

            ' With 255 characters in Body and 40 in Body_2, this appends Body_2's text and returns
            ' 295 characters; Body_2 at 40 characters stops the recursion.
            If Len(strLine) > 254 Then
                RebuildVariableValue = strLine & RebuildVariableValue(strVariableName, objVariablesToRemove, intIndex + 1)
            Else
                RebuildVariableValue = strLine
            End If

            'Add the variable to be removed.
            If intIndex > 1 Then
                ' Pieces are added without a key, so the caller reads them back by position.
                objVariablesToRemove.Add(VariableByName(strTemp))
            End If

        End If

ErrHandlerExit:
        On Error Resume Next

        Exit Function
ErrHandler:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        If Not (mobjDiagnostics Is Nothing) Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Error " & intErrNumber & ": '" & strErrDescription, 0, 0, False, GalvoTra.genmTraceLineColor.genmTraceLineColorDefault, True, False)
            End If
        End If

        Resume Next

    End Function

    ''' <summary>
    ''' Returns the stored value, or Nothing with blnResult False when the name is absent or a step
    ''' fails; blnResult is ByRef so callers can tell a missing variable from one whose value is
    ''' Nothing.
    ''' </summary>
    Public Function RetrieveVariableValue(ByVal strVariableName As String, Optional ByRef blnResult As Boolean = False) As Object
        Const cstrModule As String = "clsVariables.vb"
        Const cstrFunction As String = "RetrieveVariableValue"
        Dim objVariable As CVariable

        On Error GoTo ErrHandler

        RetrieveVariableValue = Nothing

        blnResult = False

        'Don't proceed if the variable doesn't exist.
        If VariableExists(strVariableName) = False Then
            GoTo ErrHandlerExit

        End If

        objVariable = Variable(mobjFTWin32.GenerateKey(strVariableName))
        RetrieveVariableValue = objVariable.Value
        blnResult = True

ErrHandlerExit:
        On Error Resume Next
        objVariable = Nothing

        Exit Function

ErrHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        GoTo ErrHandlerExit

    End Function
    ''' <summary>
    ''' Sets the value of an existing variable, raises VariableChanged with the name in both
    ''' positions and marks the dirty tracker; an unknown name returns False with no event. Unlike
    ''' UpdateVariable, the event is raised even when the new value equals the old one.
    ''' </summary>
    Public Function SetVariableValue(ByVal strVariableName As String, ByVal objValue As Object, Optional ByVal blnSetDirtyFlag As Boolean = True) As Boolean
        Const cstrModule As String = "clsVariables.vb"
        Const cstrFunction As String = "SetVariableValue"
        Dim objVariable As CVariable

        On Error GoTo ErrHandler

        SetVariableValue = False

        'Don't proceed if the variable doesn't exist.
        If VariableExists(strVariableName) = False Then
            GoTo ErrHandlerExit

        End If

        objVariable = Variable(strVariableName)
        With objVariable
            .SetValue(objValue, blnSetDirtyFlag)
            RaiseEvent VariableChanged(.Name, .Name, .Value, .DataType, .Note, .Description)

        End With

        mobjDirty.Dirty = True
        SetVariableValue = True

ErrHandlerExit:
        On Error Resume Next
        objVariable = Nothing

        Exit Function

ErrHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        Resume Next

    End Function
    ''' <summary>
    ''' Lets the owner announce, once it has finished adding variables, that loading is complete;
    ''' the collection itself keeps no loading state.
    ''' </summary>
    Public Sub TriggerLoadComplete()
        Const cstrModule As String = "clsVariables.vb"
        Const cstrFunction As String = "TriggerLoadComplete"

        On Error GoTo ErrHandler

        RaiseEvent VariableFinishedLoading()

        Exit Sub

ErrHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        Resume Next

    End Sub
    ''' <summary>
    ''' Changes an existing variable's name, type, value, description and note. Nothing happens when
    ''' the original name is unknown, or when every field matches and IsDifferentValue reports no
    ''' value change.
    ''' </summary>
    Public Sub UpdateVariable(ByVal strOrigVariableName As String, ByVal strNewVariableName As String, ByVal venmVariableDataType As GalvoTra.genmVariableDataType, ByVal varValue As Object, ByVal strDescription As String, ByVal strNote As String, Optional ByVal blnSetDirtyFlag As Boolean = True)
        Const cstrModule As String = "clsVariables.vb"
        Const cstrFunction As String = "UpdateVariable"
        Dim objVariable As CVariable

        On Error GoTo ErrHandler

        'Don't proceed if the variable doesn't exist
        If VariableExists(strOrigVariableName) = False Then
            GoTo ErrHandlerExit

        End If

        objVariable = Variable(strOrigVariableName)
        With objVariable
            'Don't proceed if nothing changed.
            If .Name = strNewVariableName And .Description = strDescription And
               .DataType = venmVariableDataType And .Note = strNote And .IsDifferentValue(varValue) = False Then
                GoTo ErrHandlerExit
            End If

        End With

        ' A same-name update edits the stored object in place; a rename goes through
        ' DeleteVariable and AddVariableByName because the key is generated from the name, so
        ' listeners see VariableDeleted and VariableAdded before the VariableChanged raised below.
        If strNewVariableName = strOrigVariableName Then
            ' Just update the variable
            With objVariable
                .Name = strNewVariableName
                .Description = strDescription
                .DataType = venmVariableDataType
                .Note = strNote
                .SetValue(varValue, blnSetDirtyFlag)

            End With

        Else
            'Delete and re-add the variable
            DeleteVariable(strOrigVariableName)
            AddVariableByName(strNewVariableName, venmVariableDataType, varValue, strDescription, strNote)

        End If

        ' Reports the values as passed in, with both names so listeners can follow a rename.
        RaiseEvent VariableChanged(strOrigVariableName, strNewVariableName, varValue, venmVariableDataType, strNote,
                                       strDescription)
        mobjDirty.Dirty = True

ErrHandlerExit:
        On Error Resume Next
        objVariable = Nothing

        Exit Sub

ErrHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        Resume Next

    End Sub
#End Region
End Class
