Option Strict On
Option Explicit On

Imports GalvoTra
Imports FTCollection

''' <summary>
''' ComClass exposes the public members and the events to COM clients.
''' </summary>
<ComClass()>
Public Class CLookupLists
    Inherits CGeneric_Collection

    Public Event LookupListAdded(strLookupListName As String, strDescription As String, intEntries As Integer, [venmListType] As genmListType)
    Public Event LookupListChanged(strOrigLookupListName As String, strNewLookupListName As String, strDescription As String)
    Public Event LookupListDeleted(strLookupListName As String)
    Public Event LookupListsFinishedLoading()
    Public Event HighlightLookupListEvent(strLookupListName As String, blnHighlightEntry As Boolean, intEntryToHighlight As Integer)

    Private mobjDirty As CDirty

#Region "General Collection Functions"
    Public Overloads Overrides ReadOnly Property Count() As Integer
        Get
            ' used when retrieving the number of elements in the collection
            ' syntax: Debug.Print x.Count
            Return MyBase.Count
        End Get
    End Property

    Public Property Dirty() As CDirty
        Set(ByVal Value As CDirty)
            ' sets the value for this property
            ' Syntax: x.Dirty = Var
            mobjDirty = Value
        End Set
        Get
            ' returns the value for this property
            ' syntax debug.print x.Dirty
            Return mobjDirty
        End Get
    End Property

    ''' <summary>
    ''' A position that doesn't exist gives Nothing, not an exception.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal intPositionIndex As Integer) As CLookupList
        ' used when referencing an element in the collection
        ' var = x(1)

        Get
            If MyBase.ItemExists(intPositionIndex) Then
                Item = CType(MyBase.ItemByIndex(intPositionIndex), CLookupList)
            Else
                Item = Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when no list has the GUID. An error during the scan jumps past the loop with
    ''' whatever was found so far.
    ''' </summary>
    Public ReadOnly Property ItemByGUID(ByVal strGUID As String) As CLookupList
        Get
            ' returns the list with the given GUID
            Dim objItem As CLookupList

            On Error GoTo ItemByGUID_Err

            For Each objItem In Me
                If objItem.GUID = strGUID Then
                    ItemByGUID = objItem
                    Exit For
                End If
            Next

            On Error Resume Next
ItemByGUID_Err:
        End Get
    End Property

    Public ReadOnly Property ItemByPosition(ByVal intPositionIndex As Integer) As CLookupList
        Get
            ItemByPosition = Item(intPositionIndex)
        End Get
    End Property


#End Region

    Public ReadOnly Property LookupList(ByVal intPositionIndex As Integer) As CLookupList
        Get
            If MyBase.ItemExists(intPositionIndex) Then
                LookupList = CType(MyBase.ItemByIndex(intPositionIndex), CLookupList)
            Else
                LookupList = Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property LookupList(ByVal strKey As String) As CLookupList
        Get
            If MyBase.ItemExists(strKey) Then
                LookupList = CType(MyBase.ItemByKey(strKey), CLookupList)
            Else
                LookupList = Nothing
            End If
        End Get

    End Property

    Public ReadOnly Property LookupListExists(ByVal strLookupListName As String) As Boolean
        Get
            LookupListExists = MyBase.ItemExists(strLookupListName)
        End Get
    End Property

    Public Function AddLookupListByName(ByVal strLookupListName As String, ByVal strDescription As String, ByVal [venmListType] As genmListType) As Boolean
        ' adds a lookup list to the collection, given just the name and description
        Dim ptrLookupList As CLookupList = Nothing
        On Error GoTo AddLookupList_by_name_Exit

        AddLookupListByName = False

        ' only need to add it if it doesn't exist
        If LookupListExists(strLookupListName) Then GoTo AddLookupList_by_name_Exit

        ' create a new object
        ptrLookupList = New CLookupList
        With ptrLookupList
            .Name = strLookupListName
            .Description = strDescription
            .ListType = [venmListType]
        End With

        AddLookupListByName = AddLookupListByObject(ptrLookupList)


AddLookupList_by_name_Exit:
        On Error Resume Next
        ptrLookupList = Nothing

    End Function

    Public Function AddLookupListByObject(ByVal objLookupList As CLookupList) As Boolean
        ' adds a lookup list to the collection, given the whole object
        On Error GoTo AddLookupList_by_object_Err

        AddLookupListByObject = False

        ' only need to add it if it doesn't exist
        With objLookupList
            If LookupListExists(.Name) Then GoTo AddLookupList_by_object_Exit

            ' A type of -1 is stored as Custom, so the added event and later readers never see -1.
            If objLookupList.ListType = CType(-1, genmListType) Then
                objLookupList.ListType = genmListType.Custom
            End If
            ' The name is the collection key, so LookupListExists and LookupList(String) find
            ' lists by name, and a second list with the same name is refused above with a return
            ' of False.
            MyBase.Add(objLookupList, objLookupList.Name)

            RaiseEvent LookupListAdded(.Name, .Description, .RowCount, .ListType)
        End With

        AddLookupListByObject = True

        ' Dirty must be assigned before any add, delete or update, because each of them marks it
        ' changed.
        mobjDirty.Dirty = True

AddLookupList_by_object_Exit:
        On Error Resume Next
        Exit Function

AddLookupList_by_object_Err:
        Resume Next

    End Function

    ''' <summary>
    ''' Any exception from the base clear is swallowed, and unlike DeleteAllLookupLists no events
    ''' are raised and Dirty is not set.
    ''' </summary>
    Public Overrides Sub Clear()
        Try

            MyBase.Clear()

        Catch ex As Exception
            ' do nothing
        End Try
    End Sub

    ''' <summary>
    ''' Passing False clears without notifying listeners, but Dirty is still set.
    ''' </summary>
    Public Sub DeleteAllLookupLists(ByVal blnRaiseEvents As Boolean)
        ' deletes all the lookup lists in the collection in an efficient manner

        Dim objLookupList As CLookupList

        On Error GoTo DeleteAllLookupLists_Err

        While MyBase.Count > 0
            objLookupList = Me.LookupList(1)
            If blnRaiseEvents Then
                ' The event fires before the removal, so handlers can still look the list up by
                ' name.
                RaiseEvent LookupListDeleted(objLookupList.Name)
            End If
            MyBase.RemoveAt(1)
        End While

        mobjDirty.Dirty = True

DeleteAllLookupLists_Exit:
        On Error Resume Next
        ' Free object variables
        objLookupList = Nothing
        Exit Sub

DeleteAllLookupLists_Err:
        ' Carry on, it'll get overwritten
        Resume Next
    End Sub

    Public Sub DeleteLookupList(ByVal strLookupListName As String)
        ' deletes a lookup list from the collection

        On Error GoTo DeleteLookupList_Err

        ' If the removal fails, the error handler skips the event and the Dirty flag, so listeners
        ' hear only of lists that were really removed.
        Call MyBase.Remove(strLookupListName)

        RaiseEvent LookupListDeleted(strLookupListName)

        mobjDirty.Dirty = True
DeleteLookupList_Exit:
        On Error Resume Next

DeleteLookupList_Err:
    End Sub

    Public Sub HighlightLookupList(strLookupListName As String, blnHighlightEntry As Boolean, intEntryToHighlight As Integer)
        ' allows the user to ask for a particular list to highlight itself
        On Error GoTo HighlightLookupList_Err

        ' raise the event
        RaiseEvent HighlightLookupListEvent(strLookupListName, blnHighlightEntry, intEntryToHighlight)

HighlightLookupList_Exit:
        Exit Sub

HighlightLookupList_Err:
        Resume Next
    End Sub

    Public Function GetListTypeNameFromListType([venmListType] As genmListType) As String
        On Error GoTo GetListTypeNameFromListType_Err
        ' Any value not listed, Custom included, is named "Custom".
        Select Case venmListType
            Case genmListType.FFList
                GetListTypeNameFromListType = "Files & Folders"
            Case genmListType.CSVFileList
                GetListTypeNameFromListType = "CSV File"
            Case genmListType.FixedWidthFileList
                GetListTypeNameFromListType = "Fixed-width File"
            Case genmListType.TextFileList
                GetListTypeNameFromListType = "Text File"
            Case Else
                ' custom list
                GetListTypeNameFromListType = "Custom"
        End Select
GetListTypeNameFromListType_Exit:
        Exit Function

GetListTypeNameFromListType_Err:
        Resume Next
    End Function

    ''' <summary>
    ''' Returns False if the base check throws, as well as when the key is absent.
    ''' </summary>
    Public Function ItemExistsByKey(strKey As String) As Boolean
        Dim blnRetVal As Boolean = False
        Try
            blnRetVal = MyBase.ItemExists(strKey)
            Return blnRetVal
        Catch ex As Exception
            ' do nada
            Return blnRetVal
        End Try

    End Function

    ''' <summary>
    ''' Returns False if the base check throws, as well as when the position is absent.
    ''' </summary>
    Public Function ItemExistsByPosIndex(intPositionIndex As Integer) As Boolean
        Dim blnRetVal As Boolean = False
        Try
            blnRetVal = MyBase.ItemExists(intPositionIndex)
            Return blnRetVal
        Catch ex As Exception
            ' do nada
            Return blnRetVal
        End Try

    End Function

    Public Function RetrieveLookupListValue(ByVal strLookupListName As String, ByVal varReturnValue As Object) As Boolean
        ' returns True if the Lookup List with the given name has definitions
        ' set the given object to the string, or object if needs be

        Dim objLookupList As CLookupList

        On Error GoTo RetrieveLookupListValue_Exit

        ' True only when a list with this name exists.
        RetrieveLookupListValue = False
        ' check that the definition name exists
        If LookupListExists(strLookupListName) = False Then
            RetrieveLookupListValue = False
            GoTo RetrieveLookupListValue_Exit
        End If

        objLookupList = LookupList(strLookupListName)

        ' set the values
        varReturnValue = vbNullString
        RetrieveLookupListValue = True

RetrieveLookupListValue_Exit:
        On Error Resume Next

    End Function

    Public Sub TriggerLoadComplete()
        ' fires the 'finished loading' event
        On Error GoTo TriggerLoadComplete_Err
        ' As with highlighting, a handler's error is absorbed here and not passed back to the
        ' caller.
        RaiseEvent LookupListsFinishedLoading()
TriggerLoadComplete_Exit:
        Exit Sub

TriggerLoadComplete_Err:
        Resume Next
    End Sub


    Public Sub UpdateLookupList(strOrigLookupListName As String, strNewLookupListName As String, strDescription As String)
        ' updates the name and description and type
        Dim objListToUpdate As CLookupList = Nothing
        Dim objList As CLookupList

        On Error GoTo UpdateLookupList_Err

        objListToUpdate = LookupList(strOrigLookupListName)
        ' if no changes then just get out of here

        With objListToUpdate
            ' Returning here raises no LookupListChanged event and leaves Dirty untouched.
            If .Name = strNewLookupListName And .Description = strDescription Then
                Exit Sub
            End If
        End With


        ' have to take special care if the name is being modified, or no events get fired
        Dim venmListType As genmListType
        ' With the name unchanged, the list is edited in place and keeps its key, its entries and
        ' its type.
        If strNewLookupListName = strOrigLookupListName Then
            objList = objListToUpdate
            objList.Name = strNewLookupListName
            objList.Description = strDescription
        Else
            ' using the delete and re-add method to update the type
            venmListType = LookupList(strOrigLookupListName).ListType
            ' Renaming deletes the list under the old key and adds the same CLookupList back
            ' under the new name with the new description, because the collection key is the name
            ' and only the delete and add raise events.
            If LookupListExists(strNewLookupListName) AndAlso LookupList(strNewLookupListName) IsNot objListToUpdate Then GoTo UpdateLookupList_Exit
            DeleteLookupList(strOrigLookupListName)
            objListToUpdate.Name = strNewLookupListName
            objListToUpdate.Description = strDescription
            AddLookupListByObject(objListToUpdate)
        End If

        ' After a rename, handlers have already seen LookupListDeleted and LookupListAdded; this
        ' one event also reports the old and new names together.
        RaiseEvent LookupListChanged(strOrigLookupListName, strNewLookupListName, strDescription)

        mobjDirty.Dirty = True

UpdateLookupList_Exit:
        On Error Resume Next
        objListToUpdate = Nothing
        Exit Sub

UpdateLookupList_Err:
        Resume Next
    End Sub

End Class
