' Wraps one MSHTML table and keeps a current-cell cursor on it that scripts move by row and
' column. Every Move method goes through MoveToCell, which bounds-checks the target, restores the
' old cell through RestoreOrigCellColors, stores the new cell and position, and calls
' HighlightTableCell to save the cell's original colours and paint it. The cell, its position and
' the two saved colours are shared state that change together. Caption methods render the first
' row as bracketed text, recursing into nested tables through the browser helper. The methods trap
' and trace their own errors and carry on, so callers see default results rather than exceptions.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports EvlaRo
Imports GalvoTra
Imports CyleNo
Imports mshtml

<ComClass()> _
Partial Public Class CHTMLTable
    Implements IDisposable

    '=========================================
    ' CLASS LEVEL VARIABLES
    '=========================================

#Region "CLASS LEVEL VARIABLES"

    '------------------------------------------------------------------------------------------
    ' Primary Object Variables
    '------------------------------------------------------------------------------------------

    Private mobjTable As IHTMLTable                  ' object reference to the target table element

    ''' <summary>
    ''' The highlighted cell the cursor sits on, or Nothing when there is none. It is set by
    ''' MoveToCell and CopyTableHighlight. It must stay set until RestoreOrigCellColors has run,
    ''' because restoring works through this reference.
    ''' </summary>
    Private mobjCurCell As IHTMLTableCell
    ''' <summary>
    ''' Optional tracing sink. Every trace and error call first checks it for Nothing and then
    ''' checks IsTraceOn, so leaving it unset only silences tracing.
    ''' </summary>
    Private mobjDiagnostics As CDiag            ' reference to an outside Diagnostics object
    ''' <summary>
    ''' Supplies first-child lookup, element typing and the row and column totals. The caption
    ''' methods, GetTotalColumns and GetTotalRows call it without a Nothing check, so it must be
    ''' assigned before those are used; otherwise the call errors and the method returns its
    ''' default.
    ''' </summary>
    Private mobjTargetBrowserHelper As CyleNo.CTargetBrowserHelper

    '------------------------------------------------------------------------------------------
    ' Informational Variables
    '------------------------------------------------------------------------------------------

    Private mstrKey As String                   ' identifier key for this instance of a table object
    Private mstrParentBrowserKey As String      ' stores the cbat script's currently targeted browser object identifier key string
    Private mstrParentDocKey As String          ' stores the cbat script's currently targeted browser's document object identifier key string

    ''' <summary>
    ''' Zero-based row and column of mobjCurCell, kept in step with it. The pair (-1, -1) means no
    ''' current cell. It comes from the constructor and ClearCurCell, and the relative moves and
    ''' edge tests all start from it.
    ''' </summary>
    Private mCurCellPos As TABLEPOS

    '------------------------------------------------------------------------------------------
    ' Color Code Storage Variables
    '------------------------------------------------------------------------------------------

    Private mintOrigBkColor As Integer
    ''' <summary>
    ''' Colours read from the current cell's bgColor and borderColor attributes just before
    ''' highlighting, stored as integers by ConvertHTMLColorToInt. A value of -1 means the attribute
    ''' was empty, and it converts back to an empty string on restore.
    ''' </summary>
    Private mintOrigBorderColor As Integer

    ''' <summary>
    ''' Only stored and returned through PositionIndex; nothing in this class reads it.
    ''' </summary>
    Private mintPositionIndex As Integer    ' stores the object's position index in the collection object

#End Region

    '----------------------------------------------------
    ' HTML Table Object Variables
    '----------------------------------------------------

    Private mstrTableHdrCaptions As String          ' String to store the captions of all the cells of the table's "Header Row" (i.e. the first row)

    '----------------------------------------------------
    ' Collection Properties
    '----------------------------------------------------

    Private mintTotColCount As Integer                  ' stores the current total column count for the table
    ''' <summary>
    ''' The stored totals change only through the TotalColCount and TotalRowCount setters;
    ''' GetTotalColumns and GetTotalRows return fresh counts without writing here.
    ''' </summary>
    Private mintTotRowCount As Integer                  ' stores the current total row count for the table

    '----------------------------------------------------
    ' USER-Defined Types
    '----------------------------------------------------

    Public Structure TABLEPOS
        ''' <summary>
        ''' Both members are zero-based DOM indexes, matching rows.item and cells.item. The class
        ''' uses -1 in both to mean no position.
        ''' </summary>
        Dim Row As Integer                              ' stores the default DOM HTML Table Row Index location
        Dim Col As Integer                              ' stores the default DOM HTML Table Column Index location
    End Structure

    '-----------------------------
    ' CLASS LEVEL BOOLEAN VARIABLES
    '-----------------------------

    Private mblnDisposedValue As Boolean                    ' general disposing variable to track if this object has been disposed (true) or not (false)

    '==============================================================
    ' CLASS LEVEL PUBLIC PROPERTIES
    '==============================================================

#Region "CLASS LEVEL PUBLIC PROPERTIES"

    '----------------------------------------------------------------------------------------------------------------------
    ' HTML Table Property Procedures
    '----------------------------------------------------------------------------------------------------------------------

    '--------------------------------------------------------------------------
    ' CurCell - if defined, stores the reference to the target curcell object
    '--------------------------------------------------------------------------

    Public ReadOnly Property CurCell As IHTMLElement
        Get
            ' Returns the live cell object rather than a snapshot, so style changes made through
            ' it show on the page and can be overwritten by the next restore.
            CurCell = mobjCurCell
        End Get
    End Property

    '---------------------------------------------------------------------------------------------
    ' CurCellPos - carries the row and column associated with the curcell
    '---------------------------------------------------------------------------------------------

    Public ReadOnly Property CurCellPos As TABLEPOS
        Get
            ' A structure is returned by value, so callers get a copy; changing its Row or Col
            ' does not move the cursor.
            CurCellPos.Row = mCurCellPos.Row
            CurCellPos.Col = mCurCellPos.Col
        End Get
    End Property

    '-------------------------------------------------------------------
    ' Diagnostics - sets a refef to an outside Diagnostics object
    '-------------------------------------------------------------------

    Public Property Diagnostics As CDiag
        Get
            ' Shared into every method's error handler; it can be swapped at any time, and later
            ' traces go to the new object.
            Diagnostics = mobjDiagnostics
        End Get
        Set(value As CDiag)
            mobjDiagnostics = value
        End Set
    End Property

    '---------------------------------------------------------------------
    ' key - read/write variable for setting the instance identifier key
    '---------------------------------------------------------------------

    Public Property Key As String
        Get
            ' Identifier for callers only; no method in this class reads it.
            Key = mstrKey
        End Get
        Set(ByVal Value As String)
            mstrKey = Value
        End Set
    End Property

    '------------------------------------------------------------------------
    ' OrigBackColor - returns the integer for the current cell's original BackColor
    '------------------------------------------------------------------------

    Public ReadOnly Property OrigBkColor As Integer
        Get
            ' Lets CopyTableHighlight hand the saved original colour to another wrapper of the
            ' same table, so whichever wrapper restores the cell puts back the pre-highlight
            ' colour.
            OrigBkColor = mintOrigBkColor
        End Get
    End Property


    '---------------------------------------------------------------------
    ' ParentBrowserKey - read/write variable for setting the instance parent browser identifier key string
    '---------------------------------------------------------------------

    Public Property ParentBrowserKey As String
        Get
            ParentBrowserKey = mstrParentBrowserKey
        End Get
        Set(ByVal Value As String)
            mstrParentBrowserKey = Value
        End Set
    End Property

    '-----------------------------------------------------------------------------------------------------
    ' ParentDocKey - sets the identifer key that stores the target browser's document object
    '-----------------------------------------------------------------------------------------------------

    Public Property ParentDocKey As String
        Get
            ParentDocKey = mstrParentDocKey
        End Get
        Set(ByVal Value As String)
            mstrParentDocKey = Value
        End Set
    End Property

    '-----------------------------------------------------------------------------------
    ' PositionIndex - read/write variable for storing the object's position in the collection object
    '-----------------------------------------------------------------------------------

    Public Property PositionIndex As Integer
        Get
            PositionIndex = mintPositionIndex
        End Get
        Set(ByVal Value As Integer)
            mintPositionIndex = Value
        End Set
    End Property

    '-------------------------------------------------------------------
    ' Table - sets the reference to the actual HTML Table object
    '-------------------------------------------------------------------

    Public Property Table As IHTMLTable
        Get
            Table = mobjTable
        End Get
        Set(ByVal Value As IHTMLTable)

            ' reset the curcell to nothing as the user has changed the table

            If Not (Value Is mobjTable) Then
                ' Only a different table drops the current cell reference. Re-assigning the same
                ' table keeps the current cell and its highlight. A different table first restores
                ' the old cell's colours and resets the stored position.
                ClearCurCell()
                mobjTable = Value
                mobjCurCell = Nothing
            End If

        End Set
    End Property

    '-----------------------------------------------------------------------------------------------
    ' TableHdrCaptions - sets the string that stores the Column Captions of the table's first row
    '-----------------------------------------------------------------------------------------------

    Public Property TableHdrCaptions As String
        Get
            TableHdrCaptions = mstrTableHdrCaptions
        End Get
        Set(ByVal Value As String)
            ' The caption functions return their strings but do not write this field, so a caller
            ' has to store the result here itself.
            mstrTableHdrCaptions = Value
        End Set
    End Property


    Public Property TargetBrowserHelper As CTargetBrowserHelper
        Get
            ' Must be set before any caption or total-count call, since those reach it without
            ' checking for Nothing.
            TargetBrowserHelper = mobjTargetBrowserHelper
        End Get
        Set(ByVal Value As CTargetBrowserHelper)
            mobjTargetBrowserHelper = Value
        End Set
    End Property


    '-------------------------------------------------------------------
    ' TotalColCount - sets the current total column count for the table
    '-------------------------------------------------------------------

    Public Property TotalColCount As Integer
        Get
            TotalColCount = mintTotColCount
        End Get
        Set(ByVal Value As Integer)
            mintTotColCount = value
        End Set
    End Property

    '-------------------------------------------------------------------
    ' TotalRowCount - sets the current total row count for the table
    '-------------------------------------------------------------------

    Public Property TotalRowCount As Integer
        Get
            TotalRowCount = mintTotRowCount
        End Get
        Set(ByVal Value As Integer)
            mintTotRowCount = value
        End Set
    End Property

#End Region

    '================================================
    ' CLASS CONSTRUCTORS & DESTRUCTORS
    '================================================

#Region "CLASS CONSTRUCTORS & DESTRUCTORS"

    '--------------------------------------------------------------------------------------------
    ' INITIALIZE class level constants, enumeration variables and object variables
    '--------------------------------------------------------------------------------------------
    Public Sub New()

        ' The Try has an empty Catch, so a failure here leaves the defaults partly set without any
        ' report.
        Try

            '--------------------------------------------------------------------------
            ' Class Level Variable Default Initialization
            '--------------------------------------------------------------------------

            '---------------------------------
            ' Current Cell Position Variables
            '---------------------------------

            With mCurCellPos
                ' Starting at (-1, -1) makes the relative moves fail until an absolute MoveToCell
                ' places the cursor; MoveDown(1) from here targets row 0, column -1 and returns
                ' False.
                .Row = -1
                .Col = -1
            End With

            '-------------------------------
            ' Set Key & Misc String Defaults
            '-------------------------------

            mstrKey = ""
            ' Keys start as empty strings rather than Nothing, so callers can compare them without
            ' a null check.
            mstrParentBrowserKey = ""
            mstrParentDocKey = ""

        Catch ex As Exception

        End Try

    End Sub

    '------------------------------------------------------------------------------------------
    ' DISPOSE (i.e. Terminate Event) - free all remaining objects in the class object model
    '------------------------------------------------------------------------------------------
    Protected Overridable Sub Dispose(ByVal blnDisposing As Boolean)

        ' Errors during cleanup jump to the handler, are traced, and then execution resumes at the
        ' next statement, so disposal always reaches the end and sets the flag.
        On Error GoTo ErrorHandler

        ' Check for and remove references to resource-intensive objects and flag disposed

        If Not mblnDisposedValue Then

            '--------------------------------------------------------------------------
            ' 1) Utilize blnDisposing to Determine How This Method Was Called
            '--------------------------------------------------------------------------

            If Not mobjDiagnostics Is Nothing Then
                ' The trace tells apart an explicit Dispose(True) from a call with False; the
                ' cleanup below is the same in both cases.
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
                    If blnDisposing Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "blnDisposing = True -> Explicitly called programmatically")
                    Else
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "blnDisposing = False -> Called by Garbage Collection via Finalize() method")
                    End If
                End If
            End If

            '--------------------------------------------
            ' 2) Reset Object Variables = Nothing
            '--------------------------------------------

            mobjTable = Nothing                             ' release the table object
            ' Only references are dropped here; any highlight colours already written to the page
            ' stay as they are, because restoring them is ClearCurCell's job.
            mobjCurCell = Nothing                           ' release the curcell object

            mobjTargetBrowserHelper = Nothing

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
                End If
            End If

            ' Diagnostics is released last so that the exit trace just above can still be written.
            mobjDiagnostics = Nothing                       ' release the diagnostics object

        End If

        ' The flag is set outside the If, so a second Dispose call skips all the cleanup.
        mblnDisposedValue = True
        On Error Resume Next

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        ' Resume Next goes back to the statement after the one that failed. The rest of the method
        ' still runs and leaves through its normal exit, so no error reaches the caller.
        Resume Next
    End Sub

    '------------------------------------------------------------------------------------------
    ' Visual Studio-Modified "Dispose" sub to handle inheritance
    '------------------------------------------------------------------------------------------
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dispose(True) releases the references, and SuppressFinalize then keeps the garbage
        ' collector from running finalisation on an object that is already cleaned up.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

    '==============================
    ' CLASS LEVEL PUBLIC METHODS
    '==============================

#Region "CLASS LEVEL PUBLIC METHODS"

    '==============================================================
    ' HTML Table Element Methods (alphabetically sorted)
    '==============================================================

    '----------------------------------------------------------
    ' ClearCurCell - functions to clear the current cell
    '----------------------------------------------------------

    Public Sub ClearCurCell()

        ' Clears the cursor in order: first the page colours are put back, then the stored state
        ' is reset.
        On Error GoTo ErrorHandler

        If Not mobjCurCell Is Nothing Then
            ' This must run while mobjCurCell still refers to the old cell, because
            ' RestoreOrigCellColors and the child recolouring both work only through that field.
            RestoreOrigCellColors()
        End If

        mobjCurCell = Nothing
        ' Back to the (-1, -1) marker for no position, which the relative moves and edge tests
        ' start from.
        mCurCellPos.Row = -1
        mCurCellPos.Col = -1
        ' Assigning Nothing to an Integer stores 0.
        mintOrigBkColor = Nothing
        mintOrigBorderColor = Nothing

        On Error Resume Next

        Exit Sub

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Sub

    '----------------------------------------------------------------------------
    ' ConvertHTMLColorToInt - function to convert colors to integer equivilents
    '----------------------------------------------------------------------------

    Public Function ConvertHTMLColorToInt(ByVal strHTMLColor As String) As Integer

        Dim strVBColorCode As String

        On Error GoTo ErrorHandler

        ' Does not process empty colors (i.e. default value)

        If strHTMLColor = "" Then
            ' An empty attribute is recorded as -1. ConvertIntToHTMLColor turns any negative value
            ' back into an empty string, so on restore a cell that had no colour attribute gets an
            ' empty one again.
            ConvertHTMLColorToInt = -1
            Exit Function
        End If

        ' process HTML Color Code (#RGB) to Integer equivalent

        strVBColorCode = "&H" & Mid(strHTMLColor, 2, 2) & Mid(strHTMLColor, 4, 2) & Mid(strHTMLColor, 6, 2)
        ' The first character is skipped without checking it for "#", and the next six become a VB
        ' hex literal. For example, "#ffff00" becomes "&Hffff00", which CInt turns into 16776960.
        ConvertHTMLColorToInt = CInt(strVBColorCode)

        On Error Resume Next

        Exit Function

' If the text after the first character does not give valid hex digits, CInt raises an error. The
' error is traced, Resume Next carries on to the exit, and the function returns its default of 0.
ErrorHandler:

        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Function

    '------------------------------------------------------------------------------------
    ' ConvertIntToHTMLColor - function to convert from integer to equivilent HTML color
    '------------------------------------------------------------------------------------

    Public Function ConvertIntToHTMLColor(ByVal intRGBColor As Integer) As String

        On Error GoTo ErrorHandler

        If intRGBColor >= 0 Then
            ' Hex drops leading zeros, so the value is left-padded with six zeros and the last six
            ' characters are kept. For example, 255 gives "FF", then "000000FF", then "0000FF",
            ' and the result is "#0000FF". Letters come out uppercase, so a colour read as
            ' "#ffff00" is written back as "#FFFF00".
            ConvertIntToHTMLColor = "#" & Right("000000" & Hex(intRGBColor), 6)

        Else
            ' A negative value, in practice the -1 marker for "was empty", produces an empty
            ' string, so the attribute is written back empty.
            ConvertIntToHTMLColor = ""

        End If

        On Error Resume Next

        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Function

    '----------------------------------------------------------------------------
    ' CopyTableHighlight - copies current cell and forecolor info from table to
    '                      table
    '----------------------------------------------------------------------------

    Public Sub CopyTableHighlight(ByRef objSourceTable As CHTMLTable)

        ' Makes this wrapper adopt another wrapper's cursor on the same table without repainting.
        ' The shared cell already carries the highlight, so only the cell, its position and the
        ' saved original colours are copied.
        On Error GoTo ErrorHandler

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
            End If
        End If

        If objSourceTable Is Nothing Then
        ElseIf Not objSourceTable Is Nothing Then
            ' The copy happens only when both wrappers refer to the same table object and the
            ' source has a current cell; otherwise this instance is left unchanged.
            If objSourceTable.Table Is mobjTable Then
                If Not objSourceTable.CurCell Is Nothing Then

                    ' If this wrapper was highlighting a different cell, that cell's colours are
                    ' restored first. When both wrappers already hold the same cell, the restore
                    ' is skipped, so the highlight is not wiped before it is adopted.
                    If Not mobjCurCell Is Nothing AndAlso Not (mobjCurCell Is objSourceTable.CurCell) Then
                        RestoreOrigCellColors()
                    End If
                    ' The position is copied together with the cell, keeping mobjCurCell and
                    ' mCurCellPos in step.
                    mobjCurCell = objSourceTable.CurCell
                    mCurCellPos.Row = objSourceTable.CurCellPos.Row
                    mCurCellPos.Col = objSourceTable.CurCellPos.Col
                    mintOrigBkColor = objSourceTable.OrigBkColor
                    ' The source's private field can be read directly because both objects are of
                    ' this class; no public property exposes the border colour.
                    mintOrigBorderColor = objSourceTable.mintOrigBorderColor

                End If
            End If
        End If

        On Error Resume Next

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
            End If
        End If

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Sub

    '----------------------------------------------------------
    ' CurCellIsInFirstCol - returns true if the current cell is in the first column
    '----------------------------------------------------------

    Public Function CurCellIsInFirstCol() As Boolean

        On Error GoTo ErrorHandler

        ' This test and the other first-row and first-column tests compare only the stored
        ' position and never touch the table, so with no current cell, at (-1, -1), they return
        ' False.
        CurCellIsInFirstCol = False

        If mCurCellPos.Col = 0 Then
            CurCellIsInFirstCol = True
        End If

        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Function

    '----------------------------------------------------------
    ' CurCellIsinFirstRow - returns true if the current cell is in the 1st row
    '----------------------------------------------------------

    Public Function CurCellIsInFirstRow() As Boolean

        On Error GoTo ErrorHandler

        CurCellIsInFirstRow = False

        If mCurCellPos.Row = 0 Then
            CurCellIsInFirstRow = True
        End If

        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Function

    '----------------------------------------------------------
    ' CurCellIsInFirstRowFirstCol - returns true if the current cell is in the
    '                               the first row and first col
    '----------------------------------------------------------

    Public Function CurCellIsInFirstRowFirstCol() As Boolean

        On Error GoTo ErrorHandler

        CurCellIsInFirstRowFirstCol = False

        If mCurCellPos.Row = 0 And mCurCellPos.Col = 0 Then
            CurCellIsInFirstRowFirstCol = True
        End If

        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Function

    '----------------------------------------------------------
    ' CurCellIsInFirstRowLastCol - returns true if the current cell is in the
    '                              the first row and last col
    '----------------------------------------------------------

    Public Function CurCellIsInFirstRowLastCol() As Boolean

        On Error GoTo ErrorHandler

        CurCellIsInFirstRowLastCol = False

        ' The last column is taken from row 0's own cell count. For example, if the first row has
        ' 4 cells, the test holds when Col is 3.
        If mCurCellPos.Row = 0 And mCurCellPos.Col = CType(mobjTable.rows.item(mCurCellPos.Row), IHTMLTableRow).cells.length - 1 Then
            CurCellIsInFirstRowLastCol = True
        End If

        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Function

    '----------------------------------------------------------
    ' CurCellIsInLastCol - returns true if the current cell is in the last column
    '----------------------------------------------------------

    Public Function CurCellIsInLastCol() As Boolean

        On Error GoTo ErrorHandler

        CurCellIsInLastCol = False

        ' The last column is measured on the current row, so rows of different lengths give
        ' different answers: in a row of 2 cells Col 1 is last, while in a row of 5 cells it is
        ' not.
        If mCurCellPos.Col = CType(mobjTable.rows.item(mCurCellPos.Row), IHTMLTableRow).cells.length - 1 Then
            CurCellIsInLastCol = True
        End If

        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Function

    '----------------------------------------------------------
    ' CurCellIsinLastRow - returns true if the current cell is in the last row
    '----------------------------------------------------------

    Public Function CurCellIsInLastRow() As Boolean

        On Error GoTo ErrorHandler

        CurCellIsInLastRow = False

        ' Compared with the table's total row count; in a 10-row table, Row 9 is the last row.
        If mCurCellPos.Row = mobjTable.rows.length - 1 Then
            CurCellIsInLastRow = True
        End If

        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Function

    '----------------------------------------------------------
    ' CurCellIsInLastRowFirstCol - returns true if the current cell is in the
    '                              the last row and first col
    '----------------------------------------------------------

    Public Function CurCellIsInLastRowFirstCol() As Boolean

        On Error GoTo ErrorHandler

        CurCellIsInLastRowFirstCol = False

        ' Both conditions are evaluated, since And in VB does not short-circuit; it is the last
        ' row (rows.length - 1) together with column 0.
        If mCurCellPos.Row = mobjTable.rows.length - 1 And mCurCellPos.Col = 0 Then
            CurCellIsInLastRowFirstCol = True
        End If

        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Function

    '----------------------------------------------------------
    ' CurCellIsInLastRowLastCol - returns true if the current cell is in the
    '                                      the last row and last col
    '----------------------------------------------------------

    Public Function CurCellIsInLastRowLastCol() As Boolean

        On Error GoTo ErrorHandler

        CurCellIsInLastRowLastCol = False

        ' Combines the last-row test with the last-column test on that same row. For example, in a
        ' 3-row table whose last row has 2 cells, the position must be (2, 1).
        If mCurCellPos.Row = mobjTable.rows.length - 1 And mCurCellPos.Col = CType(mobjTable.rows.item(mCurCellPos.Row), IHTMLTableRow).cells.length - 1 Then
            CurCellIsInLastRowLastCol = True
        End If

        On Error Resume Next
        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Function

    '----------------------------------------------------------
    ' GetCell - returns an object reference to the cell located
    '           at intRow and intCol
    '           -> 0 based positioning
    '----------------------------------------------------------

    Public Function GetCell(ByVal intRow As Integer, ByVal intCol As Integer) As IHTMLElement

        Dim objRowColl As IHTMLElementCollection = Nothing
        Dim objRow As IHTMLTableRow = Nothing

        On Error GoTo ErrorHandler

        ' A read-only lookup: unlike MoveToCell it leaves the cursor and colours untouched. Any
        ' index out of range returns Nothing.
        GetCell = Nothing
        objRowColl = mobjTable.rows
        If Not objRowColl Is Nothing Then
            ' The row index must lie between 0 and rows.length - 1. For example, with 3 rows,
            ' index 3 fails and the result stays Nothing.
            If intRow >= 0 And intRow <= objRowColl.length - 1 Then
                objRow = objRowColl.item(intRow)
                ' The column bound comes from this row's own cell count, so the same column index
                ' can be valid on one row and out of range on another.
                If intCol >= 0 And intCol <= objRow.cells.length - 1 Then
                    GetCell = objRow.cells.item(intCol)
                End If
            End If
        End If

        On Error Resume Next

        ' Local references are released after On Error Resume Next, so a failure while releasing
        ' cannot jump back into the handler.
        objRow = Nothing
        objRowColl = Nothing

        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Function

    '***************************************************************************
    '* GetColCaptions_Bef_V5_4_3
    '*
    '*   This function collects the header captions in all columns of the first
    '*   row of the table and returns them as a single string.
    '*
    '*   The implementation is done simply by looping through the columns of the
    '*   first row without any subtable checking logic.
    '***************************************************************************
    Public Function GetColCaptions_Bef_V5_4_3() As String

        Dim objRowColl As IHTMLElementCollection = Nothing
        Dim objRow As IHTMLTableRow = Nothing
        Dim strColCaption As String = String.Empty

        On Error GoTo ErrorHandler

        ' Returns an empty string when there is no table or no rows. Each cell contributes its
        ' whole innerText, with no special handling for nested content.
        GetColCaptions_Bef_V5_4_3 = ""

        If mobjTable Is Nothing Then Exit Function

        objRowColl = mobjTable.rows
        If Not objRowColl Is Nothing Then
            If objRowColl.length >= 1 Then

                ' The first row is treated as the header; the other rows are never read.
                objRow = objRowColl.item(0)

                For Each objCell As IHTMLElement In objRow.cells
                    ' Each caption is wrapped in brackets and followed by a semicolon. For
                    ' example, cells "Name" and "Age" build "[Name];[Age];".
                    strColCaption = strColCaption & "[" + objCell.innerText + "];"
                Next

                ' Drops the trailing semicolon, so "[Name];[Age];" becomes "[Name];[Age]".
                strColCaption = Left(strColCaption, Len(strColCaption) - 1)
                GetColCaptions_Bef_V5_4_3 = strColCaption

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Completed looping through FIRST Row's Column Headers and retrieved the Header Captions. > strTableHdrCaptions='" & strColCaption & "'")
                    End If
                End If
            End If
        End If

        On Error Resume Next

        objRow = Nothing
        objRowColl = Nothing

        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Function

    '----------------------------------------------------------------------------
    ' GetColCaptions_IncludeSubTables - function to retrieve the column header captions
    '   from the table's first row while also handling for possible subtables, whose
    '   captions are collected by GetSubTablesColumnCaptions()
    ' ---------------------------------------------------------------------------------------
    Public Function GetColCaptions_IncludeSubTables() As String

        Dim objRowColl As IHTMLElementCollection = Nothing
        Dim objRow As IHTMLTableRow = Nothing
        Dim objChildElem As IHTMLElement = Nothing
        Dim strColCaption As String = String.Empty
        Dim strChildElem As String = String.Empty

        On Error GoTo ErrorHandler

        GetColCaptions_IncludeSubTables = ""

        ' With no table the result stays empty; the helper is not called.
        If mobjTable Is Nothing Then Exit Function

        objRowColl = mobjTable.rows

        ' sanity checks for whether the table has valid rows to be copied or not

        If Not objRowColl Is Nothing Then
            If objRowColl.length >= 1 Then

                ' NOTE: the first row is assumed to be a header row

                objRow = objRowColl.item(0)

                ' Loop through each cell of the header row

                For Each objCell As IHTMLElement In objRow.cells

                    ' Determine if the cell contains a subtable or subrow(s)

                    If CType(objCell.children, IHTMLElementCollection).length = 0 Then

                        ' the current cell in the row being processed has no children

                        strColCaption = strColCaption & "[" + objCell.innerText + "];"

                    Else
                        ' The cell has child elements, so the helper picks the first one to decide
                        ' how the caption is taken. Only that first child is inspected.
                        objChildElem = mobjTargetBrowserHelper.GetFirstChildElem(objCell)

                        If objChildElem Is Nothing Then
                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "There were no elements returned as the first child.")
                                End If
                            End If

                            ' If the helper finds no first child, the cell's own text is used
                            ' instead, the same as for a cell with no children.
                            strChildElem = objCell.innerText

                        Else

                            strChildElem = ""

                            ' Determine if the first child element formats text or is a text element

                            If mobjTargetBrowserHelper.ElemFormatsText(objChildElem) Or mobjTargetBrowserHelper.GetHTMLElemType(objChildElem) = genmHtmlElemType.PDHTE_TEXT Then

                                ' Or in VB evaluates both helper calls even when the first is
                                ' True. For text or text-formatting children, the child's
                                ' innerText is the caption.
                                strChildElem = objChildElem.innerText

                                ' This covers an anchor child with no text of its own. Its
                                ' parent's text is used instead, but only when that parent is a TD
                                ' or TH cell; otherwise the caption stays empty.
                                If mobjTargetBrowserHelper.GetHTMLElemType(objChildElem) = genmHtmlElemType.PDHTE_ANCHOR And objChildElem.innerText = "" Then

                                    ' Test to see if the current child's parent element is a (td) or (th) table cell.
                                    ' If so, use the parent cell's innerText for the strChildElem variable.

                                    If objChildElem.parentElement IsNot Nothing Then
                                        If objChildElem.parentElement.tagName = "TD" Or objChildElem.parentElement.tagName = "TH" Then
                                            strChildElem = objChildElem.parentElement.innerText
                                        End If
                                    End If

                                End If

                            ElseIf mobjTargetBrowserHelper.GetHTMLElemType(objChildElem) = genmHtmlElemType.PDHTE_TABLE Then
                                ' With Option Strict Off, the element is converted to IHTMLTable
                                ' when assigned. Its header row is then rendered inside braces by
                                ' GetSubTablesColumnCaptions.
                                Dim objTable As IHTMLTable = objChildElem

                                strChildElem = GetSubTablesColumnCaptions(objTable)

                                ' End of if-then-else code block for testing whether the first child elem has contains text
                            Else
                                ' Any other kind of first child gives an empty caption, which
                                ' still takes up a slot as "[]" so the column positions stay
                                ' aligned.
                                strChildElem = ""
                            End If

                            ' End of if-then-else code block for testing whether the parent column cell's list of children contains no children at all
                            ' (i.e. text containing column cells), or to continue with looking for children elements w/in the column cell
                        End If
                        ' Worked example: a header row with "Id" and a cell holding a nested table
                        ' whose first row is "X" and "Y" produces "[Id];[{[X];[Y]}];" before
                        ' trimming.
                        strColCaption = strColCaption & "[" + strChildElem + "];"
                    End If
                Next

                ' Remove the last semicolon (;) character in the string

                strColCaption = Left(strColCaption, Len(strColCaption) - 1)
                ' The last semicolon has already been trimmed, so the example above returns
                ' "[Id];[{[X];[Y]}]".
                GetColCaptions_IncludeSubTables = strColCaption

            End If
        End If

        On Error Resume Next

        objChildElem = Nothing
        objRow = Nothing
        objRowColl = Nothing

        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Function

    '----------------------------------------------------------
    ' GetTablePos - returns a structure containing the row & col of objTargetCell
    '----------------------------------------------------------

    Public Function GetTablePos(ByRef objTargetCell As IHTMLTableCell) As TABLEPOS

        On Error GoTo ErrorHandler

        ' If the target is Nothing, or is not found in this table, the function returns the
        ' structure's default, with Row and Col both 0.
        If objTargetCell Is Nothing Then Exit Function

        ' The counters start at -1 and are incremented before each comparison, so the first row
        ' and the first cell compare as index 0.
        Dim intCurRow As Integer = -1                                           ' must start off with -1 for locating row table index position purposes
        Dim intCurCol As Integer

        If Not mobjTable.rows Is Nothing Then
            For Each objRow As IHTMLTableRow In mobjTable.rows
                With GetTablePos
                    intCurRow = intCurRow + 1                                       ' increment the row count
                    intCurCol = -1                                                  ' reset the col count to -1 (i.e. starts off with -1 for locating Col index position sanity testing purposes)

                    ' find the col

                    For Each objCell As IHTMLTableCell In objRow.cells
                        intCurCol = intCurCol + 1
                        ' Is compares object identity, so the cell must be the same DOM element
                        ' object as one held in the table's rows.
                        If objCell Is objTargetCell Then
                            .Row = intCurRow
                            .Col = intCurCol

                            ' Returning at the first match keeps the indexes of the matching cell;
                            ' later rows are not scanned.
                            Exit Function                                           ' exit function when the target cell is found

                        End If
                    Next objCell
                End With
            Next objRow
        End If

        On Error Resume Next

        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Function

    '----------------------------------------------------------------
    ' GetTotalColumns - returns the total number of table columns as
    '                   determined by the target browser helper, using
    '                   intRowBase as the base row
    '----------------------------------------------------------------

    Public Function GetTotalColumns(Optional ByVal intRowBase As Integer = 0) As Integer

        ' The count is worked out entirely by the browser helper from this table, starting at the
        ' given base row (row 0 by default); nothing is stored here.
        On Error GoTo ErrorHandler

        ' obtain the total number of table columns from the target browser helper, starting at the base row

        GetTotalColumns = mobjTargetBrowserHelper.GetTotalTableColumns(mobjTable, intRowBase)

        On Error Resume Next

        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Function

    '---------------------------------------------------------------------------------
    ' GetTotalRows - returns the total number of rows in the table
    '---------------------------------------------------------------------------------

    Public Function GetTotalRows() As Integer

        On Error GoTo ErrorHandler

        ' Delegates to the helper and does not update mintTotRowCount.
        GetTotalRows = mobjTargetBrowserHelper.GetTotalTableRows(mobjTable)

        On Error Resume Next

        Exit Function

ErrorHandler:

        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Function

    '----------------------------------------------------------
    ' MoveDown - moves the cell aimer X number of rows down
    '----------------------------------------------------------

    Public Function MoveDown(ByVal intNumOfCellsToMove As Integer) As Boolean

        On Error GoTo ErrorHandler

        MoveDown = False
        ' This is a relative move from the stored position, and a negative count moves up. For
        ' example, from (2, 1), MoveDown(3) asks MoveToCell for (5, 1) and returns False if the
        ' table has 5 rows or fewer.
        MoveDown = MoveToCell(mCurCellPos.Row + intNumOfCellsToMove, mCurCellPos.Col)

        On Error Resume Next

        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Function

    '----------------------------------------------------------
    ' MoveLeft - moves the pointer to the left X number of columns
    '----------------------------------------------------------

    Public Function MoveLeft(ByVal intNumOfCellsToMove As Integer) As Boolean

        On Error GoTo ErrorHandler

        MoveLeft = False
        ' Subtracts from the column. For example, from (0, 2), MoveLeft(3) targets column -1,
        ' which MoveToCell rejects, so the cursor and highlight stay put.
        MoveLeft = MoveToCell(mCurCellPos.Row, mCurCellPos.Col - intNumOfCellsToMove)

        On Error Resume Next

        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Function

    '----------------------------------------------------------
    ' MoveRight - moves the pointer X number of columns to the
    '             right
    '----------------------------------------------------------

    Public Function MoveRight(ByVal intNumOfCellsToMove As Integer) As Boolean

        On Error GoTo ErrorHandler

        MoveRight = False
        ' Adds to the column. Whether the result fits is judged against the current row's cell
        ' count, so the same move can succeed on a long row and fail on a short one.
        MoveRight = MoveToCell(mCurCellPos.Row, mCurCellPos.Col + intNumOfCellsToMove)

        On Error Resume Next

        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Function

    '--------------------------------------------------------------------------
    ' MoveToCell - moves current cell aimer to row,col location specified
    '--------------------------------------------------------------------------

    Public Function MoveToCell(ByVal intRow As Integer, ByVal intCol As Integer) As Boolean

        Dim objRowColl As IHTMLElementCollection = Nothing
        Dim objRow As IHTMLTableRow = Nothing

        On Error GoTo ErrorHandler

        MoveToCell = False
        ' The one place where the cursor moves to a new row and column. If mobjTable is Nothing,
        ' the error is traced and the function returns False.
        objRowColl = mobjTable.rows
        If Not objRowColl Is Nothing Then
            ' Everything is validated before any state changes. A rejected target leaves the old
            ' cell highlighted and its saved colours intact, and the function returns False.
            If intRow >= 0 And intRow <= objRowColl.length - 1 Then
                objRow = objRowColl.item(intRow)
                ' Columns are checked against this row's own cells. For example, target (1, 3)
                ' fails if row 1 has only 3 cells.
                If intCol >= 0 And intCol <= objRow.cells.length - 1 Then

                    ' first restore the original cell's colors
                    If Not mobjCurCell Is Nothing Then
                        ' The old cell must be restored before mobjCurCell is replaced; after the
                        ' swap its saved colours would be lost and its highlight would stay on the
                        ' page.
                        RestoreOrigCellColors()
                    End If

                    ' now, retrieve the new cell object
                    mobjCurCell = objRow.cells.item(intCol)

                    ' The position is stored together with the new cell, so the relative moves and
                    ' edge tests see the new location.
                    mCurCellPos.Row = intRow
                    mCurCellPos.Col = intCol
                    MoveToCell = True

                    ' This runs only after mobjCurCell points at the new cell, because the
                    ' highlighting code reads and paints that field, and it saves the new cell's
                    ' original colours before painting.
                    HighlightTableCell()
                End If
            End If
        End If

        On Error Resume Next

        objRow = Nothing
        objRowColl = Nothing

        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Function

    '----------------------------------------------------------------------------------------
    ' HighlightTableCell - function to highlight the Table's current HTML cell object
    '----------------------------------------------------------------------------------------

    Private Sub HighlightTableCell()

        ' Paints the current cell in three layers: the bgColor and borderColor attributes, the
        ' inline style, and the foreground of its direct children through
        ' HighlightTableCellChildren. Only the two attribute colours are saved first; the style
        ' values are not saved.
        Dim objCellStyle As IHTMLStyle

        Dim strHighlightBkColor As String
        Dim strHighlightBorderColor As String
        Dim strHighlightFillColor As String

        On Error GoTo ErrorHandler

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
            End If
        End If

        ' do nothing if the cell is nothing

        If mobjCurCell Is Nothing Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjCurCell is Nothing! -> Abort and do nothing.")
                End If
            End If

        Else

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjCurCell is NOT Nothing.")
                End If
            End If

            ' set the cell's default colors

            strHighlightBkColor = "#ffff00"
            ' The same background and border values are written both to the attributes and to the
            ' style, and the fill colour becomes the text colour of the cell and its children.
            strHighlightBorderColor = "#c1c100"
            strHighlightFillColor = "#a69400"

            With mobjCurCell
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE retrieving cell's original backcolor.")
                    End If
                End If
                ' The original is captured before the attribute is overwritten just below. Reading
                ' it afterwards would save the highlight colour itself, and the restore would then
                ' leave the cell painted. An empty attribute is saved as -1.
                mintOrigBkColor = ConvertHTMLColorToInt(.bgColor)
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER retrieving cell's original backcolor -> (mintOrigBkColor='" & mintOrigBkColor.ToString & "')")
                    End If
                End If

                ' set the cell's border color

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE retrieving cell's original border color.")
                    End If
                End If
                ' Saved the same way as the background; -1 means the cell had no border colour
                ' attribute.
                mintOrigBorderColor = ConvertHTMLColorToInt(.borderColor)
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER retrieving cell's original border color -> (mintOrigBorderColor='" & mintOrigBorderColor.ToString & "')")
                    End If
                End If

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE applying highlight backcolor -> (.bgColor='" & .bgColor & "')")
                    End If
                End If
                ' The attribute is overwritten only after both originals are stored.
                .bgColor = strHighlightBkColor
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER applying highlight backcolor -> (.bgColor='" & .bgColor & "')")
                    End If
                End If

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE applying highlight backcolor -> (.borderColor='" & .borderColor & "')")
                    End If
                End If
                .borderColor = strHighlightBorderColor
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER applying highlight backcolor -> (.borderColor='" & .borderColor & "')")
                    End If
                End If

                ' set the cell's Styles

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE attempting to get the cell's Style.")
                    End If
                End If
                ' The style is reached through the IHTMLElement view of the cell. If it cannot be
                ' obtained, only the attribute colours are changed.
                objCellStyle = CType(mobjCurCell, IHTMLElement).style
                If objCellStyle Is Nothing Then
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FAILED to obtain the .Style of the cell to highlight -> objElemStyle Is Nothing!")
                        End If
                    End If
                Else
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "SUCCESSFULLY obtained the .Style of the cell to highlight -> objElemStyle Is NOT Nothing.")
                        End If
                    End If
                End If

                If Not objCellStyle Is Nothing Then
                    With objCellStyle
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE applying background color to the cell's .Style object.")
                            End If
                        End If
                        ' Inline style settings override the bgColor attribute, so the background
                        ' is written here as well.
                        .backgroundColor = strHighlightBkColor
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER applying background color to the cell's .Style object.")
                            End If
                        End If

                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE applying forecolor to the cell's .Style object.")
                            End If
                        End If
                        ' Sets the cell's own text colour; the direct children get the same value
                        ' afterwards.
                        .color = strHighlightFillColor
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER applying forecolor to the cell's .Style object.")
                            End If
                        End If

                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE applying bordercolor to the cell's .Style object.")
                            End If
                        End If
                        .borderColor = strHighlightBorderColor
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER applying bordercolor to the cell's .Style object.")
                            End If
                        End If

                        ' we need to add the following because for some reason, when the cell has no childnode, the background image gets put in when the focus is put on the cell (for IE, only)
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE hiding background image in the cell's .Style object.")
                            End If
                        End If
                        .backgroundImage = "none"
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER hiding background image in the cell's .Style object.")
                            End If
                        End If
                    End With
                Else
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "SKIPPING attempt to set the cell's .Style object since a reference could not be obtained.")
                        End If
                    End If
                End If
            End With

            ' now modify the colors for the cell's children

            HighlightTableCellChildren(False, strHighlightFillColor)

        End If

        On Error Resume Next

        objCellStyle = Nothing

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
            End If
        End If

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Sub

    '--------------------------------------------------------------------------
    ' HighlightTableCellChildren - function that sets the fore color
    '                              attributes of the cell's child elements
    '--------------------------------------------------------------------------

    Private Sub HighlightTableCellChildren(ByVal blnClearHighlight As Boolean, Optional ByVal strForegroundColor As String = "")

        ' When blnClearHighlight is True, each child's inline colour is blanked. When False, it is
        ' set to strForegroundColor. Both HighlightTableCell and RestoreOrigCellColors call it.
        Dim objChildren As IHTMLElementCollection = Nothing
        Dim objChild As IHTMLElement = Nothing
        Dim objChildStyle As IHTMLStyle = Nothing

        On Error GoTo ErrorHandler

        ' Works only through mobjCurCell, which is why the restore path must run before the cell
        ' reference is dropped.
        If mobjCurCell Is Nothing Then Exit Sub
        If CObj(mobjCurCell).children Is Nothing Then Exit Sub

        ' Only the direct child elements are recoloured; deeper descendants keep whatever colour
        ' they inherit or set themselves.
        If CType(CObj(mobjCurCell).children, IHTMLElementCollection).length > 0 Then
            objChildren = CObj(mobjCurCell).children
            If objChildren Is Nothing Then Exit Sub

            For Each objChild In objChildren
                objChildStyle = Nothing

                If Not objChild Is Nothing Then
                    With objChild
                        objChildStyle = .style
                        If Not objChildStyle Is Nothing Then
                            With objChildStyle
                                If blnClearHighlight Then
                                    ' The colour is cleared to an empty string rather than set
                                    ' back to a saved value, so any inline colour a child had
                                    ' before the highlight is not put back.
                                    .color = ""
                                Else
                                    .color = strForegroundColor
                                End If
                            End With
                        End If
                    End With
                End If
            Next
        End If

        On Error Resume Next

        objChild = Nothing
        objChildren = Nothing

        Exit Sub

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Sub

    '---------------------------------------------------------------------------
    ' RestoreOrigCellColors - function to restore the Table's original cell object colors
    '---------------------------------------------------------------------------

    Private Sub RestoreOrigCellColors()

        ' Undoes HighlightTableCell. The attributes come back from the saved integers, while the
        ' inline style values and children's colours are cleared to empty instead of being
        ' restored.
        Dim objCellStyle As IHTMLStyle = Nothing

        On Error GoTo ErrorHandler

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
            End If
        End If

        ' confirm that there is an object stored as the currentcell

        If mobjCurCell Is Nothing Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjCurCell is NOTHING. Abort and do nothing.")
                End If
            End If

        Else

            With mobjCurCell

                ' set the cell's default colors

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE restoring cell's background color -> (.bgColor='" & .bgColor.ToString & "') (mintOrigBkColor='" & mintOrigBkColor.ToString & "') [ConvertIntToHTMLColor(mintOrigBkColor)='" & ConvertIntToHTMLColor(mintOrigBkColor).ToString & "']")
                    End If
                End If
                ' Converts the saved integer back to a hex string. For example, 16776960 gives
                ' "#FFFF00", and -1 gives an empty string.
                .bgColor = ConvertIntToHTMLColor(mintOrigBkColor)
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER restoring cell's background color -> (.bgColor='" & .bgColor.ToString & "')")
                    End If
                End If

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE restoring cell's border color -> (.borderColor='" & .borderColor.ToString & "') (mintOrigBorderColor='" & mintOrigBorderColor.ToString & "') [ConvertIntToHTMLColor(mintOrigBorderColor)='" & ConvertIntToHTMLColor(mintOrigBorderColor).ToString & "']")
                    End If
                End If
                ' The border attribute is restored from its own saved value in the same way.
                .borderColor = ConvertIntToHTMLColor(mintOrigBorderColor)
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER restoring cell's border color -> (.borderColor='" & .borderColor.ToString & "')")
                    End If
                End If

                ' set the cell's Styles

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE attempting to get the cell's Style.")
                    End If
                End If
                ' Fetched again here because HighlightTableCell does not keep the style reference.
                objCellStyle = CType(mobjCurCell, IHTMLElement).style

                If objCellStyle Is Nothing Then
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FAILED to obtain the .Style of the cell to highlight -> objElemStyle Is Nothing!")
                        End If
                    End If
                Else
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "SUCCESSFULLY obtained the .Style of the cell to highlight -> objElemStyle Is NOT Nothing.")
                        End If
                    End If
                End If

                If Not objCellStyle Is Nothing Then
                    With objCellStyle

                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE resetting background color to the cell's .Style object.")
                            End If
                        End If
                        ' Blanking the inline background drops the highlight so the restored
                        ' bgColor attribute shows again.
                        .backgroundColor = ""
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER resetting background color to the cell's .Style object.")
                            End If
                        End If

                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE restoring forecolor of the cell's .Style object.")
                            End If
                        End If
                        .color = ""
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER restoring forecolor of the cell's .Style object.")
                            End If
                        End If

                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE restoring border color of the cell's .Style object.")
                            End If
                        End If
                        .borderColor = ""
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER restoring border color of the cell's .Style object.")
                            End If
                        End If

                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE restoring backgroundImage of the cell's .Style object.")
                            End If
                        End If
                        ' Clears the "none" set during highlighting, so any stylesheet background
                        ' image can apply again.
                        .backgroundImage = ""
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER restoring backgroundImage of the cell's .Style object.")
                            End If
                        End If
                    End With
                Else
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "SKIPPING attempt to restore the cell's .Style object since a reference could not be obtained.")
                        End If
                    End If
                End If
            End With

            ' now modify the colors for the cell's children

            HighlightTableCellChildren(True)

        End If

        On Error Resume Next

        ' The saved colours are consumed by the restore; assigning Nothing to an Integer stores 0.
        mintOrigBkColor = Nothing
        mintOrigBorderColor = Nothing
        objCellStyle = Nothing

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
            End If
        End If

        Exit Sub
ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Sub

    '-----------------------------------------------------------
    ' MoveToFirstRow - functions to move the cursor to the top
    '                  row
    '-----------------------------------------------------------

    Public Function MoveToFirstRow() As Boolean

        On Error GoTo ErrorHandler

        MoveToFirstRow = False
        ' Keeps the current column. With no current cell, the column is -1 and the move fails.
        MoveToFirstRow = MoveToCell(0, mCurCellPos.Col)
        On Error Resume Next

        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Function

    '-----------------------------------------------------------
    ' MoveToFirstCol - functions to move the cursor to the first
    '                  column of the same row
    '-----------------------------------------------------------

    Public Function MoveToFirstCol() As Boolean

        On Error GoTo ErrorHandler

        MoveToFirstCol = False
        ' Keeps the current row and moves to column 0; it fails when no row is set.
        MoveToFirstCol = MoveToCell(mCurCellPos.Row, 0)
        On Error Resume Next

        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Function

    '-------------------------------------------------------------
    ' MoveToLastCol - functions to move the cursor to the last
    '                 column of the same row
    '-------------------------------------------------------------

    Public Function MoveToLastCol() As Boolean

        On Error GoTo ErrorHandler

        MoveToLastCol = False
        ' The last column is taken from the current row's cell count. For example, a row of 4
        ' cells gives target column 3.
        MoveToLastCol = MoveToCell(mCurCellPos.Row, CType(mobjTable.rows.item(mCurCellPos.Row), IHTMLTableRow).cells.length - 1)
        On Error Resume Next

        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Function

    '-----------------------------------------------------------
    ' MoveToLastRow - functions to move the cursor to the bottom
    '                 row
    '-----------------------------------------------------------

    Public Function MoveToLastRow() As Boolean

        On Error GoTo ErrorHandler

        MoveToLastRow = False
        ' Keeps the current column. If the last row is shorter than that column index, MoveToCell
        ' rejects the move and the cursor stays where it was.
        MoveToLastRow = MoveToCell(mobjTable.rows.length - 1, mCurCellPos.Col)
        On Error Resume Next

        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Function

    '----------------------------------------------------------
    ' MoveUp - moves the pointer X rows up
    '----------------------------------------------------------

    Public Function MoveUp(ByVal intNumOfCellsToMove As Integer) As Boolean

        On Error GoTo ErrorHandler

        MoveUp = False
        ' Subtracts from the row. For example, from (1, 0), MoveUp(2) targets row -1, the move is
        ' rejected, and the function returns False.
        MoveUp = MoveToCell(mCurCellPos.Row - intNumOfCellsToMove, mCurCellPos.Col)

        On Error Resume Next

        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Function


#End Region


    '===============================================================================
    ' PRIVATE CLASS LEVEL METHODS
    '===============================================================================

    '---------------------------------------------------------------------------------------------------------------------
    ' GetSubTablesColumnCaptions - recursive function that retrieves the subtable's first row column captions,
    '                              enclosed in {} brackets
    '---------------------------------------------------------------------------------------------------------------------

    Private Function GetSubTablesColumnCaptions(ByRef objTable As IHTMLTable) As String

        ' Renders a nested table's header row the same way as the top-level caption method, but
        ' wrapped in braces, and calls itself for any deeper tables. Nesting depth is bounded only
        ' by the page.
        Dim objRowColl As IHTMLElementCollection = Nothing
        Dim objRow As IHTMLTableRow = Nothing
        Dim strColCaption As String = String.Empty
        Dim objChildElem As IHTMLElement = Nothing
        Dim strChildElem As String = String.Empty

        On Error GoTo ErrorHandler

        GetSubTablesColumnCaptions = ""

        ' A Nothing table or an empty row collection gives an empty string, which the caller still
        ' wraps as "[]".
        If objTable Is Nothing Then Exit Function

        objRowColl = objTable.rows

        ' sanity checks for whether the table has valid rows to be copied or not

        If Not objRowColl Is Nothing Then
            ' The opening brace is added only after the table is confirmed to have rows, so a
            ' table with no rows yields "" rather than "{}".
            If objRowColl.length >= 1 Then

                ' NOTE: the first row is assumed to be a header row

                objRow = objRowColl.item(0)

                ' start out the overall column captions contained within the cells of the header row

                strColCaption = "{"

                ' Loop through each cell of the header row

                For Each objCell As IHTMLElement In objRow.cells

                    ' Determine if the cell contains a subtable or subrow(s)

                    If CType(objCell.children, IHTMLElementCollection).length = 0 Then

                        ' the current cell in the row being processed has no children

                        strColCaption = strColCaption & "[" + objCell.innerText + "];"

                    Else
                        objChildElem = mobjTargetBrowserHelper.GetFirstChildElem(objCell)

                        If objChildElem Is Nothing Then
                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then
                                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "There were no elements returned as the first child.")
                                End If
                            End If
                            strChildElem = objCell.innerText

                        Else

                            strChildElem = ""

                            ' Determine if the first child element formats text or is a text element

                            If mobjTargetBrowserHelper.ElemFormatsText(objChildElem) Or mobjTargetBrowserHelper.GetHTMLElemType(objChildElem) = genmHtmlElemType.PDHTE_TEXT Then

                                strChildElem = objChildElem.innerText

                                If mobjTargetBrowserHelper.GetHTMLElemType(objChildElem) = genmHtmlElemType.PDHTE_ANCHOR And objChildElem.innerText = "" Then

                                    ' Test to see if the current child's parent element is a (td) or (th) table cell.
                                    ' If so, use the parent cell's innerText for the strChildElem variable.

                                    If objChildElem.parentElement IsNot Nothing Then
                                        If objChildElem.parentElement.tagName = "TD" Or objChildElem.parentElement.tagName = "TH" Then
                                            strChildElem = objChildElem.parentElement.innerText
                                        End If
                                    End If

                                End If

                            ElseIf mobjTargetBrowserHelper.GetHTMLElemType(objChildElem) = genmHtmlElemType.PDHTE_TABLE Then

                                Dim objTable2 As IHTMLTable = objChildElem

                                ' Recursion: a table nested two levels deep yields, for example,
                                ' "{[A];[{[B]}]}".
                                strChildElem = GetSubTablesColumnCaptions(objTable2)

                                ' End of if-then-else code block for testing whether the first child elem has contains text
                            Else
                                strChildElem = ""
                            End If

                            ' End of if-then-else code block for testing whether the parent column cell's list of children contains no children at all
                            ' (i.e. text containing column cells), or to continue with looking for children elements w/in the column cell
                        End If
                        ' Appends the same bracketed form as the top level. For example, captions
                        ' "X" and "Y" build "{[X];[Y];", which is trimmed and closed below.
                        strColCaption = strColCaption & "[" + strChildElem + "];"
                    End If
                Next

                ' Remove the last semicolon (;) character in the string

                strColCaption = Left(strColCaption, Len(strColCaption) - 1)

                ' close out the column main header captions set of captions with a closing bracket } since a subtable exists here!

                strColCaption = strColCaption + "}"

                ' Continuing the example, the trimmed and closed result is "{[X];[Y]}".
                GetSubTablesColumnCaptions = strColCaption

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Completed looping through FIRST Row's Column Headers and retrieved the Header Captions. > strTableHdrCaptions='" & strColCaption & "'")
                    End If
                End If
            End If
        End If

        On Error Resume Next

        objChildElem = Nothing
        objRow = Nothing
        objRowColl = Nothing

        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Function

    '----------------------------------------------------------
    ' IsChildCell - function to return true if objCell truly
    '               does have the objTable as a first level
    '               parent
    '----------------------------------------------------------

    Private Function IsChildCell(ByRef objCell As IHTMLTableCell) As Boolean
        ' Returns True only when the nearest enclosing TABLE element of the cell is mobjTable
        ' itself. A cell inside a table nested within mobjTable therefore returns False.
        Dim objParentTable As IHTMLTable = Nothing
        Dim objParent As IHTMLDOMNode = Nothing
        Dim objCellDOMNode As IHTMLDOMNode = Nothing
        Dim objParentElem As IHTMLElement = Nothing

        On Error GoTo ErrorHandler

        IsChildCell = False

        ' find the parent table element

        objCellDOMNode = objCell
        ' Walks up the parentNode chain from the cell until it reaches a TABLE element or runs out
        ' of parents.
        objParent = objCellDOMNode.parentNode
        While Not objParent Is Nothing
            ' Non-element nodes are skipped; only element nodes have a tag name to test.
            If objParent.nodeType = GalvoTra.genmDOMNodeType.PDDT_ELEMENT Then
                objParentElem = objParent
                If objParentElem.tagName = "TABLE" Then
                    Exit While
                End If
                ' Cleared for each non-table element, so when the loop ends without a match,
                ' objParentElem is Nothing and the function exits with False.
                objParentElem = Nothing
            End If
            objParent = objParent.parentNode
        End While

        ' if we did not find a tag we need to consider, exit

        If objParentElem Is Nothing Then Exit Function

        ' set the current parent table

        objParentTable = objParentElem

        ' confirm that the parent is the same as the target table

        If objParentTable Is mobjTable Then
            ' Identity comparison: the enclosing table must be the same object as the wrapped
            ' table, not just an equal-looking table.
            IsChildCell = True
        End If

        On Error Resume Next

        objParentElem = Nothing
        objCellDOMNode = Nothing
        objParent = Nothing
        objParentTable = Nothing
        Exit Function

ErrorHandler:
        Dim lngErrNum As Integer
        Dim strErrDescription As String

        lngErrNum = Err().Number
        strErrDescription = Err().Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrDescription)
            End If
        End If

        Resume Next
    End Function

End Class
