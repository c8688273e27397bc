Imports ADODB
Imports GalvoTra

''' <summary>
''' Represents Lookup List.
''' </summary>
<ComClass()>
Public Class CLookupList
    'local variable(s) to hold property value(s)
    Private mobjRecordset As ADODB.Recordset
    Private mobjColumns As CLookupListCols
    Private mstrGUID As String
    Private mvenmListType As genmListType
    Private mstrDescription As String
    Private mstrName As String
    Private mintRowCount As Integer
    'Sort variables
    Private mintColumnIndex As Integer
    Private menmSortMode As genmSortListSortMode
    Private menmSortComparisonType As genmSortListComparisonType
    Private mblnIgnoreSpaces As Boolean
    ''' <summary>
    ''' Returns a Collection of LookupListCol's.
    ''' </summary>
    ''' <returns>CLookupListCols</returns>
    Public ReadOnly Property Columns() As CLookupListCols
        Get
            Columns = mobjColumns
        End Get
    End Property
    ''' <summary>
    ''' Gets/Sets the description of the LookupList object.
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public Property Description() As String
        Get
            Description = mstrDescription
        End Get
        Set(ByVal Value As String)
            mstrDescription = Value
        End Set
    End Property
    ''' <summary>
    ''' Gets (or Sets) the GUID value of the LookupList object.
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public Property GUID() As String
        Get
            GUID = mstrGUID
        End Get
        Set(ByVal Value As String)
            mstrGUID = Value
        End Set
    End Property
    ''' <summary>
    ''' Gets/Sets the ListType.
    ''' </summary>
    ''' <value>genmListType</value>
    ''' <returns>genmListType</returns>
    Public Property ListType() As genmListType
        Get
            ListType = mvenmListType
        End Get
        Set(ByVal Value As genmListType)
            mvenmListType = Value
        End Set
    End Property
    ''' <summary>
    ''' Gets/Sets the LookupList's name.
    ''' </summary>
    ''' <value>string</value>
    ''' <returns>string</returns>
    Public Property Name() As String
        Get
            Name = mstrName
        End Get
        Set(ByVal Value As String)
            mstrName = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the recordcount of the LookupList.
    ''' </summary>
    ''' <returns>Integer.</returns>
    Public ReadOnly Property RowCount() As Integer
        Get
            ' Reports the live recordset's count, not mintRowCount. It is 0 when the recordset is
            ' Nothing or not open (State 1 is adStateOpen).
            Dim lngRecordCount As Integer
            lngRecordCount = 0
            If mobjRecordset IsNot Nothing Then
                If mobjRecordset.State = 1 Then
                    lngRecordCount = mobjRecordset.RecordCount
                End If
            End If
            RowCount = lngRecordCount
        End Get
    End Property
    ''' <summary>
    ''' Gets the LookupList's recordset.
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property RowsRecordset() As ADODB.Recordset
        Get
            RowsRecordset = mobjRecordset
        End Get
    End Property
    ''' <summary>
    ''' Class Initialise method.
    ''' </summary>
    Public Sub New()
        Try
            mobjColumns = New CLookupListCols
            mobjRecordset = New ADODB.Recordset
            ' The GUID is stored as an upper-case string; CopyFromLookupList overwrites it, so a
            ' copy carries the source list's GUID.
            mstrGUID = System.Guid.NewGuid.ToString.ToUpper
            mvenmListType = CType(0, genmListType)
            mintRowCount = 0
            mstrDescription = ""
            mstrName = ""
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Clear's the internal recordset data. Wrapped in On Error Resume Next.
    ''' </summary>
    Public Sub ClearRecordset()
        'Purpose: Erase the Recordset data
        'Process: 1. Check for existing reccordset object and close it.
        '         2. Set Reccordset object to NULL

        On Error GoTo ErrLabel

        ' New always creates a Recordset but does not open it, so Close can raise here; ErrLabel
        ' resumes past it, and the reference is still cleared. Afterwards RowCount is 0 and
        ' lookups find nothing until InitializeRecordset runs again.
        If mobjRecordset Is Nothing = False Then
            'Close the label recordset
            mobjRecordset.Close()

            'Set object to nothing
            mobjRecordset = Nothing

        End If

        On Error Resume Next

        Exit Sub
ErrLabel:

        Resume Next

    End Sub
    ''' <summary>
    ''' Copies an existing LookupList to the instanciated LookupList.
    ''' </summary>
    ''' <param name="objSourceLookupList">Source LookupList</param>
    ''' <returns></returns>
    Public Function CopyFromLookupList(ByVal objSourceLookupList As CLookupList) As Boolean
        Dim objSourceRecordSet As ADODB.Recordset = Nothing
        Dim lngFieldCount As Integer
        Dim lngRowcount As Integer
        Dim lngRowindex As Integer
        Dim lngColindex As Integer
        Dim strValue As String

        On Error GoTo INIT_ERR
        CopyFromLookupList = False
        ' A Nothing source returns False before anything on this list changes.
        If objSourceLookupList Is Nothing = True Then
            'invalid collection class
            Exit Function
        End If
        With objSourceLookupList
            Me.Name = .Name
            Me.Description = .Description
            ' The GUID is copied as well, so source and copy share the same identity.
            Me.GUID = .GUID
            Me.ListType = .ListType
            ' Columns are copied as new CLookupListCol objects, not shared with the source.
            Me.Columns.CopyFromLookupListCols(.Columns)
            objSourceRecordSet = .RowsRecordset

            'now build this recordset
            If objSourceRecordSet Is Nothing = False Then
                With objSourceRecordSet
                    lngFieldCount = .Fields.Count
                    If lngFieldCount > 0 Then
                        ' Moving to the last row and back before reading RecordCount makes the
                        ' count cover every row, and it leaves the cursor on the first row.
                        If .EOF = False Then .MoveLast()
                        If .BOF = False Then .MoveFirst()
                        lngRowcount = .RecordCount
                        'build the fields he reccordset
                        InitializeRecordset(lngFieldCount, lngRowcount)

                        'now add the data
                        For lngRowindex = 1 To lngRowcount
                            ' Each row is reached by moving from the first row, with 1-based rows:
                            ' row 3 is MoveFirst then Move(2). The last row is reached with
                            ' MoveLast.
                            If lngRowindex < lngRowcount Then
                                .MoveFirst()
                                .Move(lngRowindex - 1)
                            Else
                                .MoveLast()
                            End If
                            For lngColindex = 1 To lngFieldCount
                                ' A Null field is skipped, so the copied cell stays Null as well.
                                If IsDBNull(.Fields(lngColindex - 1).Value) = False Then
                                    strValue = CStr(.Fields(lngColindex - 1).Value)
                                    StoreValue(lngRowindex, lngColindex, strValue)
                                End If
                            Next lngColindex
                        Next lngRowindex
                    End If
                End With
            End If
        End With


        ' Reached only when no statement raised; any error exits through INIT_ERR with False.
        CopyFromLookupList = True
        Exit Function
INIT_ERR:
        Exit Function

    End Function
    ''' <summary>
    ''' Loops through the lookup list's internal recordset to find the value asssociated
    ''' with the search criteria. Uses the column name and not the exception name i.e. 
    ''' must used the db column  name.\n\r See above sub for usage.
    ''' </summary>
    ''' <param name="strSearchValue">The exact value to find</param>
    ''' <param name="strColumnNameToSearch">Name of the column to search for the passed value</param>
    ''' <param name="strColumnNameToReturn">Name of the column for which you want to retrieve the value for</param>
    ''' <param name="strReturnValue">Returns the value from the return column for the matching row</param>
    ''' <returns>Boolean indicating whether the operation was successful.</returns>
    Public Function GetLookupValue(ByVal strSearchValue As String, ByVal strColumnNameToSearch As String, ByVal strColumnNameToReturn As String, ByRef strReturnValue As String) As Boolean
        'Purpose: Loop through the lookup list's internal recordset to find the value asssociated
        '         with the search criteria. Uses the column name and not the exception name i.e. must used the db column  name.
        '         See above sub for usage
        'TAKES:   strSearchValue           - The exact value to find
        '         strColumnNameToSearch    -  Name of the column to search for the passed value
        '         strColumnNameToReturn    -  Name of the column for which you want to retrieve the value for
        'RETURNS: strReturnValue           - Returns the value from the return column for the matching row

        Dim strExceptionValue As String       'resturn exception value
        Dim lngSearchColIndex As Integer      'index of search column
        Dim lngReturnColindex As Integer      'index of return column
        Dim blnFound As Boolean

        On Error GoTo INIT_ERR

        GetLookupValue = False
        blnFound = False

        With mobjColumns
            ' A missing search column returns False and leaves strReturnValue untouched.
            If .LookupListColExists(strColumnNameToSearch) = False Then
                Exit Function
            End If
            ' ColumnOrder is a 1-based field position, so the recordset is read with
            ' Fields(ColumnOrder - 1).
            lngSearchColIndex = .GetColumnByName(strColumnNameToSearch).ColumnOrder
            ' A missing return column also returns False, through CleanUp, with strReturnValue
            ' untouched.
            If .LookupListColExists(strColumnNameToReturn) = False Then
                GoTo CleanUp
            End If

            lngReturnColindex = .GetColumnByName(strColumnNameToReturn).ColumnOrder
            strExceptionValue = .GetColumnByName(strColumnNameToReturn).ExceptionValue

        End With

        If mobjRecordset Is Nothing = False Then
            With mobjRecordset
                If .State = 1 Then
                    ' The scan always starts at the first row, whatever the cursor position left
                    ' by earlier calls.
                    If .BOF = False Then .MoveFirst()
                    Do While .EOF = False
                        ' The first row whose text equals strSearchValue wins. With duplicate
                        ' values, the result depends on the current row order, for example after a
                        ' sort.
                        If IsDBNull(.Fields(lngSearchColIndex - 1).Value) = False AndAlso CStr(.Fields(lngSearchColIndex - 1).Value) = strSearchValue Then
                            strReturnValue = CStr(.Fields(lngReturnColindex - 1).Value)
                            blnFound = True
                            Exit Do
                        End If
                        .MoveNext()
                    Loop
                End If
            End With
        End If

        ' No match is not a failure: the return column's ExceptionValue is handed back and the
        ' function still returns True.
        If blnFound = False Then
            strReturnValue = strExceptionValue

        End If

        GetLookupValue = True
CleanUp:
        On Error Resume Next

        Exit Function
INIT_ERR:
        ' Errors inside the scan are resumed past, so a True result does not prove every row was
        ' checked.
        Resume Next

    End Function
    ''' <summary>
    ''' Gets the value by row/column. Assumes passed values are valid.
    ''' </summary>
    ''' <param name="intRow">Requested Row</param>
    ''' <param name="intColumn">Requested Column</param>
    ''' <param name="strReturnValue">Return value from the recordset</param>
    ''' <returns>Boolean indicating success.</returns>
    Public Function GetLookupValueRowColumn(ByVal intRow As Integer, ByVal intColumn As Integer, ByRef strReturnValue As String) As Boolean
        'Purpose: As Above but gets the value by row/column
        'Takes:   intRow        The requested row Number
        '         intColumn     The requested column number
        'Returns:  strReturnValue - return row/column intersection value
        '*************************************************************************

        'Error handler so the sub doesn't abort completely if an error is encountered while
        'looping around the recordset. Resume next then looks at the next record in the recordset
        On Error GoTo GetLookupValueRowColumn_ERR

        GetLookupValueRowColumn = False

        If mobjRecordset Is Nothing = False Then
            With mobjRecordset
                If .State = 1 Then
                    ' Rows and columns are 1-based, and positioning is absolute from the first
                    ' row: row 4, column 2 reads Fields(1) after Move(3).
                    If .BOF = False Then .MoveFirst()
                    ' A row beyond RecordCount reads nothing, leaves strReturnValue unchanged, and
                    ' still returns True.
                    If intRow <= .RecordCount Then
                        .Move(intRow - 1)
                        strReturnValue = CStr(.Fields(intColumn - 1).Value)

                    End If

                End If
            End With
        End If
        ' True is returned whether or not a value was read, because errors are resumed.
        GetLookupValueRowColumn = True
ExitProc:
        Exit Function

GetLookupValueRowColumn_ERR:
        Resume Next

    End Function
    ''' <summary>
    ''' Creates the Lookup List's internal recordset.
    ''' </summary>
    ''' <param name="intColumCount">No of columns</param>
    ''' <param name="intRowCount">No of rows</param>
    Public Sub InitializeRecordset(ByVal intColumCount As Integer, ByVal intRowCount As Integer)
        'Purpose: Initialises all settings for the mobjRecordset object
        'Input:   intColumCount       - No of Columns
        '         intRowCount         - No of records
        'Output:  Sets up the ADO Recordset
        'Process  1. Create Object
        '         2. Add fields in the recordset
        '         3. Initialise its properties
        '         4. Populate it with records

        On Error GoTo INIT_ERR

        ' At least one field is always created.
        If intColumCount < 1 Then
            intColumCount = 1

        End If
        ' A negative row count is treated as an empty list.
        If intRowCount < 0 Then
            intRowCount = 0

        End If

        If mobjRecordset Is Nothing = False Then
            If mobjRecordset.State = 1 Then mobjRecordset.Close()
            mobjRecordset = Nothing

        End If

        'Create Recordset from scratch
        mobjRecordset = New ADODB.Recordset

        'Create Temporary fields
        Do Until mobjRecordset.Fields.Count = intColumCount
            ' Fields must be appended before Open. Each column is text of up to 255 characters.
            ' For example, InitializeRecordset(3, 2) gives FIELD1..FIELD3 with two blank rows.
            mobjRecordset.Fields.Append("FIELD" & mobjRecordset.Fields.Count + 1, DataTypeEnum.adVarChar, 255, FieldAttributeEnum.adFldUnspecified, System.Reflection.Missing.Value)
        Loop

        ' A client cursor with batch-optimistic locking and no source opens the recordset as a
        ' disconnected, in-memory set.
        mobjRecordset.CursorLocation = CursorLocationEnum.adUseClient
        mobjRecordset.LockType = LockTypeEnum.adLockBatchOptimistic
        mobjRecordset.Open(System.Reflection.Missing.Value, System.Reflection.Missing.Value, CursorTypeEnum.adOpenUnspecified, LockTypeEnum.adLockUnspecified, -1)

        ' Each AddNew/Update pair commits one blank row, until RecordCount reaches intRowCount.
        Do Until mobjRecordset.RecordCount = intRowCount
            mobjRecordset.AddNew(System.Reflection.Missing.Value, System.Reflection.Missing.Value)
            mobjRecordset.Update(System.Reflection.Missing.Value, System.Reflection.Missing.Value)
        Loop

        On Error Resume Next
        Exit Sub
INIT_ERR:
        Resume Next

    End Sub
    ''' <summary>
    ''' Sorts the Lookup List using a passed column.
    ''' </summary>
    ''' <param name="strColumnName">Name of the column on which to sort the list</param>
    ''' <param name="lngSortMode">genmSortListSortMode indicating sorted direction</param>
    ''' <param name="lngComparisonType">genmSortListComparisonType indicating sort type</param>
    ''' <param name="blnIgnoreSpaces">True/False sort has to ignore leading spaces</param>
    Public Sub RunQuickSort(ByVal strColumnName As String, ByVal lngSortMode As genmSortListSortMode, ByVal lngComparisonType As genmSortListComparisonType, ByVal blnIgnoreSpaces As Boolean)
        'Purpose: Initialise the sort variables
        'Inputs:  strColumnName        -   Name of the column on which to sort the list
        '         lngSortMode          -   genmSortListSortMode indating sorted direction
        '         lngComparisonType    -   genmSortListComparisonType indicating sort be String/ Date
        '         blnIgnoreSpaces      -   True/False sort has to ignor leading spaces.

        Dim lngCol As Integer
        ' The error number and text are captured only for inspection; the sort carries on after
        ' Resume Next.
        Dim L_intErrNumber As Integer
        Dim L_strErrDescription As String

        On Error GoTo FUNCTION_FAIL

        'loop through the collection of columns and get a match
        For lngCol = 1 To mobjColumns.Count
            ' Names are matched exactly. If no column matches, the list is left in its current
            ' order.
            If mobjColumns.Column(lngCol).ColumnName = strColumnName Then
                ' Stored zero-based, because Fields() is indexed from 0 while columns are counted
                ' from 1.
                mintColumnIndex = lngCol - 1
                Exit For
            End If
        Next lngCol
        If lngCol > mobjColumns.Count Then Exit Sub

        menmSortComparisonType = lngComparisonType
        menmSortMode = lngSortMode
        mblnIgnoreSpaces = blnIgnoreSpaces
        ' Sorts row positions 1 to RecordCount. An empty list gives QuickSort(1, 0), which does
        ' nothing.
        QuickSort(1, mobjRecordset.RecordCount)

        On Error Resume Next
        Exit Sub

FUNCTION_FAIL:
        L_intErrNumber = Err.Number
        L_strErrDescription = Err.Description

        Resume Next
    End Sub
    ''' <summary>
    ''' Sorts the Lookup list.
    ''' </summary>
    ''' <param name="strColumnName">Name of the column on which to sort the list.</param>
    ''' <param name="lngSortMode">genmSortListSortMode indating sorted direction</param>
    ''' <param name="lngComparisonType">genmSortListComparisonType indicating sort be String/ Date</param>
    ''' <param name="blnIgnoreSpaces">True/False sort has to ignor leading spaces.</param>
    ''' <returns>Boolean indicating success</returns>
    Public Function SortRecordSet(ByVal strColumnName As String, ByVal lngSortMode As genmSortListSortMode, ByVal lngComparisonType As genmSortListComparisonType, ByVal blnIgnoreSpaces As Boolean) As Boolean
        'Purpose: Sorts the Recordset
        'Input:   strColumn Name              - Name of the column on which to sort the list
        '         lngSortMode                 - constant - Ascending / Descending
        '         lngComparisonType           - constant - Strings / Dates
        '          blnignorespaces            - true for ignoring spaces

        On Error GoTo FUNCTION_FAIL

        Dim blnProcessOK As Boolean
        Dim lngRows As Integer
        Dim L_intErrNumber As Integer
        Dim L_strErrDescription As String

        blnProcessOK = False

        ' An order list asked to sort on "Item No" is left in its current order and still reports
        ' success.
        If Me.ListType = genmListType.genmListType_OrderList And strColumnName = "Item No" Then
            blnProcessOK = True
            'ignoring sort requests for Items
        ElseIf mobjColumns.LookupListColExists(strColumnName) = True Then
            RunQuickSort(strColumnName, lngSortMode, lngComparisonType, blnIgnoreSpaces)

            blnProcessOK = True

            ' For order lists, field 0 is renumbered 1..n in the new row order, so the first row
            ' gets 1, the second 2, and so on.
            mobjRecordset.MoveFirst()
            For lngRows = 1 To mobjRecordset.RecordCount
                ' For other list types the cursor does not advance and field 0 is never written.
                If Me.ListType = genmListType.genmListType_OrderList Then
                    mobjRecordset.Fields(0).Value = lngRows
                    mobjRecordset.MoveNext()
                End If
            Next lngRows

        End If

        On Error Resume Next
        ' The result is True whenever the sort was attempted, because errors inside it are
        ' resumed.
        SortRecordSet = blnProcessOK
        Exit Function

FUNCTION_FAIL:

        L_intErrNumber = Err.Number
        L_strErrDescription = Err.Description

        Resume Next

    End Function
    ''' <summary>
    ''' Stores the passed value in a specific row/column within the Lookup List's recordset interal implementation.
    ''' </summary>
    ''' <param name="intRow">Row Number</param>
    ''' <param name="intColumn">Column Number</param>
    ''' <param name="strValue">Value to assign to the specified row/column intersection</param>
    Public Sub StoreValue(ByVal intRow As Integer, ByVal intColumn As Integer, ByVal strValue As String)
        'Describe:      Store a value in a cell of the recordset
        'Takes:         intRow            - The row Number
        '               intColumn         - The Column Number
        '               strValue          - The value to assign to the cell
        '*************************************************************************

        On Error GoTo StoreValueERR

        ' Positioning is absolute from the first row with 1-based numbers: row 5 is MoveFirst then
        ' Move(4).
        If mobjRecordset.BOF = False Then
            mobjRecordset.MoveFirst()
        End If

        mobjRecordset.Move(intRow - 1)
        mobjRecordset.Fields(intColumn - 1).Value = strValue
        ' Commits the cell at once. An out-of-range row or column raises, and the error is resumed
        ' past, so the call returns with nothing reported.
        mobjRecordset.Update(System.Reflection.Missing.Value, System.Reflection.Missing.Value)
        Exit Sub
StoreValueERR:
        Resume Next
    End Sub
    ''' <summary>
    ''' Implements the QuickSort algorithm choose a pivot
    ''' </summary>
    ''' <param name="lngLow">Lower index item</param>
    ''' <param name="lngHigh">Higher index item</param>
    ''' <returns>Pivot Index.</returns>
    Private Function ChoosePivot(ByVal lngLow As Integer, ByVal lngHigh As Integer) As Integer
        'Describe:     Implements the QuickSort algortym
        'Choose a pivot
        'Takes:        lngLow                  - Lower index item
        '              lngHigh                 - Higher index Item
        'Returns:      lngPivotindex

        Dim L_intErrNumber As Integer
        Dim L_strErrDescription As String

        On Error GoTo ChoosePivotERR

        'Return value is always a integer
        ChoosePivot = CInt((lngHigh + lngLow) / 2)

        On Error Resume Next
        Exit Function
ChoosePivotERR:
        L_intErrNumber = Err.Number
        L_strErrDescription = Err.Description

        Resume Next
    End Function
    ''' <summary>
    ''' Compares two items based upon the sort constraints of the sort routine.
    ''' </summary>
    ''' <param name="objLeft">Left item to compare</param>
    ''' <param name="objRight">Right item to compare against</param>
    ''' <returns>Integer result of the comparison</returns>
    Private Function Compare(ByVal objLeft As Object, ByVal objRight As Object) As Integer
        ' The results are reversed from the usual convention: -1 means left is greater and 1 means
        ' left is smaller. Partition relies on this sign to decide which rows go before the pivot.
        On Error GoTo FUNCTION_FAIL

        ' Purpose:      Compares two items based upon the sort constraints of the sort routine
        ' Inputs:       objLeft                     - Object Left Compare
        '               objRight                    - Object Right Compare
        ' Returns:      (-1 0 1) -1 if Left > Right, 0 if equal, 1 if Left < Right
        Dim lngCompareResult As Integer
        Dim dblLeft As Double
        Dim dblRight As Double
        Dim dtmLeftDate As Date
        Dim dtmRightDate As Date
        Dim strLeft As String
        Dim strRight As String
        Dim lngCompType As genmSortListComparisonType
        Dim L_intErrNumber As Integer
        Dim L_strErrDescription As String

        ' Trim removes both leading and trailing spaces before any parsing or comparison.
        If mblnIgnoreSpaces = True Then
            strLeft = Trim(objLeft.ToString)
            strRight = Trim(objRight.ToString)
        Else
            strLeft = objLeft.ToString
            strRight = objRight.ToString
        End If

        ' Both parses use the current culture. A failed parse leaves 0 or the default Date, which
        ' the checks below treat as "not a number" or "not a date".
        Double.TryParse(strLeft, dblLeft)
        Double.TryParse(strRight, dblRight)

        Date.TryParse(strLeft, dtmLeftDate)
        Date.TryParse(strRight, dtmRightDate)

        If (menmSortComparisonType = genmSortListComparisonType.genmSortListComparisonType_Auto) Then
            ' In Auto mode the kind is chosen for each pair. Dates win when both sides parse as
            ' dates; numbers are used only when both are non-zero; anything else is compared as
            ' text. A genuine 0 therefore sorts as text.
            If DateTime.Compare(dtmLeftDate, Nothing) <> 0 And DateTime.Compare(dtmRightDate, Nothing) <> 0 Then
                '  This is entered when both values can be read as dates.
                lngCompType = genmSortListComparisonType.genmSortListComparisonType_Date
            ElseIf dblLeft <> 0 And dblRight <> 0 Then
                '  When the values are numeric and not dates the left and right numeric Vars should 
                ' be not equal to 0.
                lngCompType = genmSortListComparisonType.genmSortListComparisonType_Numeric
            Else
                ' When it is neigther dates or numbers the comparison will be a string.
                lngCompType = genmSortListComparisonType.genmSortListComparisonType_String
            End If

        ElseIf (menmSortComparisonType = genmSortListComparisonType.genmSortListComparisonType_Date) Then
            ' Falls back to a string comparison if either the Left or Right date
            ' is blank
            If DateTime.Compare(dtmLeftDate, Nothing) = 0 Or DateTime.Compare(dtmRightDate, Nothing) = 0 Then
                ' In Date mode, a side that is not a date makes this pair compare as text.
                lngCompType = genmSortListComparisonType.genmSortListComparisonType_String
            Else
                lngCompType = genmSortListComparisonType.genmSortListComparisonType_Date
            End If
        ElseIf (menmSortComparisonType = genmSortListComparisonType.genmSortListComparisonType_Numeric) Then
            ' Falls back to a string comparison if the Left or Right number is 0
            If (dblLeft = 0 Or dblRight = 0) Then
                ' In Numeric mode, a 0 on either side makes the pair compare as text. For example,
                ' "0" and "5" compare as strings, while "10" and "9" compare as numbers, giving
                ' -1.
                lngCompType = genmSortListComparisonType.genmSortListComparisonType_String
            Else
                lngCompType = genmSortListComparisonType.genmSortListComparisonType_Numeric
            End If
        Else
            ' If none of the above are true the default value is used
            lngCompType = menmSortComparisonType
        End If

        ' If both Left and Right are equal lngCompareResult = 0
        Select Case lngCompType
            ' For String comparisons lngCompareResult = -1 when Left is greater than Right
            Case genmSortListComparisonType.genmSortListComparisonType_String
                ' Text order compares the strings as they are, so "10" sorts before "9".
                If strLeft = strRight Then
                    lngCompareResult = 0
                ElseIf strLeft > strRight Then
                    lngCompareResult = -1
                ElseIf strLeft < strRight Then
                    lngCompareResult = 1
                End If
                ' For Numeric comparisons lngCompareResult = -1 when Left is greater than Right
            Case genmSortListComparisonType.genmSortListComparisonType_Numeric
                If dblLeft = dblRight Then
                    lngCompareResult = 0
                ElseIf dblLeft > dblRight Then
                    lngCompareResult = -1
                ElseIf dblLeft < dblRight Then
                    lngCompareResult = 1
                End If

                ' For Date comparisons lngCompareResult = -1 when Left is later than Right
            Case genmSortListComparisonType.genmSortListComparisonType_Date
                If DateTime.Compare(dtmLeftDate, dtmRightDate) = 0 Then
                    lngCompareResult = 0
                ElseIf DateTime.Compare(dtmLeftDate, dtmRightDate) > 0 Then
                    lngCompareResult = -1
                ElseIf DateTime.Compare(dtmLeftDate, dtmRightDate) < 0 Then
                    lngCompareResult = 1
                End If

        End Select

        ' If an error was resumed before a result was set, lngCompareResult stays 0 and the pair
        ' counts as equal.
        On Error Resume Next
        Compare = lngCompareResult
        Exit Function

        'handle errors
FUNCTION_FAIL:
        L_intErrNumber = Err.Number
        L_strErrDescription = Err.Description
        Resume Next

    End Function
    ''' <summary>
    ''' Implements the QuickSort algorithm.
    ''' </summary>
    ''' <param name="lngLow">Lower index item to be used in the sort</param>
    ''' <param name="lngHigh">Higher index item to be used in the sort</param>
    ''' <returns>Returns the pivot index</returns>
    Private Function Partition(ByVal lngLow As Integer, ByVal lngHigh As Integer) As Integer
        'Describe:     Implements the QuickSort algorithm
        'Takes:        lngLow                 - Lower index item
        '              lngHigh                - Higher index item
        'Returns:      lngPartition           - Pivot index
        'Process:      Perform the partioning method ( Search in ftslct0 )

        On Error GoTo PartitionERR

        ' Initialize variables for processing
        'Return value is always a integer
        Dim lngPivotIndex As Integer
        Dim lngLastSmaller As Integer
        Dim lngCnt3 As Integer
        Dim lngCheckValue As Long
        Dim objPivotvalue As Object         'Pivot Value
        Dim L_intErrNumber As Integer
        Dim L_strErrDescription As String

        ' Choose a middle point as the pivot
        lngPivotIndex = ChoosePivot(lngLow, lngHigh)

        ' Move the recordset pointer
        mobjRecordset.MoveFirst()
        ' Row positions are 1-based, so Move(n - 1) from the first row lands on row n.
        mobjRecordset.Move(lngPivotIndex - 1)

        ' Pick the middle column value as the pivot
        objPivotvalue = mobjRecordset.Fields(mintColumnIndex).Value

        ' find a pivot point and mark it.
        ' move it to the end of the list temporarily
        Swap(lngPivotIndex, lngHigh)
        ' Rows from lngLow up to lngLastSmaller - 1 always hold rows that belong before the pivot.
        lngLastSmaller = lngLow

        ' Loop from lngLow to lngHigh-1. Here the last value will be pivot value and we dont want compare that
        For lngCnt3 = lngLow To (lngHigh - 1)

            ' Move the recordset pointer
            mobjRecordset.MoveFirst()
            mobjRecordset.Move(lngCnt3 - 1)

            lngCheckValue = Compare(mobjRecordset.Fields(mintColumnIndex).Value, objPivotvalue)
            ' Objects are compared .If enum is in Ascending then checks object value is greater than zero or descending
            ' then object value is less than 0.
            ' If the result is true then swaping is done
            If ((menmSortMode = genmSortListSortMode.genmSortListSortMode_Ascending) And (lngCheckValue > 0)) Or ((menmSortMode = genmSortListSortMode.genmSortListSortMode_Descending) And (lngCheckValue < 0)) Then
                Swap(lngCnt3, lngLastSmaller)
                lngLastSmaller = lngLastSmaller + 1
            End If
        Next lngCnt3

        ' move the pivot into its final position
        Swap(lngLastSmaller, lngHigh)

        On Error Resume Next
        Partition = lngLastSmaller
        Exit Function
PartitionERR:
        L_intErrNumber = Err.Number
        L_strErrDescription = Err.Description

        Resume Next
    End Function
    ''' <summary>
    ''' Implements the QuickSort algorithm.
    ''' </summary>
    ''' <param name="lngLow">Lower index item to be included in the sort</param>
    ''' <param name="lngHigh">Higher index item to be included in the sort</param>
    Private Sub QuickSort(ByVal lngLow As Integer, ByVal lngHigh As Integer)

        'Describe:     Implements the QuickSort algorithm
        'Takes:        lngLow                 - Lower index item
        '              lngHigh                - Highet index item

        On Error GoTo QuickSortERR

        ' Initialize variables for processing
        Dim lngPivotIndex As Integer
        Dim L_intErrNumber As Integer
        Dim L_strErrDescription As String

        'if there's a 0 or 1 element don't do anything
        If (lngLow < lngHigh) Then
            ' partition the section, and the lower half
            lngPivotIndex = Partition(lngLow, lngHigh)

            ' sort the lower section, and the upper section
            QuickSort(lngLow, lngPivotIndex - 1)
            QuickSort(lngPivotIndex + 1, lngHigh)
        End If

        On Error Resume Next
        Exit Sub
QuickSortERR:
        L_intErrNumber = Err.Number
        L_strErrDescription = Err.Description

        Resume Next
    End Sub
    ''' <summary>
    ''' Swaps two indexes 
    ''' </summary>
    ''' <param name="A">Integer position index</param>
    ''' <param name="B">Integer position to swap with</param>
    Private Sub Swap(ByVal A As Integer, ByVal B As Integer)

        On Error GoTo SwapERR

        ' Initialize variables for processing
        Dim lngSwapCnt As Integer
        Dim L_intErrNumber As Integer
        Dim L_strErrDescription As String

        ' Whole rows are exchanged, so every other column moves with the sort key.
        Dim varTempArray() As Object
        Dim varTempARRAY2() As Object
        mobjRecordset.MoveFirst()
        mobjRecordset.Move(A - 1)

        ' The array has Count + 1 slots; only 0 to Count - 1 are used.
        ReDim varTempArray(mobjRecordset.Fields.Count)
        For lngSwapCnt = 0 To mobjRecordset.Fields.Count - 1
            varTempArray(lngSwapCnt) = mobjRecordset.Fields(lngSwapCnt).Value
        Next

        mobjRecordset.MoveFirst()
        mobjRecordset.Move(B - 1)

        ReDim varTempARRAY2(mobjRecordset.Fields.Count)
        For lngSwapCnt = 0 To mobjRecordset.Fields.Count - 1
            varTempARRAY2(lngSwapCnt) = mobjRecordset.Fields(lngSwapCnt).Value
        Next

        ' Row B receives A's values first, then row A receives B's. No explicit Update follows;
        ' ADO commits the edit to the current row when the cursor moves to another row.
        For lngSwapCnt = 0 To mobjRecordset.Fields.Count - 1
            mobjRecordset.Fields(lngSwapCnt).Value = varTempArray(lngSwapCnt)
        Next

        mobjRecordset.MoveFirst()
        mobjRecordset.Move(A - 1)

        For lngSwapCnt = 0 To mobjRecordset.Fields.Count - 1
            mobjRecordset.Fields(lngSwapCnt).Value = varTempARRAY2(lngSwapCnt)
        Next

        On Error Resume Next
        Exit Sub
SwapERR:
        L_intErrNumber = Err.Number
        L_strErrDescription = Err.Description

        Resume Next
    End Sub

End Class
