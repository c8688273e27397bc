''' <summary>
''' One Excel connection of a project: a letter (the key in CExcelConnections), the name of the
''' workbook it stands for (tokens allowed, translated when matched), a note, and the live workbook
''' of that name once CExcelConnections has linked it.
''' </summary>
<ComClass()> _
Public Class CExcelConnection

   Private mobjDiagnostics                      As EvlaRo.CDiag
   Private mobjLiveExcelWorkbook                As Excel.Workbook
   Private mblnLastTargeted                     As Boolean
   Private mstrLetter                           As String
   Private mstrNote                             As String
   Private mstrWorkbookName                     As String

Public Property Diagnostics() As EvlaRo.CDiag
   Get
      Diagnostics = mobjDiagnostics
   End Get
   Set(ByVal pobjDiagnostics As EvlaRo.CDiag)
      mobjDiagnostics = pobjDiagnostics
   End Set
End Property

Public Property LastTargeted() As Boolean
   Get
      LastTargeted = mblnLastTargeted
   End Get
   Set(ByVal pblnLastTargeted As Boolean)
      mblnLastTargeted = pblnLastTargeted
   End Set
End Property

Public Property Letter() As String
   Get
      Letter = mstrLetter
   End Get
   Set(ByVal pstrLetter As String)
      mstrLetter = pstrLetter
   End Set
End Property

''' <summary>
''' Nothing until an open workbook with this connection's WorkbookName is linked to it.
''' </summary>
Public Property LiveExcelWorkbook() As Excel.Workbook
   Get
      LiveExcelWorkbook = mobjLiveExcelWorkbook
   End Get
   Set(ByVal pobjLiveExcelWorkbook As Excel.Workbook)
      mobjLiveExcelWorkbook = pobjLiveExcelWorkbook
   End Set
End Property

Public Property Note() As String
   Get
      Note = mstrNote
   End Get
   Set(ByVal pstrNote As String)
      mstrNote = pstrNote
   End Set
End Property

Public Property WorkbookName() As String
   Get
      WorkbookName = mstrWorkbookName
   End Get
   Set(ByVal pstrWorkbookName As String)
      mstrWorkbookName = pstrWorkbookName
   End Set
End Property

Public Sub New()
   mstrLetter = ""
   mstrNote = ""
   mstrWorkbookName = ""
   mblnLastTargeted = False
End Sub

''' <summary>
''' Copies Letter, WorkbookName and Note from objSource (a copy of a project takes its connections
''' this way). The live workbook, LastTargeted and Diagnostics are not copied. Returns False when
''' objSource is Nothing.
''' </summary>
Public Function CopyFromExcelConnectionObject(ByVal objSource As CExcelConnection) As Boolean
   If objSource Is Nothing Then Return False

   With objSource
      Letter = .Letter
      WorkbookName = .WorkbookName
      Note = .Note
   End With

   Return True
End Function

End Class
