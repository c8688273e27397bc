Option Strict On
Option Explicit On
Option Infer Off

Imports EvlaRo
Imports FTWin32

''' <summary>
''' Keyed collection of CProperty objects, keyed by GenerateKey(name). Every name lookup, create
''' and remove goes through mobjFTWin32, so these depend on the constructor having created it.
''' Most members catch their own errors, log them only when diagnostics tracing is on, and
''' return a default instead of raising.
''' </summary>
<ComClass()> Public Class CProperties
    Inherits FTCollection.CGeneric_Collection

#Region "Variables/constants"

    Private mobjDiagnostics As CDiag
    Private mobjDirty As CDirty

    Private mobjFTWin32 As CWin32Helper

#End Region

#Region "Properties"

#Region "Public Properties"

    Public Overrides ReadOnly Property Count As Integer
        Get
            Return MyBase.Count
        End Get
    End Property

    Public Property Diagnostics As CDiag
        Get
            Return mobjDiagnostics
        End Get
        Set(value As CDiag)
            'Get and set the Diagnostics class.
            mobjDiagnostics = value
            ' Passed on to the helper and to each property already in the collection.
            ' CreateProperty assigns Dirty to new properties but not Diagnostics.
            mobjFTWin32.Diagnostics = value
            For Each objProperty As CProperty In Me
                objProperty.Diagnostics = value
            Next objProperty
        End Set
    End Property

    Public Property Dirty As CDirty
        Get
            Return mobjDirty
        End Get
        Set(value As CDirty)
            'Get and set the Dirty class.
            mobjDirty = value
            ' CreateProperty also assigns mobjDirty to every property it adds, so properties
            ' created later share the same instance.
            For Each objProperty As CProperty In Me
                objProperty.Dirty = value
            Next objProperty
        End Set
    End Property

    ''' <summary>
    ''' Shadows the base Item. An out-of-range position returns Nothing instead of raising.
    ''' </summary>
    Public Shadows ReadOnly Property Item(ByVal intPositionIndex As Integer) As CProperty
        Get
            If MyBase.ItemExists(intPositionIndex) Then
                Return DirectCast(MyBase.ItemByIndex(intPositionIndex), CProperty)
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property ItemByPropertyName(ByVal strPropertyNameKey As String) As CProperty
        'Return CProperty Object based on the Key.
        Get
            On Error GoTo ErrorHandler
            Dim objProperty As CProperty = Nothing
            Dim strKey As String = Nothing
            ' Checked first so ItemByKey is never called with a missing key. A missing name
            ' returns Nothing.
            If Not PropertyExists(strPropertyNameKey) Then
                Return objProperty
            End If
            strKey = mobjFTWin32.GenerateKey(strPropertyNameKey)
            Return DirectCast(MyBase.ItemByKey(strKey), CProperty)

ErrorHandler:
            'Call error function.
            Dim lngNumber As Integer = Err.Number
            Dim strDescription As String = Err.Description
            'Error trapped, see if error logging is active.
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & lngNumber & ": '" & strDescription)
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns the first property of that type in collection order, or Nothing if there is
    ''' none.
    ''' </summary>
    Public ReadOnly Property ItemByPropertyType(ByVal venmPropertyType As GalvoTra.genmPropertyType) As CProperty
        'Return CProperty Object based on the property type.
        Get
            On Error GoTo ErrorHandler
            Dim objProperty As CProperty = Nothing
            For Each objProperty In Me
                'See if it is the one we are looking for.
                If objProperty.PropertyType = venmPropertyType Then
                    'We found it.
                    ItemByPropertyType = objProperty
                    Exit For
                End If
            Next objProperty
ExitProcedure:
            'Memory cleaning.
            On Error Resume Next
            objProperty = Nothing
            Exit Property

ErrorHandler:
            'Call error function.
            Dim lngNumber As Integer = Err.Number
            Dim strDescription As String = Err.Description
            'Error trapped, see if error logging is active.
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & lngNumber & ": '" & strDescription)
            End If
            GoTo ExitProcedure
        End Get
    End Property

    Public ReadOnly Property ItemCount As Integer
        Get
            Return Count
        End Get
    End Property

    Public ReadOnly Property PropertyExists(ByVal strPropertyNameKey As String) As Boolean
        Get
            On Error GoTo ErrorHandler
            Dim strKey As String = String.Empty
            ' Set before the lookup so an error in key generation or lookup leaves the result
            ' False.
            PropertyExists = False
            strKey = mobjFTWin32.GenerateKey(strPropertyNameKey)
            PropertyExists = MyBase.ItemExists(strKey)
ExitProcedure:
            'Memory cleaning.
            On Error Resume Next
            strKey = Nothing
            Exit Property

ErrorHandler:
            'Call error function.
            Dim lngNumber As Integer = Err.Number
            Dim strDescription As String = Err.Description
            'Error trapped, see if error logging is active.
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & lngNumber & ": '" & strDescription)
            End If
            GoTo ExitProcedure
        End Get
    End Property

    Public ReadOnly Property PropertyExists_ByPropertyType(ByVal venmPropertyType As GalvoTra.genmPropertyType) As Boolean
        Get
            On Error GoTo ErrorHandler
            Dim objProperty As CProperty = Nothing
            For Each objProperty In Me
                'See if it is the one we are looking for.
                If objProperty.PropertyType = venmPropertyType Then
                    'We found it.
                    PropertyExists_ByPropertyType = True
                    Exit For
                End If
            Next objProperty
ExitProcedure:
            'Memory cleaning.
            On Error Resume Next
            objProperty = Nothing
            Exit Property

ErrorHandler:
            'Call error function.
            Dim lngNumber As Integer = Err.Number
            Dim strDescription As String = Err.Description
            'Error trapped, see if error logging is active.
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & lngNumber & ": '" & strDescription)
            End If
            GoTo ExitProcedure
        End Get
    End Property

    ''' <summary>The value of the named property; a keyed read of the collection (ExtProp("NAME")) reaches it.</summary>
    Default Public ReadOnly Property Value(ByVal strPropertyName As String) As Object
        'Return the property value based on the property name.
        Get
            On Error GoTo ErrorHandler
            Dim objProperty As CProperty = Nothing
            ' A missing name returns an empty string, not Nothing, so callers cannot tell a
            ' missing property from an empty value.
            Value = ""
            objProperty = ItemByPropertyName(strPropertyName)
            If objProperty IsNot Nothing Then
                Value = objProperty.Value
            End If
ExitProcedure:
            'Memory cleaning.
            On Error Resume Next
            objProperty = Nothing
            Exit Property

ErrorHandler:
            'Call error function.
            Dim lngNumber As Integer = Err.Number
            Dim strDescription As String = Err.Description
            'Error trapped, see if error logging is active.
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & lngNumber & ": '" & strDescription)
            End If
            GoTo ExitProcedure
        End Get
    End Property

#End Region

#End Region

#Region "Events"

#Region "Class Events"

    Public Sub New()
        'Class initialize.
        Try
            ' A failure here is swallowed, and the class still constructs.
            mobjFTWin32 = New FTWin32.CWin32Helper
        Catch oException As Exception
            'Error creating the Win32 helper object.
        End Try
    End Sub

#End Region

#End Region

#Region "Procedures/methods"

#Region "Public Procedures/methods"

    Public Overrides Sub Clear()
        'This function empty the properties objects.
        'Error handler.
        On Error GoTo ErrorHandler

        'Start of processing.
        MyBase.Clear()

ExitProcedure:
        ' Errors from MyBase.Clear are logged and execution resumes, so callers are never told
        ' that Clear failed.
        On Error Resume Next
        Exit Sub

ErrorHandler:
        'Error clearing the properties.
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), " -> Error " & Err.Number & ": '" & Err.Description & "'", 1, , True)
        End If
        'Resume the execution.
        Resume Next
    End Sub

    Public Sub Copy(ByRef objSourceProperties As CProperties)
        'This function copy the properties from the Source collection.
        'Error handler.
        On Error GoTo ErrorHandler

        'Initialize variables.
        Dim objProperty As CProperty = Nothing

        'Start of processing, see if we have a valid object.
        If objSourceProperties Is Nothing Then GoTo ExitProcedure

        'See if we need to verify if the object is different.
        If mobjDirty IsNot Nothing Then
            ' Comparison runs only when the collection is not already dirty and the flag is
            ' not locked. Once Dirty is True, or while locked, the source is copied without
            ' checking for differences.
            If Not mobjDirty.Dirty And Not mobjDirty.LockDirtyFlag Then
                'Properties are different if number of property objects is different.
                For Each objSourceProperty As CProperty In objSourceProperties
                    If Me.PropertyExists(objSourceProperty.Name) Then
                        'Property exists in both class.
                        objProperty = Me.ItemByPropertyName(objSourceProperty.Name)
                        ' Exit For stops at the first difference. One difference is enough to
                        ' set Dirty, and the rest are not examined.
                        If objSourceProperty.DataType <> objProperty.DataType Then
                            'Different data types.
                            mobjDirty.Dirty = True
                            Exit For
                        End If
                        Dim blnHasChanged As Boolean = False
                        ' Values are converted by declared type before comparing, so 1 and "1"
                        ' as Integer compare equal. Integer compares as a 16-bit Short and
                        ' Long as a 32-bit Integer. A value that does not convert raises an
                        ' error, which the handler logs before resuming at the next statement.
                        Select Case objSourceProperty.DataType
                            Case GalvoTra.genmPropertyDataType.VTYPE_Boolean
                                If CBool(objSourceProperty.Value) <> CBool(objProperty.Value) Then
                                    blnHasChanged = True
                                End If
                            Case GalvoTra.genmPropertyDataType.VTYPE_CHAR
                                If objSourceProperty.Value.ToString <> objProperty.Value.ToString Then
                                    blnHasChanged = True
                                End If
                            Case GalvoTra.genmPropertyDataType.VTYPE_Integer
                                If CShort(objSourceProperty.Value) <> CShort(objProperty.Value) Then
                                    blnHasChanged = True
                                End If
                            Case GalvoTra.genmPropertyDataType.VTYPE_Long
                                If CInt(objSourceProperty.Value) <> CInt(objProperty.Value) Then
                                    blnHasChanged = True
                                End If
                            Case GalvoTra.genmPropertyDataType.VTYPE_Numeric
                                If CDbl(objSourceProperty.Value) <> CDbl(objProperty.Value) Then
                                    blnHasChanged = True
                                End If
                            Case GalvoTra.genmPropertyDataType.VTYPE_Date
                                If CDate(objSourceProperty.Value) <> CDate(objProperty.Value) Then
                                    blnHasChanged = True
                                End If
                            Case GalvoTra.genmPropertyDataType.VTYPE_Single
                                If CSng(objSourceProperty.Value) <> CSng(objProperty.Value) Then
                                    blnHasChanged = True
                                End If
                            Case GalvoTra.genmPropertyDataType.VTYPE_Byte
                                If CByte(objSourceProperty.Value) <> CByte(objProperty.Value) Then
                                    blnHasChanged = True
                                End If
                            Case Else
                                If objSourceProperty.Value.ToString <> objProperty.Value.ToString Then
                                    blnHasChanged = True
                                End If
                        End Select
                        If blnHasChanged Then
                            'Property values different.
                            mobjDirty.Dirty = True
                            Exit For
                        End If
                    Else
                        'Properties count is different.
                        mobjDirty.Dirty = True
                        Exit For
                    End If
                Next
                'Check for removed properties.
                For Each objProperty In Me
                    ' Second pass catches properties present here but absent from the source,
                    ' which the first pass cannot see. It must run before Me.Clear() below,
                    ' which empties this collection.
                    If Not objSourceProperties.PropertyExists(objProperty.Name) Then
                        'Property does not exist in the source class.
                        mobjDirty.Dirty = True
                        Exit For
                    End If
                Next
            End If
        End If

        'Clear the current properties collection.
        Me.Clear()

        'Copy the current field into the current properties.
        For Each objProperty In objSourceProperties
            With objProperty
                ' CreateProperty calls SetValue with False, so rebuilding from the source does
                ' not set Dirty itself. Only the comparison above decides it.
                Me.CreateProperty(.Name, .DataType, .PropertyType, .Value, .DefaultValue, .InstantSave)
            End With
        Next

ExitProcedure:
        'Memory cleaning.
        On Error Resume Next
        objProperty = Nothing
        Exit Sub

ErrorHandler:
        'Error copying the properties.
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), " -> Error " & Err.Number & ": '" & Err.Description & "'", 1, , True)
        End If
        'Resume the execution.
        Resume Next
    End Sub

    ''' <summary>
    ''' Returns True only when a new property was added. If the name already exists, it returns
    ''' False and leaves the existing property's type and value unchanged. The property's Name
    ''' is set to the generated key, not to strPropertyName as given, so later lookups and
    ''' RemoveByPropertyName work on Name.
    ''' </summary>
    Public Function CreateProperty(ByVal strPropertyName As String,
                                   ByVal venmPropertyDataType As GalvoTra.genmPropertyDataType,
                                   Optional ByVal venmPropertyType As GalvoTra.genmPropertyType = 0,
                                   Optional ByVal varValue As Object = Nothing,
                                   Optional ByVal varDefaultValue As Object = Nothing,
                                   Optional ByVal blnInstantSave As Boolean = False) As Boolean
        On Error GoTo ErrorHandler
        Dim objProperty As CProperty = Nothing
        Dim strKey As String = mobjFTWin32.GenerateKey(strPropertyName)
        CreateProperty = False
        objProperty = Me.ItemByPropertyName(strKey)
        If objProperty Is Nothing Then
            objProperty = New CProperty()
            With objProperty
                .Name = strKey
                ' DataType is set before SetDefaultValue, which receives .DataType. Dirty is
                ' set before SetValue.
                .DataType = venmPropertyDataType
                .PropertyType = venmPropertyType
                .Dirty = mobjDirty
                .SetDefaultValue(varDefaultValue, .DataType)
                .InstantSave = blnInstantSave
            End With
            'Add the property to the collection.
            objProperty.SetValue(varValue, objProperty.DataType, False)
            MyBase.Add(objProperty, strKey)
            CreateProperty = True
        End If
ExitProcedure:
        'Memory cleaning.
        On Error Resume Next
        objProperty = Nothing
        Exit Function
ErrorHandler:
        Dim lngNumber As Integer = Err.Number
        Dim strDescription As String = Err.Description
        'Error trapped, see if error logging is active.
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & lngNumber & ": '" & strDescription)
        End If
        GoTo ExitProcedure
    End Function

    ''' <summary>
    ''' Long text values are joined back from overflow entries named Name_2, Name_3 and so on.
    ''' Removal is done in a second pass because removing during the indexed loop would shift
    ''' positions and leave the captured count past the end.
    ''' </summary>
    Public Sub RebuildProperty()
        'This procedure will rebuild the properties to match the length of a database field.
        'Error handler.
        On Error GoTo ErrorHandler

        'Initialize type as new collection of properties to remove.
        Dim objPropertiesToRemove As New CProperties
        Dim objProperty As CProperty = Nothing
        Dim intCount1 As Integer = Nothing
        Dim intCounter1 As Integer = Nothing

        'Start of processing, build each property.
        intCount1 = Count
        For intCounter1 = 1 To intCount1

            ' Overflow entries are also VTYPE_CHAR and are visited here too. They are removed
            ' only afterwards, in the second loop.
            objProperty = DirectCast(MyBase.ItemByIndex(intCounter1), CProperty)
            If objProperty.DataType = GalvoTra.genmPropertyDataType.VTYPE_CHAR Then
                ' The joined text replaces the base value. True is passed in the position this
                ' class's SetValue uses for blnSetDirtyFlag.
                objProperty.SetValue(RebuildPropertyParameter(objProperty.Name, objPropertiesToRemove), True)
            End If
        Next intCounter1

        'Now remove the property parameters.
        Dim intCount2 As Integer = objPropertiesToRemove.Count
        Dim intCounter2 As Integer = Nothing
        ' Removal uses objProperty.Name as the key. This works because CreateProperty stores
        ' the generated key as Name.
        For intCounter2 = 1 To intCount2
            'Retrieve the properties.
            objProperty = DirectCast(objPropertiesToRemove.ItemByIndex(intCounter2), CProperty)
            'Remove the property.
            MyBase.Remove(objProperty.Name)
        Next

ExitProcedure:
        'Memory cleaning.
        On Error Resume Next
        objProperty = Nothing
        objPropertiesToRemove = Nothing
        Exit Sub

ErrorHandler:
        'Error rebuilding a property line.
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), " -> Error " & Err.Number & ": '" & Err.Description & "'", 1, , True)
        End If
        'Resume the execution.
        Resume Next
    End Sub

    ''' <summary>
    ''' Recursive. The first call (index 1) reads the base name. Each deeper call reads
    ''' strPropertyName &amp; "_" &amp; intIndex, so the first overflow is "_2", not "_1". For
    ''' example, "Notes" with 300 characters and "Notes_2" with 100 characters give 400
    ''' characters, and Notes_2 is queued for removal.
    ''' </summary>
    Private Function RebuildPropertyParameter(ByVal strPropertyName As String, ByVal objPropertiesToRemove As CProperties, Optional ByVal intIndex As Integer = 1) As String
        'This function will recusively rebuild a property, by adding append text field into the current property and delete appended fields.
        'Error handler.
        On Error GoTo ErrorHandler

        'Initialize variables.
        RebuildPropertyParameter = Nothing
        Dim strPropertyValue As String = Nothing
        Dim strPropertyNameParameter As String = Nothing

        'Start of processing, see if we have a valid object.
        If objPropertiesToRemove Is Nothing Then Exit Function

        'Verify for the property parameter.
        If intIndex > 1 Then
            'Build the appended field property name to retrieve and delete.
            strPropertyNameParameter = strPropertyName & "_" & intIndex
        Else
            strPropertyNameParameter = strPropertyName
        End If

        'Verify if the property exist.
        If Me.PropertyExists(strPropertyNameParameter) Then
            'Verify the property length.
            strPropertyValue = Me.ItemByPropertyName(strPropertyNameParameter).Value.ToString
            ' Only a segment longer than 254 characters continues the chain. A segment of 254
            ' characters or fewer, or a missing entry, ends it. Only overflow entries (index >
            ' 1) are queued for removal. The base property stays and receives the joined text.
            If Len(strPropertyValue) > 254 Then
                'We need to verify for an appended field.
                RebuildPropertyParameter = strPropertyValue & RebuildPropertyParameter(strPropertyName, objPropertiesToRemove, intIndex + 1)
            Else
                RebuildPropertyParameter = strPropertyValue
            End If
            'Add the appended field property to the list of element to remove.  (Do not remove the current parameter (index=1).)
            If intIndex > 1 Then objPropertiesToRemove.Add(Me.ItemByPropertyName(strPropertyNameParameter))

        End If

        Exit Function

ErrorHandler:

        'Error rebuilding a field.
        Dim lngNumber As Integer = Err.Number
        Dim strDescription As String = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & lngNumber & ": '" & strDescription)
        End If
        'Resume the execution.
        Resume Next

    End Function

    Public Function RemoveByPropertyName(ByVal strPropertyName As String) As Boolean
        'This function remove the property based on its key.
        'Error handler.
        On Error GoTo ErrorHandler

        'Initialize variables.
        RemoveByPropertyName = False
        ' Reaching ErrorHandler leaves the result False. Removing a name that does not exist
        ' also returns False without raising.
        Dim strKey As String = mobjFTWin32.GenerateKey(strPropertyName)

        'Remove the item only if it currently exists.
        If Me.PropertyExists(strKey) Then
            'Remove the item.
            MyBase.Remove(strKey)
            RemoveByPropertyName = True
        End If
        Exit Function
ErrorHandler:
        'Error removing a property.
        Dim lngNumber As Integer = Err.Number
        Dim strDescription As String = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & lngNumber & ": '" & strDescription)
        End If
    End Function

    Public Sub SetValue(ByVal strPropertyName As String,
                        ByVal varPropertyValue As Object,
                        Optional ByVal blnSetDirtyFlag As Boolean = True)
        'Set the value of the property based on its name.
        On Error GoTo ErrorHandler
        Dim objProperty As CProperty = Nothing
        objProperty = Me.ItemByPropertyName(strPropertyName)
        ' An unknown name is ignored with no error and no log entry.
        If objProperty IsNot Nothing Then
            objProperty.SetValue(varPropertyValue, blnSetDirtyFlag)
        End If
ExitProcedure:
        'Memory cleaning.
        On Error Resume Next
        objProperty = Nothing
        Exit Sub
ErrorHandler:
        'Error setting a property value.
        Dim lngNumber As Integer = Err.Number
        Dim strDescription As String = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & lngNumber & ": '" & strDescription)
        End If
        GoTo ExitProcedure
    End Sub

#End Region

#End Region

End Class
