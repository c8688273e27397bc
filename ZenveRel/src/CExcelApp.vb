''' <summary>
''' One running Excel instance, keyed in CExcelApps by its main window handle, with the workbooks
''' of that instance that have been tracked (CExcelWorkbooks, keyed by workbook window handle).
''' </summary>
<ComClass()> _
Public Class CExcelApp

#Region "Members, Constants and Structures..."

    Private mobjDiagnostics As EvlaRo.CDiag
    Private mobjExcelConnections As CExcelConnections
    Private mobjExcelWorkbooks As CExcelWorkbooks
    Private mhwndExcelApp As Integer

#End Region

#Region "Accessors..."

    ''' <summary>
    ''' Also handed on to the workbook collection, so its records trace to the same place.
    ''' </summary>
    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(value As EvlaRo.CDiag)
            mobjDiagnostics = value
            mobjExcelWorkbooks.Diagnostics = value
        End Set
    End Property

    ''' <summary>
    ''' Also handed on to the workbook collection, which gives it to every workbook record.
    ''' </summary>
    Public Property ExcelConnections() As CExcelConnections
        Get
            ExcelConnections = mobjExcelConnections
        End Get
        Set(value As CExcelConnections)
            mobjExcelConnections = value
            mobjExcelWorkbooks.ExcelConnections = value
        End Set
    End Property

    Public ReadOnly Property ExcelWorkbooks() As CExcelWorkbooks
        Get
            ExcelWorkbooks = mobjExcelWorkbooks
        End Get
    End Property

    ''' <summary>
    ''' The main Excel window handle (the key of this object in CExcelApps).
    ''' </summary>
    Public Property Hwnd() As Integer
        Get
            Hwnd = mhwndExcelApp
        End Get
        Set(value As Integer)
            mhwndExcelApp = value
        End Set
    End Property

#End Region

#Region "Constructors and Destructors..."

    Public Sub New()
        mhwndExcelApp = 0
        mobjExcelWorkbooks = New CExcelWorkbooks
    End Sub

#End Region

End Class
