' Holds the values of one traced line. CDiagTraceItems.AddTraceItem_Legacy fills them and numbers
' the line, and Copy takes the values of another item, so a copied trace keeps its original
' numbers and stamps.
Option Explicit On

Imports GalvoTra

''' <summary>
'''     Class Module: CDiagTraceItem
'''     One recorded line of a CDiag trace.
''' </summary>
Public Class CDiagTraceItem

#Region "Private Class Scoped Module Level Variables"
   Private mintLineNumber As Int32 = 0
   ''' <summary>
   ''' Nothing for a Date is DateTime.MinValue, so an item that was never stamped writes 0001-01-01
   ''' 00:00:00.000 through TimeStampString.
   ''' </summary>
   Private mdtmTimeStamp As Date = Nothing
   Private mstrModuleName As String = String.Empty
   Private mstrProcedureName As String = String.Empty
   Private mstrDetail As String = String.Empty
   Private mintIndentLev As Int32 = 0
   Private mblnIsError As Boolean = False
   ''' <summary>
   ''' 0 is also the color that AddTraceItem_Legacy passes when the caller gives none.
   ''' </summary>
   Private mvenmColor As genmTraceLineColor = 0
#End Region

#Region "Public Class Scoped Properties"
   Public Property Color() As genmTraceLineColor
      Get
         Return mvenmColor
      End Get
      Set(ByVal Value As genmTraceLineColor)
         mvenmColor = Value
      End Set
   End Property

   Public Property Detail() As String
      Get
         Return mstrDetail
      End Get
      Set(ByVal Value As String)
         mstrDetail = Value
      End Set
   End Property

   Public Property IndentLev() As Int32
      Get
         Return mintIndentLev
      End Get
      Set(ByVal Value As Int32)
         mintIndentLev = Value
      End Set
   End Property

   Public Property IsError() As Boolean
      Get
         Return mblnIsError
      End Get
      Set(ByVal Value As Boolean)
         mblnIsError = Value
      End Set
   End Property

   ''' <summary>
   ''' CDiagTraceItems.AddTraceItem_Legacy sets this to Count + 1 under its lock, for example 5 when
   ''' four items are held; CDiagTraceItems.Add keeps whatever number the item already has.
   ''' </summary>
   Public Property LineNumber() As Int32
      Get
         Return mintLineNumber
      End Get
      Set(ByVal Value As Int32)
         mintLineNumber = Value
      End Set
   End Property

   Public Property ModuleName() As String
      Get
         Return mstrModuleName
      End Get
      Set(ByVal Value As String)
         mstrModuleName = Value
      End Set
   End Property

   Public Property ProcedureName() As String
      Get
         Return mstrProcedureName
      End Get
      Set(ByVal Value As String)
         mstrProcedureName = Value
      End Set
   End Property

   Public Property TimeStamp() As Date
      Get
         Return mdtmTimeStamp
      End Get
      Set(ByVal Value As Date)
         mdtmTimeStamp = Value
      End Set
   End Property

   ''' <summary>
   ''' The time stamp as written to the log: date and time to the millisecond.
   ''' </summary>
   Public ReadOnly Property TimeStampString() As String
      Get
         ' HH gives 24-hour time and fff the milliseconds, and the invariant culture keeps the
         ' separators fixed whatever the user's locale is.
         Return mdtmTimeStamp.ToString("yyyy-MM-dd HH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture)
      End Get
   End Property
#End Region

#Region "Public Class Methods"
   Public Sub Copy(ByVal objSource As CDiagTraceItem)
      ' A Nothing source leaves this item unchanged.
      If (objSource Is Nothing) Then Exit Sub

      mintLineNumber = objSource.LineNumber
      mdtmTimeStamp = objSource.TimeStamp
      mstrModuleName = objSource.ModuleName
      mstrProcedureName = objSource.ProcedureName
      mstrDetail = objSource.Detail
      mintIndentLev = objSource.IndentLev
      mblnIsError = objSource.IsError
      mvenmColor = objSource.Color
   End Sub
#End Region

End Class
