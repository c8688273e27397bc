''' <summary>
''' Holds the state for one open Excel workbook: the live Excel.Workbook reference, its name, the
''' window handles of the workbook and of the main Excel window, a last-targeted flag, and shared
''' diagnostics and connections objects. Each property is a plain get and set over its private
''' field, with no checks. The constructor zeroes both handles, empties the name and clears the
''' flag, while the object references start as Nothing. Nothing in this class raises the three
''' declared events.
''' </summary>
<ComClass()> _
Public Class CExcelWorkbook

#Region "Members, Constants and Structures..."

    Private mobjDiagnostics As EvlaRo.CDiag

    Private mobjExcelWorkbook As Excel.Workbook
    ''' <summary>
    ''' Shared with the owning collection. CExcelWorkbooks.AddWorkbook assigns its own connections
    ''' object here, and that collection's ExcelConnections setter assigns it again to every item it
    ''' holds.
    ''' </summary>
    Private mobjExcelConnections As CExcelConnections
    ''' <summary>
    ''' Starts False, and the collection code shown never changes it.
    ''' </summary>
    Private mblnLastTargeted As Boolean

    ''' <summary>
    ''' CExcelWorkbooks.AddWorkbook does not set this, so it stays 0 unless a caller assigns it.
    ''' </summary>
    Private mhwndMainExcelWindow As Integer
    ''' <summary>
    ''' AddWorkbook stores the live handle here, and the owning collection uses the decimal string
    ''' of the same value as this item's key.
    ''' </summary>
    Private mhwndWorkbook As Integer

    Private mstrWorkbookName As String

#End Region

#Region "Events..."

    Public Event FTNotify(strMsg As String)
    Public Event FTError(strMsg As String, strMsgTitle As String, intErrNum As Integer, intFlags As Integer)
    Public Event FTQuery(strMsg As String, strMsgTitle As String, ByRef btnResponse As GalvoTra.genmMsgBoxResult, btnDefault As GalvoTra.genmMsgBoxResult)

#End Region

#Region "Accessors..."

    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Diagnostics = CType(mobjDiagnostics, EvlaRo.CDiag)
        End Get
        Set(value As EvlaRo.CDiag)
            mobjDiagnostics = CType(value, EvlaRo.CDiag)
        End Set
    End Property

    Public Property ExcelConnections() As CExcelConnections
        Get
            ExcelConnections = CType(mobjExcelConnections, CExcelConnections)
        End Get
        Set(value As CExcelConnections)
            mobjExcelConnections = CType(value, CExcelConnections)
        End Set
    End Property

    Public Property ExcelWorkbook() As Excel.Workbook
        Get
            ExcelWorkbook = CType(mobjExcelWorkbook, Excel.Workbook)
        End Get
        Set(value As Excel.Workbook)
            mobjExcelWorkbook = CType(value, Excel.Workbook)
        End Set
    End Property

    Public Property LastTargeted() As Boolean
        Get
            LastTargeted = CType(mblnLastTargeted, Boolean)
        End Get
        Set(value As Boolean)
            mblnLastTargeted = CType(value, Boolean)
        End Set
    End Property

    Public Property MainExcelWindowHwnd() As Integer
        Get
            MainExcelWindowHwnd = CType(mhwndMainExcelWindow, Integer)
        End Get
        Set(value As Integer)
            mhwndMainExcelWindow = CType(value, Integer)
        End Set
    End Property

    Public Property WorkbookHwnd() As Integer
        Get
            WorkbookHwnd = CType(mhwndWorkbook, Integer)
        End Get
        Set(value As Integer)
            mhwndWorkbook = CType(value, Integer)
        End Set
    End Property

    Public Property WorkbookName() As String
        Get
            WorkbookName = CType(mstrWorkbookName, String)
        End Get
        Set(value As String)
            mstrWorkbookName = CType(value, String)
        End Set
    End Property

#End Region

#Region "Constructors and Destructors..."

    Public Sub New()

        ' An exception in these assignments is swallowed by the empty Catch, and the object is
        ' still constructed.
        Try

            mhwndMainExcelWindow = 0
            mhwndWorkbook = 0

            mstrWorkbookName = ""

            mblnLastTargeted = False

        Catch exErr As Exception

        End Try

    End Sub

#End Region

End Class
