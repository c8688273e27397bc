''' <summary>
''' Holds an ordered collection of CAction_BrowserTable objects on top of the generic collection
''' base, adding items plainly, by key, or before or after a given index or key, and setting each
''' item's ParentLevel to its position counted from 1 when it is added or inserted. AddHTMLTable
''' builds an entry from an mshtml table element's geometry and its row and column counts, using the
''' helper created in the constructor. Copy clears this collection and refills it through AddTable
''' with fresh copies of each source item. IsEqual, ItemExists and DeleteObject walk the items in
''' enumeration order with a counter that starts at 1. Methods with error handlers trace failures
''' through the optional Diagnostics object when tracing is on, rather than raising them to the
''' caller.
''' </summary>
<ComClass()>
Public Class CAction_BrowserTables
    Inherits FTCollection.CGeneric_Collection

#Region "Variable Declarations"

    '***** Object variables
    Private mobjDiagnostics As EvlaRo.CDiag                     'Diagnostics object
    ''' <summary>
    ''' Created in the constructor and used only by AddHTMLTable to count a table's columns and
    ''' rows.
    ''' </summary>
    Private mobjTargetBrowserHelper As CyleNo.CTargetBrowserHelper

#End Region

#Region "Properties and Accessors"


    ''' <summary>
    ''' Add Description Here
    ''' </summary>
    ''' <returns></returns>
    Public Overrides ReadOnly Property Count() As Integer
        Get
            ' AddTable and AddHTMLTable read this before adding, so a new item gets ParentLevel =
            ' Count + 1; with 3 items already held, the new one gets level 4.
            Count = MyBase.Count
        End Get
    End Property

    ''' <summary>
    ''' Add Description Here
    ''' </summary>
    ''' <value></value>
    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            'Returns the active CDiag object
            Diagnostics = mobjDiagnostics
        End Get
        Set(value As EvlaRo.CDiag)
            'Save the passed CDiag object
            mobjDiagnostics = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the CAction_BrowserTable object at the collection index
    ''' </summary>
    ''' <param name="intPositionIndex">The index setting of the object to be returned from the collection</param>
    ''' <returns></returns>
    Default Public ReadOnly Property Item(ByVal intPositionIndex As Integer) As CAction_BrowserTable
        Get
            ' An index the base does not hold gives Nothing instead of raising, so callers such as
            ' IsEqual receive Nothing for a position past the end.
            If MyBase.ItemExists(intPositionIndex) Then
                Item = MyBase.ItemByIndex(intPositionIndex)
            Else
                Item = Nothing
            End If
        End Get
    End Property


#End Region

#Region "Class Level Methods"


    ''' <summary>
    ''' Add Description Here
    ''' </summary>
    Public Sub New()
        ' Any exception while creating the helper is swallowed, leaving the field Nothing;
        ' AddHTMLTable's calls on it would then be traced and skipped by its Resume Next handler.
        Try
            '***** Load object
            mobjTargetBrowserHelper = New CyleNo.CTargetBrowserHelper
        Catch ex As Exception

        End Try
    End Sub

#End Region
#Region "Public Methods"

    ''' <summary>
    ''' Add Description Here
    ''' </summary>
    ''' <param name="objTable"></param>
    ''' <param name="strKey"></param>
    ''' <param name="varInsertBefore_IndexOrKey"></param>
    ''' <param name="varInsertAfter_IndexOrKey"></param>
    Public Sub AddTable(ByRef objTable As CAction_BrowserTable, Optional ByVal strKey As String = "[NO_VALUE_PROVIDED]", Optional ByVal varInsertBefore_IndexOrKey As Object = "[NO_VALUE_PROVIDED]", Optional ByVal varInsertAfter_IndexOrKey As Object = "[NO_VALUE_PROVIDED]")
        ' The string "[NO_VALUE_PROVIDED]" marks an optional argument the caller left out; the
        ' insert positions are converted to String for that test, so an index of 2 compares as
        ' "2".
        On Error GoTo AddTableError

        '***** Verify passed values
        If objTable Is Nothing Then GoTo EndSub

        '***** Both insert positions can't be used together
        If CType(varInsertBefore_IndexOrKey, String) <> "[NO_VALUE_PROVIDED]" And CType(varInsertAfter_IndexOrKey, String) <> "[NO_VALUE_PROVIDED]" Then GoTo EndSub

        '***** Add the item to the collection
        If CType(varInsertBefore_IndexOrKey, String) = "[NO_VALUE_PROVIDED]" And CType(varInsertAfter_IndexOrKey, String) = "[NO_VALUE_PROVIDED]" Then
            ' Plain append: ParentLevel is set to Count + 1 before the add, so it equals the new
            ' item's position without renumbering the others.
            If strKey = "[NO_VALUE_PROVIDED]" Then
                '***** Key isn't used
                objTable.ParentLevel = Count + 1
                MyBase.Add(objTable)
            Else
                '***** Key is used
                objTable.ParentLevel = Count + 1
                MyBase.Add(objTable, strKey)
            End If
        Else
            '***** Add before or add after called
            If CType(varInsertBefore_IndexOrKey, String) <> "[NO_VALUE_PROVIDED]" Then
                ' Without a key, the before-position must be numeric; a non-numeric value adds
                ' nothing, yet the renumbering loop below still runs.
                If strKey = "[NO_VALUE_PROVIDED]" Then
                    '***** Key is not used
                    If IsNumeric(varInsertBefore_IndexOrKey) Then MyBase.AddBefore(objTable, CInt(varInsertBefore_IndexOrKey))
                Else
                    '***** Key is used
                    MyBase.AddBefore(objTable, strKey, CType(varInsertBefore_IndexOrKey, String))
                End If
            ElseIf CType(varInsertAfter_IndexOrKey, String) <> "[NO_VALUE_PROVIDED]" Then
                ' Same rules as insert-before, but through the Add overloads that take a position
                ' or a reference key.
                If strKey = "[NO_VALUE_PROVIDED]" Then
                    '***** Key is not used
                    If IsNumeric(varInsertAfter_IndexOrKey) Then MyBase.Add(objTable, CInt(varInsertAfter_IndexOrKey))
                Else
                    '***** Key is used
                    MyBase.Add(objTable, strKey, CType(varInsertAfter_IndexOrKey, String))
                End If
            End If

            '***** Set the parent level for all objects
            Dim intLevel As Integer = 0
            ' An insert can shift later items, so every ParentLevel is rewritten from 1 in
            ' enumeration order; three items end up with levels 1, 2 and 3 in the order
            ' enumerated.
            For Each Item As CAction_BrowserTable In Me
                intLevel = intLevel + 1
                Item.ParentLevel = intLevel
            Next Item
        End If

EndSub:
        On Error Resume Next
        ' objTable is ByRef, so the caller's variable is set to Nothing on every exit through
        ' here, including when the input was rejected and nothing was added.
        objTable = Nothing
        Exit Sub

AddTableError:
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'")
            End If
        End If

        ' Resume Next continues with the statement after the one that failed, so a failing step is
        ' traced but the rest of the add still runs.
        Resume Next
    End Sub

    ''' <summary>
    ''' Add Description Here
    ''' </summary>
    ''' <param name="objHTMLTable"></param>
    ''' <param name="objAction_BrowserTable"></param>
    Public Sub AddHTMLTable(ByRef objHTMLTable As CHTMLTable, ByRef objAction_BrowserTable As CAction_BrowserTable)
        ' A failing read below is traced and skipped by Resume Next, so the table is still added
        ' with whatever values were set before and after it.
        On Error GoTo AddHTMLTableError

        '***** Verify passed values
        If objHTMLTable Is Nothing Or objAction_BrowserTable Is Nothing Then GoTo EndSub

        'Set the default values for the object
        With objAction_BrowserTable
            Dim objElement As mshtml.IHTMLElement = objHTMLTable.Table

            '***** Table coordinates
            .OffsetLeft = objElement.offsetLeft
            .OffsetTop = objElement.offsetTop
            .OffsetWidth = objElement.offsetWidth
            .OffsetHeight = objElement.offsetHeight
            ' Client metrics come from IHTMLElement2, so the element is cast for each of these
            ' four reads.
            .ClientLeft = CType(objElement, mshtml.IHTMLElement2).clientLeft
            .ClientTop = CType(objElement, mshtml.IHTMLElement2).clientTop
            .ClientWidth = CType(objElement, mshtml.IHTMLElement2).clientWidth
            .ClientHeight = CType(objElement, mshtml.IHTMLElement2).clientHeight
            .SrcIndex = objElement.sourceIndex
            .PositionIndex = objHTMLTable.PositionIndex
            .TotalColCount = mobjTargetBrowserHelper.GetTotalTableColumns(objHTMLTable.Table, 0)
            .TotalRowCount = mobjTargetBrowserHelper.GetTotalTableRows(objHTMLTable.Table)
            ' RequiredColCount is set equal to the counted total with RequireColMatch on, so by
            ' default the entry expects exactly the column count it was captured with.
            .RequireColMatch = True
            .RequiredColCount = .TotalColCount
            ' Uses the count before the add, matching the position the appended table takes.
            .ParentLevel = MyBase.Count + 1
        End With

        '***** Add table to collection
        MyBase.Add(objAction_BrowserTable)

EndSub:
        On Error Resume Next

        Exit Sub

AddHTMLTableError:
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'")
            End If
        End If

        'Resume executing code
        Resume Next
    End Sub

    ''' <summary>
    ''' Add Description Here
    ''' </summary>
    Public Overrides Sub Clear()
        Try
            ' Exceptions from the base Clear are swallowed here without tracing, unlike
            ' DeleteAllObjects.
            MyBase.Clear()
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Add Description Here
    ''' </summary>
    ''' <param name="objSourceTables"></param>
    Public Sub Copy(ByRef objSourceTables As CAction_BrowserTables)
        On Error GoTo CopyError

        Dim objTable As CAction_BrowserTable

        '***** Verify passed values
        If objSourceTables Is Nothing Then GoTo EndSub

        ' Existing items are dropped first, so the result holds only copies of the source items,
        ' in the source's enumeration order.
        MyBase.Clear()

        '***** Add each element
        For Each sourceTable As CAction_BrowserTable In objSourceTables
            ' A new object is needed each pass because AddTable takes objTable ByRef and sets it
            ' to Nothing on return; AddTable also gives the appended copies ParentLevel 1, 2, 3
            ' and so on.
            objTable = New CAction_BrowserTable
            objTable.Copy(sourceTable)
            AddTable(objTable)
        Next

EndSub:
        On Error Resume Next
        objTable = Nothing
        Exit Sub


CopyError:
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'")
            End If
        End If
        ' A failing copy or add is traced and execution continues with the next statement, so the
        ' loop goes on to the next source item.
        Resume Next
    End Sub

    ''' <summary>
    ''' Add Description Here
    ''' </summary>
    ''' <param name="objBrowserTables"></param>
    ''' <returns></returns>
    Public Function IsEqual(ByRef objBrowserTables As CAction_BrowserTables) As Boolean
        ' A Nothing argument makes the Count read below raise; the handler then jumps to
        ' EndFunction and the result is False.
        On Error GoTo IsEqualError

        Dim blnResult As Boolean = False

        '***** Are the counts equal
        If MyBase.Count <> objBrowserTables.Count Then GoTo EndFunction

        Dim intCount As Integer = 0

        For Each item As CAction_BrowserTable In Me
            intCount = intCount + 1
            ' Items are compared pairwise by position, counting from 1 and reading the other side
            ' through Item; the first mismatch returns False.
            If Not item.IsEqual(objBrowserTables.Item(intCount)) Then GoTo EndFunction
        Next item

        blnResult = True

EndFunction:
        On Error Resume Next
        IsEqual = blnResult
        Exit Function

IsEqualError:
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'")
            End If
        End If

        ' Resume EndFunction returns the current blnResult, which is False unless the loop
        ' finished.
        Resume EndFunction
    End Function

    ''' <summary>
    ''' Add Description Here
    ''' </summary>
    ''' <param name="intPositionIndex"></param>
    ''' <returns></returns>
    Public Function ItemExists(ByRef objTable As CAction_BrowserTable, Optional ByRef intPositionIndex As Integer = -1) As Boolean
        ' Matches by reference with Is, not by IsEqual, so an equal but separate object is not
        ' found.
        On Error GoTo ItemExistsError

        Dim blnResult As Boolean = False
        ' intPositionIndex is ByRef: it stays -1 when nothing matches, otherwise it becomes the
        ' position counted from 1, so the third item enumerated gives 3.
        intPositionIndex = -1

        Dim intCount As Integer = 0

        For Each item As CAction_BrowserTable In Me
            intCount = intCount + 1
            If item Is objTable Then
                blnResult = True
                intPositionIndex = intCount
                Exit For
            End If
        Next item

EndFunction:
        On Error Resume Next
        ItemExists = blnResult

        Exit Function

ItemExistsError:
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'")
            End If
        End If

        Resume EndFunction
    End Function


    ''' <summary>
    ''' Add Description Here
    ''' </summary>
    ''' <param name="intPositionIndex"></param>
    ''' <returns></returns>
    Public Function Delete(ByVal intPositionIndex As Integer) As Boolean
        ' On error the handler traces and the function ends without Resume, returning False
        ' because Delete is never assigned on that path.
        On Error GoTo DeleteError

        Dim blnResult As Boolean = False

        '***** Verify the item exists
        If Not MyBase.ItemExists(intPositionIndex) Then GoTo EndFunction

        ' The index was checked with the base ItemExists overload, which takes an index, not this
        ' class's ItemExists, which searches by object; ParentLevel values of the remaining items
        ' are left as they were.
        MyBase.RemoveAt(intPositionIndex)

        blnResult = True

EndFunction:
        Delete = blnResult
        Exit Function

DeleteError:
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'")
            End If
        End If
    End Function

    ''' <summary>
    ''' Add Description Here
    ''' </summary>
    Public Sub DeleteAllObjects()
        ' Same effect as Clear, but a failure is traced and Resume Next then reaches Exit Sub.
        On Error GoTo DeleteAllError

        'Clear
        MyBase.Clear()

        Exit Sub

DeleteAllError:
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'")
            End If
        End If

        'Resume executing code
        Resume Next
    End Sub

    ''' <summary>
    ''' Add Description Here
    ''' </summary>
    ''' <param name="objTable"></param>
    ''' <returns></returns>
    Public Function DeleteObject(ByRef objTable As CAction_BrowserTable) As Boolean
        On Error GoTo DeleteObjectError

        Dim blnResult As Boolean = False

        '***** Verify the item exists
        Dim intPositionIndex As Integer
        ' Finds the object by reference and gets its position counted from 1, which is passed
        ' straight to RemoveAt; a Nothing or absent object returns False.
        If Not ItemExists(objTable, intPositionIndex) Then GoTo EndFunction

        '***** Remove the item
        MyBase.RemoveAt(intPositionIndex)

        blnResult = True

EndFunction:
        DeleteObject = blnResult
        Exit Function

' Errors are traced and the function ends returning False, since no Resume follows.
DeleteObjectError:
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'")
            End If
        End If
    End Function
#End Region

End Class
