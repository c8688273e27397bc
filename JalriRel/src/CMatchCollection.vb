' Holds a 1-based list of CMatchObject entries. Entries placed by InsertMatchObject are ranked by
' TotalMatchedCharCount descending, then TotalUnmatchedCharCount ascending, so entries with the
' same pair of counts sit together as "match groups" with the best group first.
' ExtractFirstMatchGroup and TrimToFirstMatchGroup depend on that ranking: they read the counts at
' position 1 and walk forward only while the counts stay equal. GetNextMatchGroup steps from one
' count pair to the next-ranked pair, so callers can visit groups from best to worst. Removals go
' through RemoveByIndex, which disposes the entry by default, and methods with handlers log to the
' shared CDiag and carry on instead of raising.
Option Explicit On
Option Strict On

Imports FTCollection

Imports EvlaRo
Imports FTWin32
Imports FTWin32.CTarget_Helper
Imports GalvoTra

''' <summary>
''' ComClass exposes the public members to COM callers; the entries themselves live in
''' CGeneric_Collection, and this class adds only a diagnostics sink, a target helper and a disposal
''' flag.
''' </summary>
<ComClass()>
Public Class CMatchCollection
    Inherits CGeneric_Collection
    Implements System.IDisposable

#Region "Standard Component Code"

    ''' <summary>
    ''' Shared trace sink, also handed to entries created by AddMatchObjectByExtCollectionIndex and
    ''' InsertMatchObject and pushed into the target helper by the Diagnostics setter; set to
    ''' Nothing at the end of Dispose.
    ''' </summary>
    Private mobjDiagnostics As CDiag
    ''' <summary>
    ''' Created in the constructor, updated only through the Diagnostics setter here, and released
    ''' in Dispose.
    ''' </summary>
    Private mobjTargetHelper As CTarget_Helper
    ''' <summary>
    ''' Guards Dispose(Boolean) so the teardown body runs once; it is set in Cleanup, which is
    ''' reached even after an error in the body.
    ''' </summary>
    Private mblnDisposedValue As Boolean

#End Region

    ''' <summary>
    ''' Passes the base count through; ClearCollection uses it as the highest valid 1-based position
    ''' when removing from the end.
    ''' </summary>
    Public Overrides ReadOnly Property Count As Integer
        Get
            Count = MyBase.Count
        End Get
    End Property

    Public Property Diagnostics() As CDiag
        Get
            Diagnostics = Me.mobjDiagnostics
        End Get
        Set(ByVal value As CDiag)
            Me.mobjDiagnostics = value
            ' Forwarding keeps the helper and this collection writing to the same trace sink.
            Me.mobjTargetHelper.Diagnostics = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing for a position that does not exist rather than raising, so callers must test
    ''' the result; behaves exactly like MatchObject(Integer).
    ''' </summary>
    Default Public Overloads ReadOnly Property Item(ByVal intPositionIndex As Integer) As CMatchObject
        Get
            If MyBase.ItemExists(intPositionIndex) Then
                Item = CType(MyBase.ItemByIndex(intPositionIndex), CMatchObject)
            Else
                Item = Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same Nothing-on-miss contract for string keys; lookups by ExtCollectionIndex go through
    ''' ItemByExtCollectionIndex instead.
    ''' </summary>
    Public Overloads ReadOnly Property ItemByStrKey(ByVal strKey As String) As CMatchObject
        Get
            If MyBase.ItemExists(strKey) Then
                ItemByStrKey = CType(MyBase.ItemByKey(strKey), CMatchObject)
            Else
                ItemByStrKey = Nothing
            End If
        End Get
    End Property

    Public Overloads ReadOnly Property ItemExistsByKey(ByVal strKey As String) As Boolean
        Get
            'Let the superclass do the work.
            ItemExistsByKey = MyBase.ItemExists(strKey)
        End Get
    End Property

    Public Overloads ReadOnly Property ItemExistsByPosIndex(ByVal intPositionIndex As Integer) As Boolean
        Get
            'Let the superclass do the work.
            ItemExistsByPosIndex = MyBase.ItemExists(intPositionIndex)
        End Get
    End Property

    ''' <summary>
    ''' RemoveByIndex and the group methods use this to fetch entries; the Nothing result for a bad
    ''' position is what lets RemoveByIndex refuse an invalid index without touching the base list.
    ''' </summary>
    Public ReadOnly Property MatchObject(ByVal intPositionIndex As Integer) As CMatchObject
        Get
            If MyBase.ItemExists(intPositionIndex) Then
                MatchObject = CType(MyBase.ItemByIndex(intPositionIndex), CMatchObject)
            Else
                MatchObject = Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property MatchObject(ByVal strKey As String) As CMatchObject
        Get
            If MyBase.ItemExists(strKey) Then
                MatchObject = CType(MyBase.ItemByKey(strKey), CMatchObject)
            Else
                MatchObject = Nothing
            End If
        End Get
    End Property

    Public Sub New()
        ' Any exception while creating the helper is swallowed, so construction always completes
        ' and mobjTargetHelper can be Nothing afterwards.
        Try
            mobjTargetHelper = New CTarget_Helper()
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Disposes every child entry through ClearCollection, then drops the helper and the
    ''' diagnostics sink; tracing here uses mobjDiagnostics, so the exit trace must be written
    ''' before that field is cleared.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal blnDisposing As Boolean)

        On Error GoTo ErrorHandler

        If Not Me.mblnDisposedValue Then

            If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceEnter(Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.Black)
                If blnDisposing = True Then
                    Me.mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                                                    "blnDisposing = True -> Explicitly called programmatically",
                                                    0, 0, False, genmTraceLineColor.Black, True, False)
                Else
                    'Called by Garbage Collection via the Finalize() method.
                    Me.mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                                                    "blnDisposing = False -> Called by Garbage Collection via Finalize() method",
                                                    0, 0, False, genmTraceLineColor.Black, True, False)
                End If
            End If

            'Dispose managed resources (execution can be deterministic or nondeterministic).
            Me.ClearCollection(blnDisposeChildObjects:=True)
            mobjTargetHelper = Nothing

            If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.Black)
            End If

            ' Cleared last so the exit trace above can still be written; any later call on this
            ' instance runs without tracing.
            Me.mobjDiagnostics = Nothing

        End If

Cleanup:

        ' Reached by falling through from the body, including after a logged error, so the
        ' instance counts as disposed even when part of the teardown failed, and a second call
        ' skips the body.
        Me.mblnDisposedValue = True

        On Error Resume Next
        Exit Sub

ErrorHandler:
        Dim lngError As Integer
        Dim strError As String
        lngError = Err.Number
        strError = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngError, strError, 0, genmTraceLineColor.Red)
        End If

        ' Resume Next continues with the statement after the one that failed, so teardown keeps
        ' going after a logged error instead of stopping.
        Resume Next

    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        'Explicit call to Dispose isn't considered to be Garbage Collection. So we can do more because
        'we still have a solid object reference. That's why we pass True (indicating Dispose was called
        'explicitly) and if there are Event handlers, we can also invoke them if we want.
        Me.Dispose(True)
        'Take this instance object off of the finalize queue so it doesn't get the
        'chance to run and cause the Finalize code to get executed twice.
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' With the default blnCreateNewCopy, a new CMatchObject is filled by Copy and appended, so the
    ''' caller keeps sole use of its own instance. With False the same instance is appended and
    ''' becomes shared, which ExtractFirstMatchGroup uses to move entries without copying. Either
    ''' way the entry goes to the end, without regard to the ranking kept by InsertMatchObject.
    ''' </summary>
    Public Sub AddMatchObject(ByRef objMatchObject As CMatchObject, Optional ByVal blnCreateNewCopy As Boolean = True)

        On Error GoTo ErrorHandler

        Dim objMatchObjectToAdd As CMatchObject

        If blnCreateNewCopy = True Then
            objMatchObjectToAdd = New CMatchObject()
            ' The copy does not receive this collection's Diagnostics here, unlike entries built
            ' by AddMatchObjectByExtCollectionIndex and InsertMatchObject.
            objMatchObjectToAdd.Copy(objMatchObject)
            MyBase.Add(objMatchObjectToAdd)
        Else
            MyBase.Add(objMatchObject)
        End If

Cleanup:

        On Error Resume Next
        objMatchObjectToAdd = Nothing

        Exit Sub

ErrorHandler:
        Dim lngError As Integer
        Dim strError As String
        lngError = Err.Number
        strError = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngError, strError, 0, genmTraceLineColor.Red)
        End If

        Resume Next

    End Sub

    ''' <summary>
    ''' Appends a blank entry that carries only the ExtCollectionIndex and the shared diagnostics.
    ''' Unlike InsertMatchObject, it does not look for an existing entry with that index and does
    ''' not place the entry by its counts.
    ''' </summary>
    Public Sub AddMatchObjectByExtCollectionIndex(ByVal intExtCollectionIndex As Integer)

        On Error GoTo ErrorHandler

        Dim objMatchObject As CMatchObject

        objMatchObject = New CMatchObject()
        With objMatchObject
            .Diagnostics = Me.mobjDiagnostics
            .ExtCollectionIndex = intExtCollectionIndex
        End With

        MyBase.Add(objMatchObject)

Cleanup:

        On Error Resume Next
        objMatchObject = Nothing

        Exit Sub

ErrorHandler:
        Dim lngError As Integer
        Dim strError As String
        lngError = Err.Number
        strError = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngError, strError, 0, genmTraceLineColor.Red)
        End If

        Resume Next

    End Sub

    Public Sub ClearCollection(ByVal blnDisposeChildObjects As Boolean)

        'VBLANGUAGE
        On Error GoTo ErrorHandler

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceEnter(Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.Black)
        End If

        ' With the flag set, entries are removed one at a time from the last position down, each
        ' through RemoveByIndex so each is disposed; removing from the end keeps the lower
        ' positions unchanged while the loop runs.
        If blnDisposeChildObjects Then

            Do While Me.Count > 0
                'VBLANGUAGE
                Call Me.RemoveByIndex(Me.Count)
            Loop

        End If

        ' Empties whatever is left; without the flag this drops the entries from the list without
        ' disposing them.
        MyBase.Clear()

Cleanup:

        On Error Resume Next
        If Me.mobjDiagnostics Is Nothing Then Exit Sub

        If Me.mobjDiagnostics.IsTraceOn Then
            'VBLanguage
            Me.mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.Black)
        End If

        Exit Sub

ErrorHandler:
        Dim lngError As Integer
        Dim strError As String
        lngError = Err.Number
        strError = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngError, strError, 0, genmTraceLineColor.Red)
        End If

        Resume Next

    End Sub

    ''' <summary>
    ''' Deep copy: every source entry is cloned into a new CMatchObject, so the two collections
    ''' never share instances and disposing one leaves the other intact. Entries are appended in
    ''' source order, so without clearing first they follow the existing entries and the combined
    ''' list may no longer be ranked. A Nothing source only writes a trace line and leaves this
    ''' collection unchanged.
    ''' </summary>
    Public Sub Copy(ByRef objSourceObjects As CMatchCollection, ByVal blnClearDestinationBefCopy As Boolean)

        'VBLANGUAGE
        On Error GoTo ErrorHandler

        Dim objMatchObjectToCopy As CMatchObject
        Dim objMatchObject As CMatchObject

        If objSourceObjects Is Nothing Then
            If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                    "Incoming objSourceObjects (CMatchCollection) is NOTHING -> Exit Funct",
                    0, 0, False, genmTraceLineColor.Black, True, False)
            End If
        Else

            ' Clearing disposes the current entries before the copies are added.
            If blnClearDestinationBefCopy Then Call Me.ClearCollection(blnDisposeChildObjects:=True)
            For Each objMatchObjectToCopy In objSourceObjects
                objMatchObject = New CMatchObject()
                objMatchObject.Copy(objMatchObjectToCopy)
                MyBase.Add(objMatchObject)
            Next
        End If

Cleanup:

        On Error Resume Next
        objMatchObject = Nothing

        Exit Sub

ErrorHandler:
        Dim lngError As Integer
        Dim strError As String
        lngError = Err.Number
        strError = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngError, strError, 0, genmTraceLineColor.Red)
        End If

        Resume Next

    End Sub

    ''' <summary>
    ''' Returns boolean value indicating success/failure. Returns parameter object containing Match Objects of First Match Group.
    ''' </summary>
    ''' <param name="objFirstMatchGroup"></param>
    ''' <returns></returns>
    Public Function ExtractFirstMatchGroup(ByRef objFirstMatchGroup As CMatchCollection) As Boolean

        Dim objMatchObject1 As CMatchObject = Nothing

        'VBLANGUAGE
        On Error GoTo ErrorHandler

        Dim objMatchObject As CMatchObject

        ExtractFirstMatchGroup = False

        Dim lngTotMatchedCharCount_FirstMatchGroup As Integer = 0
        Dim lngTotUnmatchedCharCount_FirstMatchGroup As Integer = 0

        ' Returns False without touching anything when this collection is empty or no target
        ' collection was passed.
        If Me.Count = 0 Or objFirstMatchGroup Is Nothing Then GoTo Cleanup

        ' The target is emptied and its entries are disposed, so anything it held is lost. Marks
        ' on this collection are then reset so that only the group found below ends up marked.
        objFirstMatchGroup.ClearCollection(blnDisposeChildObjects:=True)
        Call Me.UnmarkMatchObjectsForDeletion()

        ' The first entry defines the group; under InsertMatchObject's ranking it carries the best
        ' count pair, and all entries with that pair follow it.
        objMatchObject1 = Me.MatchObject(1)
        If objMatchObject1 Is Nothing Then GoTo Cleanup

        lngTotMatchedCharCount_FirstMatchGroup = objMatchObject1.TotalMatchedCharCount
        lngTotUnmatchedCharCount_FirstMatchGroup = objMatchObject1.TotalUnmatchedCharCount

        'COPY first Match Group objects to return object and mark the objects
        'in the current object for deletion for the first match group.
        For Each objMatchObject In Me
            ' The walk stops at the first entry whose counts differ, so entries with the same pair
            ' further down, which plain appends can produce, are not taken. Example: counts
            ' [(10,1),(10,1),(10,3)] move the first two and leave (10,3) as the new position 1.
            If objMatchObject.TotalMatchedCharCount = lngTotMatchedCharCount_FirstMatchGroup _
            And objMatchObject.TotalUnmatchedCharCount = lngTotUnmatchedCharCount_FirstMatchGroup Then
                'Add the object in the Current collection to the First Match Group Collection.
                objFirstMatchGroup.AddMatchObject(objMatchObject, blnCreateNewCopy:=False)
                'Mark the object in the current collection for deletion.
                objMatchObject.MarkedForDeletion = True
            Else
                Exit For
            End If
        Next objMatchObject

        'REMOVE the deleted Match Group objects in the Current Collection from the Current Collection.
        For Each objMatchObject In objFirstMatchGroup
            ' Removal runs as a second pass over the target so this collection is not changed
            ' while it is being enumerated. blnDispose False keeps the moved instances alive
            ' because the target now holds those same objects.
            Call Me.RemoveMatchObject(objMatchObject, blnDispose:=False)
        Next objMatchObject

        ' True only when at least one entry moved; the moved entries keep MarkedForDeletion =
        ' True.
        If objFirstMatchGroup.Count > 0 Then
            ExtractFirstMatchGroup = True
        End If

Cleanup:

        On Error Resume Next
        If objMatchObject1 IsNot Nothing Then
            objMatchObject1 = Nothing
        End If

        Exit Function

ErrorHandler:

        Dim lngError As Integer
        Dim strError As String
        lngError = Err.Number
        strError = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngError, strError, 0, genmTraceLineColor.Red)
        End If

        Resume Next

    End Function

    ''' <summary>
    ''' Takes the count pair of the current group and finds the next-ranked pair through
    ''' GetNextMatchGroupsCharCount. It writes that pair to the two ByRef outputs and returns a new
    ''' collection holding copies of every entry with that pair. When no next group exists it
    ''' returns Nothing and both outputs are 0; feeding the outputs back in as the current pair
    ''' walks the groups from best to worst.
    ''' </summary>
    Public Function GetNextMatchGroup(ByVal intCurMatchGroupTotMatchedCharCount As Integer, ByVal intCurMatchGroupTotUnmatchedCharCount As Integer,
                                      ByRef intNextMatchGroupTotMatchedCharCount As Integer, ByRef intNextMatchGroupTotUnmatchedCharCount As Integer) As CMatchCollection

        'VBLANGUAGE
        On Error GoTo ErrorHandler

        ' Stays Nothing when no next pair exists or when the lookup is interrupted by a logged
        ' error.
        GetNextMatchGroup = Nothing

        If Me.GetNextMatchGroupsCharCount(intCurMatchGroupTotMatchedCharCount, intCurMatchGroupTotUnmatchedCharCount, intNextMatchGroupTotMatchedCharCount, intNextMatchGroupTotUnmatchedCharCount) Then
            GetNextMatchGroup = Me.GetMatchObjects(intNextMatchGroupTotMatchedCharCount, intNextMatchGroupTotUnmatchedCharCount)
        End If

Cleanup:

        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngError As Integer
        Dim strError As String
        lngError = Err.Number
        strError = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngError, strError, 0, genmTraceLineColor.Red)
        End If

        Resume Next

    End Function

    ''' <summary>
    ''' Insert the new object at the |correct position| in the list based on TotCharMatchCount
    ''' and TotCharUnmatchCount. It is possible for the incoming objMatchObjectToCopy to be Nothing.
    ''' In this case an instance is assigned to objMatchObjectToInsert via New(), and the ExtCollectionIndex
    ''' is set to the param value.
    ''' </summary>
    ''' <param name="objMatchObjectToCopy"></param>
    ''' <param name="intExtCollectionIndex"></param>
    ''' <returns></returns>
    Public Function InsertMatchObject(ByRef objMatchObjectToCopy As CMatchObject, ByVal intExtCollectionIndex As Integer) As Boolean

        'VBLANGUAGE
        On Error GoTo ErrorHandler

        Dim objMatchObject1 As CMatchObject
        Dim objMatchObjectToInsert As CMatchObject
        Dim blnInserted As Boolean
        Dim intPositionIndex_CurObject As Integer
        Dim intCurPosIndex As Integer
        Dim lngError As Integer
        Dim strError As String
        Dim intPositionIndexOfObjToRemove As Integer

        InsertMatchObject = False

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            If objMatchObjectToCopy IsNot Nothing Then
                Me.mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                    "Incoming Params: intExtCollectionIndex=" & intExtCollectionIndex & "; " &
                    "objMatchObjectToCopy.TotMatchCount=" & objMatchObjectToCopy.TotalMatchedCharCount & "; " &
                    "objMatchObjectToCopy.UnmatchedCount=" & objMatchObjectToCopy.TotalUnmatchedCharCount,
                    4, 0, False, genmTraceLineColor.Black, True, False)
            Else
                Me.mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                    "Incoming Params: objMatchObject Is Nothing -> " &
                    "intExtCollectionIndex=" & intExtCollectionIndex,
                    4, 0, False, genmTraceLineColor.Black, True, False)
            End If
        End If

        ' ExtCollectionIndex values must be 1 or more; 0 or a negative value aborts with False and
        ' nothing inserted.
        If intExtCollectionIndex <= 0 Then
            If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                    "Invalid Param -> " &
                    "intExtCollectionIndex=" & intExtCollectionIndex & " -> " &
                    "Abort Function",
                    4, 0, False, genmTraceLineColor.Black, True, False)
            End If
            GoTo Cleanup
        End If

        ' An existing entry for the same ExtCollectionIndex is found with its 1-based position and
        ' removed, and disposed, before the new one goes in. Each index therefore appears at most
        ' once, and re-inserting with new counts moves the entry to its new rank.
        objMatchObject1 = Me.ItemByExtCollectionIndex(intExtCollectionIndex, intPositionIndexOfObjToRemove)
        If objMatchObject1 IsNot Nothing Then

            If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                                                "A CMatchObject representing the OBJECT (intExtCollectionIndex = " & intExtCollectionIndex & ") " &
                                                "ALREADY EXISTS in the Collection -> " &
                                                "Call RemoveAt(" & intPositionIndexOfObjToRemove.ToString & ")",
                                                4, 0, False, genmTraceLineColor.Black, True, False)
            End If

            Call Me.RemoveByIndex(intPositionIndexOfObjToRemove)

        End If

        ' A fresh instance is always inserted; with a Nothing source it keeps CMatchObject's
        ' default counts. ExtCollectionIndex is assigned after Copy, so the parameter's value is
        ' the one kept.
        objMatchObjectToInsert = New CMatchObject()
        objMatchObjectToInsert.Diagnostics = Me.mobjDiagnostics
        If objMatchObjectToCopy IsNot Nothing Then
            objMatchObjectToInsert.Copy(objMatchObjectToCopy)
        End If
        objMatchObjectToInsert.ExtCollectionIndex = intExtCollectionIndex

        'TotalMatchedCharCount - desc (most to least chars matched)
        'TotalUnmatchedCharCount - asc (least to most chars unmatched)
        blnInserted = False
        ' Positions are counted from 1 to match what AddBefore and RemoveByIndex expect.
        intPositionIndex_CurObject = 0

        For Each objMatchObject1 In Me

            intPositionIndex_CurObject += 1

            ' The new entry goes before the first entry that has fewer matched chars, or the same
            ' matched chars and more unmatched chars, and equal pairs are passed over, so it lands
            ' after existing entries with the same counts. Example: with [(10,1),(10,3),(8,0)],
            ' inserting (10,3) passes positions 1 and 2 and is added before position 3, giving
            ' [(10,1),(10,3),(10,3),(8,0)].
            If objMatchObject1.TotalMatchedCharCount < objMatchObjectToInsert.TotalMatchedCharCount Then

                If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                                                    "intCurPosIndex(" & intPositionIndex_CurObject & ") -> " & "objMatchObject1.TotalMatchedCharCount(" & objMatchObject1.TotalMatchedCharCount & ") < " &
                                                    "objMatchObjectToInsert.TotalMatchedCharCount(" & objMatchObjectToInsert.TotalMatchedCharCount & ") -> " &
                                                    "Call MyBase.AddBefore(objMatchObjectToInsert, " & intPositionIndex_CurObject & ")",
                                                    4, 0, False, genmTraceLineColor.Black, True, False)
                End If

                Call MyBase.AddBefore(objMatchObjectToInsert, intPositionIndex_CurObject)
                InsertMatchObject = True
                blnInserted = True
                ' Leaving the loop right after AddBefore ends the enumeration of a collection that
                ' has just changed.
                Exit For

            ElseIf objMatchObject1.TotalMatchedCharCount = objMatchObjectToInsert.TotalMatchedCharCount Then

                If objMatchObject1.TotalUnmatchedCharCount > objMatchObjectToInsert.TotalUnmatchedCharCount Then

                    If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
                        Me.mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                                                        "intCurPosIndex(" & intPositionIndex_CurObject & ") -> " & "objMatchObject1.TotalMatchedCharCount(" & objMatchObject1.TotalMatchedCharCount & ") = " &
                                                        "objMatchObjectToInsert.TotalMatchedCharCount(" & objMatchObjectToInsert.TotalMatchedCharCount & ") -> " &
                                                        "objMatchObject1.TotalUnmatchedCharCount(" & objMatchObject1.TotalUnmatchedCharCount & ") > " &
                                                        "objMatchObjectToInsert.TotalUnmatchedCharCount(" & objMatchObjectToInsert.TotalUnmatchedCharCount & ") -> " &
                                                        "Call MyBase.AddBefore(objMatchObjectToInsert, " & intPositionIndex_CurObject & ")",
                                                        4, 0, False, genmTraceLineColor.Black, True, False)
                    End If

                    Call MyBase.AddBefore(objMatchObjectToInsert, intPositionIndex_CurObject)
                    InsertMatchObject = True
                    blnInserted = True
                    Exit For

                Else

                    intCurPosIndex = objMatchObject1.TotalUnmatchedCharCount
                    intCurPosIndex = objMatchObjectToInsert.TotalUnmatchedCharCount

                End If
            End If

        Next objMatchObject1

        ' No existing entry ranks below the new one, which includes an empty collection, so it is
        ' appended at the end.
        If blnInserted = False Then '-- append object to end of list

            MyBase.Add(objMatchObjectToInsert)

            InsertMatchObject = True

        End If

Cleanup:

        On Error Resume Next
        objMatchObject1 = Nothing
        objMatchObjectToInsert = Nothing
        Exit Function

ErrorHandler:

        lngError = Err.Number
        strError = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngError, strError, 0, genmTraceLineColor.Red)
        End If

        Resume Next

    End Function

    ''' <summary>
    ''' Linear search that returns the first entry with the given ExtCollectionIndex, or Nothing.
    ''' The optional ByRef position is written only on a hit, so callers should initialise it;
    ''' InsertMatchObject passes the 1-based position found here straight to RemoveByIndex.
    ''' </summary>
    Public Function ItemByExtCollectionIndex(ByVal intExtCollectionIndex As Integer,
                                             Optional ByRef intPositionIndex As Integer = 0) As CMatchObject

        'VBLANGUAGE
        On Error GoTo ErrorHandler

        ItemByExtCollectionIndex = Nothing
        Dim intCurPositionIndex As Integer = 0

        For Each objMatchObject1 As CMatchObject In Me
            intCurPositionIndex += 1
            If objMatchObject1.ExtCollectionIndex = intExtCollectionIndex Then
                ItemByExtCollectionIndex = objMatchObject1
                intPositionIndex = intCurPositionIndex
                Exit For
            End If
        Next

Cleanup:

        On Error Resume Next
        Exit Function

ErrorHandler:

        Dim lngError As Integer
        Dim strError As String
        lngError = Err.Number
        strError = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngError, strError, 0, genmTraceLineColor.Red)
        End If

        Resume Next

    End Function

    ''' <summary>
    ''' Same linear scan as ItemByExtCollectionIndex, reporting only whether a hit exists.
    ''' </summary>
    Public Function ItemExistsByExtCollectionIndex(ByVal intExtCollectionIndex As Integer) As Boolean

        'VBLANGUAGE
        On Error GoTo ErrorHandler

        ItemExistsByExtCollectionIndex = False

        For Each objMatchObject1 As CMatchObject In Me
            If objMatchObject1.ExtCollectionIndex = intExtCollectionIndex Then
                ItemExistsByExtCollectionIndex = True
                Exit For
            End If
        Next objMatchObject1

Cleanup:

        On Error Resume Next
        Exit Function

ErrorHandler:

        Dim lngError As Integer
        Dim strError As String
        lngError = Err.Number
        strError = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngError, strError, 0, genmTraceLineColor.Red)
        End If

        Resume Next

    End Function

    ''' <summary>
    ''' Overriding RemoveAt routes base-style removals through RemoveByIndex, so a removed entry is
    ''' disposed and a bad position is ignored instead of raising. RemoveByIndex in turn calls
    ''' MyBase.RemoveAt, which keeps it from calling back into this override.
    ''' </summary>
    Public Overrides Sub RemoveAt(ByVal intPositionIndex As Integer)

        'VBLANGUAGE
        On Error GoTo ErrorHandler

        Call Me.RemoveByIndex(intPositionIndex)

Cleanup:

        On Error Resume Next
        Exit Sub

ErrorHandler:

        Dim lngError As Integer
        Dim strError As String
        lngError = Err.Number
        strError = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngError, strError, 0, genmTraceLineColor.Red)
        End If

        Resume Next

    End Sub

    ''' <summary>
    ''' Removes and disposes the first entry whose ExtCollectionIndex matches, returning True only
    ''' when one was found.
    ''' </summary>
    Public Function RemoveByExtCollectionIndex(ByVal intExtCollectionIndex As Integer,
                                               ByVal blnClearInternalObject As Boolean) As Boolean

        'VBLANGUAGE
        On Error GoTo ErrorHandler

        Dim intPositionIndex As Integer
        Dim objMatchObject As CMatchObject

        RemoveByExtCollectionIndex = False
        intPositionIndex = 0

        For Each objMatchObject In Me
            intPositionIndex += 1
            If objMatchObject.ExtCollectionIndex = intExtCollectionIndex Then
                Call Me.RemoveByIndex(intPositionIndex)
                RemoveByExtCollectionIndex = True
                ' Exiting right after the removal stops the enumeration of the now-changed
                ' collection.
                Exit For
            End If
        Next

Cleanup:

        On Error Resume Next
        Exit Function

ErrorHandler:

        Dim lngError As Integer
        Dim strError As String
        lngError = Err.Number
        strError = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngError, strError, 0, genmTraceLineColor.Red)
        End If

        Resume Next

    End Function

    ''' <summary>
    ''' Added this method for scenarios where a clean or faulty value for intPositionIndex cannot be guaranteed.
    ''' </summary>
    ''' <param name="intPositionIndex"></param>
    ''' <param name="blnDispose"></param>
    Public Function RemoveByIndex(ByVal intPositionIndex As Integer, Optional ByVal blnDispose As Boolean = True) As Boolean

        'VBLANGUAGE
        On Error GoTo ErrorHandler

        Dim objMatchObject As CMatchObject

        RemoveByIndex = False

        ' MatchObject returns Nothing for a position outside the collection, so an invalid index
        ' returns False with nothing removed.
        objMatchObject = Me.MatchObject(intPositionIndex)

        If objMatchObject Is Nothing Then GoTo Cleanup

        ' Disposing is the default; ExtractFirstMatchGroup passes False because the entry now
        ' belongs to another collection.
        If blnDispose Then Call objMatchObject.Dispose()
        objMatchObject = Nothing
        ' The entry is taken off the base list only after its position was verified, and through
        ' MyBase so the RemoveAt override is bypassed.
        MyBase.RemoveAt(intPositionIndex)
        RemoveByIndex = True

Cleanup:

        On Error Resume Next
        objMatchObject = Nothing

        Exit Function

ErrorHandler:

        Dim lngError As Integer
        Dim strError As String
        lngError = Err.Number
        strError = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngError, strError, 0, genmTraceLineColor.Red)
        End If

        ' Unlike the other handlers here, an error jumps to Cleanup instead of resuming, so the
        ' function returns False when the dispose or the base removal failed.
        GoTo Cleanup

    End Function

    ''' <summary>
    ''' Matches by reference with Is, so only the very instance passed is removed and an
    ''' equal-valued copy is not; a Nothing argument returns False.
    ''' </summary>
    Public Function RemoveMatchObject(ByRef objMatchObjectToRemove As CMatchObject, Optional ByVal blnDispose As Boolean = True) As Boolean

        'VBLANGUAGE
        On Error GoTo ErrorHandler

        Dim intPositionIndex As Integer
        Dim objMatchObject As CMatchObject

        RemoveMatchObject = False

        If objMatchObjectToRemove Is Nothing Then GoTo Cleanup

        intPositionIndex = 0

        For Each objMatchObject In Me
            intPositionIndex += 1
            If objMatchObject Is objMatchObjectToRemove Then
                ' blnDispose is forwarded, so the caller decides whether the removed instance is
                ' disposed.
                Call Me.RemoveByIndex(intPositionIndex, blnDispose)
                RemoveMatchObject = True
                Exit For
            End If
        Next

Cleanup:

        On Error Resume Next
        Exit Function

ErrorHandler:

        Dim lngError As Integer
        Dim strError As String
        lngError = Err.Number
        strError = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngError, strError, 0, genmTraceLineColor.Red)
        End If

        Resume Next

    End Function

    ''' <summary>
    ''' Returns boolean value indicating success/failure.
    ''' </summary>
    ''' <returns></returns>
    Public Function TrimToFirstMatchGroup() As Boolean

        Dim objMatchObject As CMatchObject = Nothing
        Dim objMatchGroup As CMatchCollection = Nothing
        Dim objMatchObject1 As CMatchObject
        Dim lngTotMatchedCharCount_FirstMatch As Integer = 0
        Dim lngTotUnmatchedCharCount_FirstMatch As Integer = 0

        'VBLANGUAGE
        On Error GoTo ErrorHandler

        TrimToFirstMatchGroup = False

        If Me.Count = 0 Then GoTo Cleanup

        ' As in ExtractFirstMatchGroup, the first entry's counts define the group that survives
        ' the trim.
        objMatchObject = Me.MatchObject(1)
        If objMatchObject Is Nothing Then GoTo Cleanup

        lngTotMatchedCharCount_FirstMatch = objMatchObject.TotalMatchedCharCount
        lngTotUnmatchedCharCount_FirstMatch = objMatchObject.TotalUnmatchedCharCount

        'REMOVE all Match Group objects.
        objMatchGroup = New CMatchCollection()
        ' The first group is collected as copies, the default of AddMatchObject, using the same
        ' stop-at-first-difference walk. Example: [(10,1),(10,1),(10,3),(8,0)] keeps two entries.
        For Each objMatchObject1 In Me
            If objMatchObject1.TotalMatchedCharCount = lngTotMatchedCharCount_FirstMatch _
            And objMatchObject1.TotalUnmatchedCharCount = lngTotUnmatchedCharCount_FirstMatch Then
                objMatchGroup.AddMatchObject(objMatchObject1)
            Else
                Exit For
            End If
        Next objMatchObject1

        If objMatchGroup.Count > 0 Then
            ' objMatchObject refers to this collection's position 1, which Copy is about to
            ' dispose; clearing the reference first stops Cleanup from calling Clear on it.
            objMatchObject = Nothing
            ' Copy clears and disposes every current entry and then adds fresh copies of the
            ' temporary group, so the surviving entries are new instances rather than the
            ' originals.
            Me.Copy(objMatchGroup, blnClearDestinationBefCopy:=True)
            TrimToFirstMatchGroup = True
        End If

Cleanup:

        On Error Resume Next

        If objMatchObject IsNot Nothing Then
            objMatchObject.Clear()
            objMatchObject = Nothing
        End If

        If objMatchGroup IsNot Nothing Then
            ' The temporary collection's copies are disposed here on every path out of the
            ' function.
            objMatchGroup.ClearCollection(blnDisposeChildObjects:=True)
            objMatchGroup = Nothing
        End If

        Exit Function

ErrorHandler:

        Dim lngError As Integer
        Dim strError As String
        lngError = Err.Number
        strError = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngError, strError, 0, genmTraceLineColor.Red)
        End If

        Resume Next

    End Function

    ''' <summary>
    ''' Scans the whole collection rather than stopping at a group boundary, so matching entries are
    ''' found even when they are not adjacent. Each one is added as a copy, so the result can be
    ''' disposed without affecting this collection; when nothing matches, an empty collection is
    ''' returned.
    ''' </summary>
    Private Function GetMatchObjects(ByVal intTotMatchedCharCount As Integer, ByVal intTotUnmatchedCharCount As Integer) As CMatchCollection

        Dim objMatchGroup As CMatchCollection = Nothing

        'VBLANGUAGE
        On Error GoTo ErrorHandler

        GetMatchObjects = Nothing

        objMatchGroup = New CMatchCollection()

        For Each objMatchObject As CMatchObject In Me

            If objMatchObject.TotalMatchedCharCount = intTotMatchedCharCount _
            And objMatchObject.TotalUnmatchedCharCount = intTotUnmatchedCharCount Then
                objMatchGroup.AddMatchObject(objMatchObject)
            End If

        Next objMatchObject

        GetMatchObjects = objMatchGroup

Cleanup:

        On Error Resume Next

        objMatchGroup = Nothing

        Exit Function

ErrorHandler:

        Dim lngError As Integer
        Dim strError As String
        lngError = Err.Number
        strError = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngError, strError, 0, genmTraceLineColor.Red)
        End If

        Resume Next

    End Function

    ''' <summary>
    ''' Like GetMatchObjects, but filters on matched count only, so the result can span several
    ''' unmatched counts.
    ''' </summary>
    Private Function GetMatchObjectsByTotMatchedCharCount(ByVal intTotMatchedCharCount As Integer) As CMatchCollection

        'VBLANGUAGE
        On Error GoTo ErrorHandler

        'VBLANGUAGE
        GetMatchObjectsByTotMatchedCharCount = Nothing

        ' The result collection gets no Diagnostics, so errors inside it are not traced.
        Dim objMatchGroup As CMatchCollection = New CMatchCollection()

        For Each objMatchObject As CMatchObject In Me

            If objMatchObject.TotalMatchedCharCount = intTotMatchedCharCount Then
                objMatchGroup.AddMatchObject(objMatchObject)
            End If

        Next objMatchObject

        GetMatchObjectsByTotMatchedCharCount = objMatchGroup

Cleanup:

        On Error Resume Next
        objMatchGroup = Nothing

        Exit Function

ErrorHandler:

        Dim lngError As Integer
        Dim strError As String
        lngError = Err.Number
        strError = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngError, strError, 0, genmTraceLineColor.Red)
        End If

        Resume Next

    End Function

    ''' <summary>
    ''' Computes the count pair of the group ranked next after the current one, trying the same
    ''' matched-count level first and then the next lower level. Returns True with the pair in the
    ''' ByRef outputs, or False with both outputs left at 0.
    ''' </summary>
    Private Function GetNextMatchGroupsCharCount(ByVal intCurMatchGroupTotMatchedCharCount As Integer, ByVal intCurMatchGroupTotUnmatchedCharCount As Integer,
                                                 ByRef intNextMatchGroupTotMatchedCharCount As Integer, ByRef intNextMatchGroupTotUnmatchedCharCount As Integer) As Boolean

        'VBLANGUAGE
        On Error GoTo ErrorHandler

        Dim intNextMatchGroupTotMatchedCharCount_CurWhileRecord As Integer
        Dim intNextMatchGroupTotUnmatchedCharCount_CurWhileRecord As Integer
        Dim bNextGroupExistsForCurTotMatchedCharCountLevel As Boolean
        Dim bFoundMatchGroupExistsForCurLevel As Boolean

        GetNextMatchGroupsCharCount = False
        intNextMatchGroupTotMatchedCharCount = 0
        intNextMatchGroupTotUnmatchedCharCount = 0

        'Leave this option open, although it renders the criteria based design invalid
        'for the given target.
        If intCurMatchGroupTotMatchedCharCount = 0 And intCurMatchGroupTotUnmatchedCharCount = 0 Then
            ' A current pair of (0,0) is treated as no group, so the function returns False.
            GoTo Cleanup
        End If

        '************************************************************************************************************
        'SET - next match group to be the one with the next highest Unmatched Char Count
        'for the variable Total Matched Char Count.
        '************************************************************************************************************

        intNextMatchGroupTotUnmatchedCharCount_CurWhileRecord = 10000

        'FIND - the next match group containing the lowest number for total unmatched chars
        'that is higher than the current match group's number for total unmatched chars.
        For Each objMatchObject As CMatchObject In Me

            ' First choice stays on the same matched count and takes the smallest unmatched count
            ' strictly above the current one. The search record starts at 10000, so only unmatched
            ' counts below that can be chosen.
            If objMatchObject.TotalMatchedCharCount = intCurMatchGroupTotMatchedCharCount Then
                If objMatchObject.TotalUnmatchedCharCount > intCurMatchGroupTotUnmatchedCharCount _
                And objMatchObject.TotalUnmatchedCharCount < intNextMatchGroupTotUnmatchedCharCount_CurWhileRecord Then
                    intNextMatchGroupTotUnmatchedCharCount_CurWhileRecord = objMatchObject.TotalUnmatchedCharCount
                    bNextGroupExistsForCurTotMatchedCharCountLevel = True
                End If
            End If

        Next objMatchObject

        ' Example with pairs {(10,1),(10,3),(8,0),(8,2)}: from (10,1) the result is (10,3).
        If bNextGroupExistsForCurTotMatchedCharCountLevel Then

            intNextMatchGroupTotMatchedCharCount = intCurMatchGroupTotMatchedCharCount
            intNextMatchGroupTotUnmatchedCharCount = intNextMatchGroupTotUnmatchedCharCount_CurWhileRecord
            GetNextMatchGroupsCharCount = True

        Else

            '************************************************************************************************************
            'SET - next match group to be the one with the next highest Matched Char Count
            'and the lowest Unmatched Char Count at that TotMatchedCharCount level.
            '************************************************************************************************************

            intNextMatchGroupTotMatchedCharCount_CurWhileRecord = 0
            bFoundMatchGroupExistsForCurLevel = False

            ' Otherwise the search drops to the highest matched count below the current one. The
            ' record starts at 0, so a level with zero matched chars is never chosen, and a
            ' current matched count of 0 yields no next group.
            If intCurMatchGroupTotMatchedCharCount > 0 Then

                'FIND - next 'levels' TotalMatchedCharCount - The next highest TotMatchedCharCount below the current match group value.
                For Each objMatchObject1 As CMatchObject In Me

                    If objMatchObject1.TotalMatchedCharCount < intCurMatchGroupTotMatchedCharCount _
                    And objMatchObject1.TotalMatchedCharCount > intNextMatchGroupTotMatchedCharCount_CurWhileRecord Then
                        intNextMatchGroupTotMatchedCharCount_CurWhileRecord = objMatchObject1.TotalMatchedCharCount
                        bFoundMatchGroupExistsForCurLevel = True
                    End If

                Next objMatchObject1

            End If

            '-------------------------------------------------------------

            intNextMatchGroupTotUnmatchedCharCount_CurWhileRecord = 10000
            If bFoundMatchGroupExistsForCurLevel Then

                intNextMatchGroupTotMatchedCharCount = intNextMatchGroupTotMatchedCharCount_CurWhileRecord

                ' Within the chosen level it takes the smallest unmatched count. Example: from
                ' (10,3) nothing higher exists at 10, so level 8 is chosen with unmatched 0,
                ' giving (8,0); from (8,2) no lower level exists and the function returns False.
                For Each objMatchObject As CMatchObject In Me
                    If objMatchObject.TotalMatchedCharCount = intNextMatchGroupTotMatchedCharCount_CurWhileRecord Then
                        If objMatchObject.TotalUnmatchedCharCount < intNextMatchGroupTotUnmatchedCharCount_CurWhileRecord Then
                            intNextMatchGroupTotUnmatchedCharCount_CurWhileRecord = objMatchObject.TotalUnmatchedCharCount
                            bNextGroupExistsForCurTotMatchedCharCountLevel = True
                        End If
                    End If
                Next objMatchObject

                If bNextGroupExistsForCurTotMatchedCharCountLevel Then
                    intNextMatchGroupTotUnmatchedCharCount = intNextMatchGroupTotUnmatchedCharCount_CurWhileRecord
                End If

                GetNextMatchGroupsCharCount = True

            End If

        End If

Cleanup:

        On Error Resume Next

        Exit Function

ErrorHandler:

        Dim lngError As Integer
        Dim strError As String
        lngError = Err.Number
        strError = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngError, strError, 0, genmTraceLineColor.Red)
        End If

        Resume Next

    End Function

    ''' <summary>
    ''' Resets the flag on every entry; ExtractFirstMatchGroup calls this before marking, so only
    ''' its current group carries the mark when it returns.
    ''' </summary>
    Public Function UnmarkMatchObjectsForDeletion() As Boolean

        'VBLANGUAGE
        On Error GoTo ErrorHandler

        'VBLANGUAGE
        UnmarkMatchObjectsForDeletion = False

        For Each objMatchObject As CMatchObject In Me
            objMatchObject.MarkedForDeletion = False
        Next objMatchObject

        UnmarkMatchObjectsForDeletion = True

        On Error Resume Next
        Exit Function

ErrorHandler:

        Dim lngError As Integer
        Dim strError As String
        lngError = Err.Number
        strError = Err.Description

        If Me.mobjDiagnostics IsNot Nothing AndAlso Me.mobjDiagnostics.IsTraceOn Then
            Me.mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod(), lngError, strError, 0, genmTraceLineColor.Red)
        End If

        Resume Next

    End Function

End Class
