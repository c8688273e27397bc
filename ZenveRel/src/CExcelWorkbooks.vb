''' <summary>
''' Keeps one CExcelWorkbook wrapper per live Excel workbook, stored in the inherited generic
''' collection and keyed by the decimal string of the workbook's window handle. AddWorkbook wraps a
''' workbook and its handle and gives each wrapper the collection's shared connections object. Items
''' are looked up by position or key, and removed either by handle or by matching the live
''' Excel.Workbook reference. The Diagnostics and ExcelConnections setters push the new value down
''' to every item already held. Errors go to the trace only when diagnostics exist and tracing is
''' on, and execution then carries on.
''' </summary>
<ComClass()> _
Public Class CExcelWorkbooks
    Inherits FTCollection.CGeneric_Collection

#Region "Members, Constants and Structures..."

    Private mobjDiagnostics As EvlaRo.CDiag

    Private mobjExcelApps As CExcelApps
    Private mobjExcelConnections As CExcelConnections

#End Region

#Region "Events..."

    Public Event ClearExcelWorkbook()
    Public Event FTError(strMsg As String, strMsgTitle As String, intErrNum As Integer, intFlags As Integer)
    Public Event FTQuery(strMsg As String, strMsgTitle As String, ByRef btnResponse As GalvoTra.genmMsgBoxResult, btnDefault As GalvoTra.genmMsgBoxResult)

#End Region

#Region "Accessors..."

    ''' <summary>
    ''' Overridden only to pass the base count straight through.
    ''' </summary>
    Public Overrides ReadOnly Property Count() As Integer
        Get
            Count = CType(MyBase.Count, Integer)
        End Get
    End Property

    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Diagnostics = CType(mobjDiagnostics, EvlaRo.CDiag)
        End Get
        Set(value As EvlaRo.CDiag)
            ' The value is stored first and then copied into each held item, so wrappers added
            ' before this setter ran receive the same diagnostics object.
            Dim obj As CExcelWorkbook
            mobjDiagnostics = CType(value, EvlaRo.CDiag)
            For Each obj In Me
                obj.Diagnostics = CType(value, EvlaRo.CDiag)
            Next obj
        End Set
    End Property


    Public Property ExcelApps() As CExcelApps
        Get
            ExcelApps = CType(mobjExcelApps, CExcelApps)
        End Get
        Set(value As CExcelApps)
            ' The value must not be Nothing, because its Diagnostics property is read straight
            ' away. This collection's diagnostics are copied in only when the apps object has none
            ' and this collection has one.
            mobjExcelApps = CType(value, CExcelApps)
            If mobjExcelApps.Diagnostics Is Nothing Then
                If mobjDiagnostics IsNot Nothing Then
                    mobjExcelApps.Diagnostics = mobjDiagnostics
                End If
            End If
        End Set
    End Property

    Public Property ExcelConnections() As CExcelConnections
        Get
            ExcelConnections = CType(mobjExcelConnections, CExcelConnections)
        End Get
        Set(value As CExcelConnections)
            Dim obj As CExcelWorkbook
            ' Each existing item is also repointed, so every wrapper shares the same connections
            ' object that AddWorkbook hands to new items.
            mobjExcelConnections = CType(value, CExcelConnections)
            For Each obj In Me
                obj.ExcelConnections = CType(value, CExcelConnections)
            Next obj
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing instead of failing when ItemExists is false. Item and ItemByStrKey below
    ''' perform the same two lookups under other names.
    ''' </summary>
    Public ReadOnly Property ExcelWorkbook(ByVal intPositionIndex As Integer) As CExcelWorkbook
        Get
            If Me.ItemExists(intPositionIndex) Then
                ExcelWorkbook = CType(Me.ItemByIndex(intPositionIndex), CExcelWorkbook)
            Else
                ExcelWorkbook = Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' The key is the handle as a decimal string: a workbook added with handle 6699 is found with
    ''' key "6699".
    ''' </summary>
    Public ReadOnly Property ExcelWorkbook(ByVal strKey As String) As CExcelWorkbook
        Get
            If Me.ItemExists(strKey) Then
                ExcelWorkbook = CType(Me.ItemByKey(strKey), CExcelWorkbook)
            Else
                ExcelWorkbook = Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property Item(ByVal intPositionIndex As Integer) As CExcelWorkbook
        Get
            If ItemExists(intPositionIndex) Then
                Item = CType(ItemByIndex(intPositionIndex), CExcelWorkbook)
            Else
                Item = Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property ItemByStrKey(ByVal strKey As String) As CExcelWorkbook
        Get
            If ItemExists(strKey) Then
                ItemByStrKey = CType(ItemByKey(strKey), CExcelWorkbook)
            Else
                ItemByStrKey = Nothing
            End If
        End Get
    End Property

#End Region

#Region "Constructors and Destructors..."

#End Region

#Region "Methods..."

    ''' <summary>
    ''' Callers never supply the key. It is derived from the handle, so a second workbook with the
    ''' same handle collides with the first one's key.
    ''' </summary>
    Public Sub AddWorkbook(ByVal objLiveExcelWorkbook As Excel.Workbook, ByVal hwndLiveExcelWorkbook As Integer)

        'PURPOSE: Add the given Workbook object to the collection.

        On Error GoTo ErrHandler

        Dim intErrNum As Integer
        Dim strErrDesc As String

        ' A fresh wrapper is built on each call. The name is read from the live workbook at this
        ' moment and is not refreshed later.
        Dim objExcelWorkbook As New CExcelWorkbook

        With objExcelWorkbook

            .WorkbookHwnd = CType(hwndLiveExcelWorkbook, Integer)
            .WorkbookName = objLiveExcelWorkbook.Name
            .ExcelWorkbook = CType(objLiveExcelWorkbook, Excel.Workbook)
            ' All wrappers share this one connections object rather than each having its own.
            .ExcelConnections = CType(mobjExcelConnections, CExcelConnections)

        End With

        ' The key is the decimal form of the handle. If Add fails, ErrHandler logs the error and
        ' resumes at the next statement, so the caller sees no error.
        MyBase.Add(objExcelWorkbook, CStr(hwndLiveExcelWorkbook))

        ' The With block only takes the reference. Members are used after the IsNot Nothing test,
        ' so a missing diagnostics object simply skips tracing.
        With mobjDiagnostics

            If mobjDiagnostics IsNot Nothing Then

                If mobjDiagnostics.IsTraceOn Then

                    .AddTraceDivider("-", 0, 100, GalvoTra.genmTraceLineColor.general)
                    ' The trace prints the handle in hex while the key is decimal: handle 6699
                    ' shows as 1A2B but is stored under "6699".
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Add objExcelWorkbook to collection -> 'mcolExcelWorkbooks.Add(objExcelWorkbook, CStr(hwndLiveExcelWorkbook = " & Hex(hwndLiveExcelWorkbook) & ")'.", 0, 0, False, GalvoTra.genmTraceLineColor.general, True, False)
                    .AddTraceDivider("-", 0, 100, GalvoTra.genmTraceLineColor.general)

                End If

            End If

        End With

        On Error Resume Next


        ' This only releases the local variable. The collection still holds the wrapper.
        objExcelWorkbook = Nothing

        Exit Sub

ErrHandler:

        ' Both values are copied at once, before any later call can reset Err.
        intErrNum = Err.Number : strErrDesc = Err.Description

        If mobjDiagnostics IsNot Nothing Then

            If mobjDiagnostics.IsTraceOn Then

                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.ErrorColor)

            End If

        End If

        ' Execution resumes after the failing statement, so the remaining steps still run.
        Resume Next


    End Sub

    ''' <summary>
    ''' Empties only the base collection, without raising ClearExcelWorkbook or clearing connection
    ''' references as ClearExcelWorkbooks does. Any exception is swallowed.
    ''' </summary>
    Public Overrides Sub Clear()

        Try

            MyBase.Clear()

        Catch exErr As Exception


        End Try

    End Sub

    ''' <summary>
    ''' The full teardown: it raises the event, releases each workbook from the shared connections
    ''' object, and then empties the collection.
    ''' </summary>
    Public Sub ClearExcelWorkbooks()

        ' 10/29/04

        On Error GoTo ErrHandler

        Dim intErrNum As Integer
        Dim strErrDesc As String

        Dim obj As CExcelWorkbook

        With mobjDiagnostics

            If mobjDiagnostics IsNot Nothing Then

                If mobjDiagnostics.IsTraceOn Then

                    .AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 0, GalvoTra.genmTraceLineColor.general)

                End If

            End If

        End With


        ' Raised before anything is removed, so handlers still see every item.
        RaiseEvent ClearExcelWorkbook()

        ' Connection references must be cleared while the items are still held. Emptying the
        ' collection first would leave nothing to iterate over.
        For Each obj In Me

            ' mobjExcelConnections must have been assigned. Otherwise each call fails into
            ' ErrHandler, and Resume Next moves on to the next item.
            mobjExcelConnections.ClearWorkbookReference(obj.ExcelWorkbook)

        Next obj

        MyBase.Clear()

        On Error Resume Next

        With mobjDiagnostics

            If mobjDiagnostics IsNot Nothing Then

                If mobjDiagnostics.IsTraceOn Then

                    .AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 0, GalvoTra.genmTraceLineColor.general)

                End If

            End If

        End With


        Exit Sub

ErrHandler:

        intErrNum = Err.Number : strErrDesc = Err.Description

        If mobjDiagnostics IsNot Nothing Then

            If mobjDiagnostics.IsTraceOn Then

                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.ErrorColor)

            End If

        End If

        Resume Next

    End Sub

    ''' <summary>
    ''' If MyBase.ItemExists throws, the exception is swallowed and the function returns its default
    ''' of False.
    ''' </summary>
    Public Function ItemExistsByKey(ByVal strKey As String) As Boolean
        'PURPOSE: Accessor function to allow developer to test if a item exists in the collection given the key.

        Try

            ItemExistsByKey = CBool(MyBase.ItemExists(strKey))

        Catch exErr As Exception


        End Try

    End Function

    ''' <summary>
    ''' Same as ItemExistsByKey, but by position; it returns False if the check throws.
    ''' </summary>
    Public Function ItemExistsByPosIndex(ByVal intPositionIndex As Integer) As Boolean
        'PURPOSE: Accessor function to allow developer to test if a item exists in the collection given the position of the item.

        Try

            ItemExistsByPosIndex = CBool(MyBase.ItemExists(intPositionIndex))

        Catch exErr As Exception


        End Try

    End Function

    ''' <summary>
    ''' Returns True only when an item keyed by this handle was found and removed. A handle of 0
    ''' returns False without any lookup.
    ''' </summary>
    Public Function RemoveWorkbook_ByHandle(ByVal hwndExcelWorkbook As Integer) As Boolean

        ' 10/29/04

        ' PURPOSE: This function removes the given Workbook from the collection.

        On Error GoTo ErrHandler

        Dim intErrNum As Integer
        Dim strErrDesc As String

        RemoveWorkbook_ByHandle = False

        With mobjDiagnostics

            If hwndExcelWorkbook = 0 Then

                ' Closing window - the hook will be automatically unhooked from the application window.

            Else

                ' The handle is converted to the same decimal-string key that AddWorkbook used.
                If Me.ItemExistsByKey(CStr(hwndExcelWorkbook)) Then

                    ' Tracing here needs both IsTraceOn and LogHookedMsgs. AndAlso stops the flags
                    ' from being read when diagnostics are missing.
                    If mobjDiagnostics IsNot Nothing AndAlso (.IsTraceOn And .LogHookedMsgs) Then

                        .AddTraceDivider("*", 2, 100, GalvoTra.genmTraceLineColor.general)
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "CExcelWorkbook obj (hwndExcelWorkbook=" & Hex(hwndExcelWorkbook) & ") EXISTS in the collection -> REMOVE the CExcelWorkbook object from the Collection!", 0, 0, False, GalvoTra.genmTraceLineColor.general, True, False)
                        .AddTraceDivider("*", 2, 100, GalvoTra.genmTraceLineColor.general)

                    End If

                    MyBase.Remove(CStr(hwndExcelWorkbook))
                    RemoveWorkbook_ByHandle = True

                Else

                    If mobjDiagnostics IsNot Nothing AndAlso (.IsTraceOn And .LogHookedMsgs) Then

                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "CExcelWorkbook obj (hwndExcelWorkbook=" & Hex(hwndExcelWorkbook) & ") does NOT exist in the collection -> NOTHING to remove!", 0, 0, False, GalvoTra.genmTraceLineColor.general, True, False)

                    End If

                End If

            End If

        End With

' Reached both after normal completion and through GoTo from ErrHandler. Resume Next here stops a
' failure in the exit trace from re-entering the handler.
ExitFunction:

        On Error Resume Next

        With mobjDiagnostics

            If mobjDiagnostics IsNot Nothing Then

                If mobjDiagnostics.IsTraceOn Then

                    If mobjDiagnostics.LogHookedMsgs Then

                        .AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 1, GalvoTra.genmTraceLineColor.general)

                    End If

                End If

            End If

        End With

        Exit Function

ErrHandler:

        intErrNum = Err.Number : strErrDesc = Err.Description

        If mobjDiagnostics IsNot Nothing Then

            If mobjDiagnostics.IsTraceOn Then

                If mobjDiagnostics.LogHookedMsgs Then

                    mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNum, strErrDesc, 1, GalvoTra.genmTraceLineColor.ErrorColor)

                End If

            End If

        End If

        ' Jumps to the exit path instead of resuming, so after an error the result stays False
        ' unless the removal had already set it to True.
        GoTo ExitFunction

    End Function

    ''' <summary>
    ''' Matches by reference identity with Is and removes only the first wrapper holding that exact
    ''' Workbook object. It also clears that workbook's connection reference.
    ''' </summary>
    Public Function RemoveWorkbook_ByObject(ByVal objExcelWorkbook As Excel.Workbook) As Boolean

        ' 10/29/04

        ' Purpose: Given an actual Workbook object reference, will destruct it, kill any events, and remove it from the collection.


        Dim objWorkbook As CExcelWorkbook
        Dim intCtr As Integer
        Dim intCount As Integer
        Dim intErrNum As Integer
        Dim strErrDesc As String

        On Error GoTo ErrHandler

        RemoveWorkbook_ByObject = False

        ' The count is read once. This holds only because the loop exits as soon as it removes an
        ' item.
        intCount = Me.Count

        For intCtr = 1 To intCount

            ' Returns Nothing for a missing position, and then the property access below fails
            ' into ErrHandler, which resumes at the next statement.
            objWorkbook = CType(ExcelWorkbook(intCtr), CExcelWorkbook)

            If objExcelWorkbook Is objWorkbook.ExcelWorkbook Then

                ' The wrapper is removed first. The parameter still holds the live workbook, so it
                ' can be passed to ClearWorkbookReference afterwards.
                MyBase.RemoveAt(intCtr)

                mobjExcelConnections.ClearWorkbookReference(objExcelWorkbook)

                RemoveWorkbook_ByObject = True

                Exit For

            End If

        Next intCtr

        On Error Resume Next


        objWorkbook = Nothing

        Exit Function

ErrHandler:

        intErrNum = Err.Number : strErrDesc = Err.Description

        If mobjDiagnostics IsNot Nothing Then

            If mobjDiagnostics.IsTraceOn Then

                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.ErrorColor)

            End If

        End If

        ' Resumes after the failing statement, so the loop and the remaining steps go on running.
        Resume Next


    End Function

#End Region

End Class
