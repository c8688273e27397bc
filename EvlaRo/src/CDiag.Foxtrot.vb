Option Strict Off
Option Explicit On

Imports GalvoTra

''' <summary>
''' What the main window (Foxtrot's frmMain, as FOXDiag.CDiag) asks of the trace: the diagnostic tools' mode, the
''' diagnostic settings it keeps, header lines, and a stop that hands the log to a viewer.
''' </summary>
Partial Public Class CDiag

   Public Event DiagToolsModeChanged(ByVal venmDiagToolsMode As genmDiagToolsMode)
   Public Event DisplayTraceLog(ByRef objDiagnostics As CDiag)
   Public Event InsertDiagHeaderInfo()
   Public Event StartDiagnosticTrace()
   Public Event StopDiagnosticTrace()

   Private mvenmDiagToolsMode As genmDiagToolsMode = genmDiagToolsMode.Hidden
   Private mvenmPowerTargetingMode As genmPowerTargetingMode
   Private mobjUIA_Delay_Inspect As Object = 5
   Private mblnUseNewQueueItemThreads As Boolean = False
   Private mintHeaderInsertAt As Int32 = 0

   ''' <summary>How the diagnostic tools show; a change raises DiagToolsModeChanged.</summary>
   Public Property DiagToolsMode() As genmDiagToolsMode
      Get
         Return mvenmDiagToolsMode
      End Get
      Set(ByVal value As genmDiagToolsMode)
         Dim blnChanged As Boolean = (value <> mvenmDiagToolsMode)
         mvenmDiagToolsMode = value
         If blnChanged Then RaiseEvent DiagToolsModeChanged(value)
      End Set
   End Property

   Public Property PowerTargetingMode() As genmPowerTargetingMode
      Get
         Return mvenmPowerTargetingMode
      End Get
      Set(ByVal value As genmPowerTargetingMode)
         mvenmPowerTargetingMode = value
      End Set
   End Property

   ''' <summary>Seconds the delayed UI Automation inspector waits (a number, 5 until set).</summary>
   Public Property UIA_Delay_Inspect() As Object
      Get
         Return mobjUIA_Delay_Inspect
      End Get
      Set(ByVal value As Object)
         mobjUIA_Delay_Inspect = value
      End Set
   End Property

   Public Property UseNewQueueItemThreads() As Boolean
      Get
         Return mblnUseNewQueueItemThreads
      End Get
      Set(ByVal value As Boolean)
         mblnUseNewQueueItemThreads = value
      End Set
   End Property

   ''' <summary>
   ''' Adds a header line above the traced lines (in the order the header lines are added). Header
   ''' lines are not counted as traced lines.
   ''' </summary>
   Public Sub AddTraceHeaderLine(ByVal strText As String)
      Dim objItem As New CDiagTraceItem
      With objItem
         .TimeStamp = Now
         .Detail = strText
         .IsHeaderLine = True
      End With
      mobjTraceItems.Insert(mintHeaderInsertAt, objItem)
      mintHeaderInsertAt += 1
   End Sub

   ''' <summary>StartTrace tells the listeners that a trace started.</summary>
   Friend Sub RaiseStartDiagnosticTrace()
      mintHeaderInsertAt = 0
      RaiseEvent StartDiagnosticTrace()
   End Sub

   ''' <summary>
   ''' Stops the trace. With blnDisplayTraceLog the listeners first add their header lines
   ''' (InsertDiagHeaderInfo) and are handed the log to show and save (DisplayTraceLog); the items
   ''' are cleared afterwards when blnClearTraceItems.
   ''' </summary>
   Public Sub StopTrace(ByVal blnClearTraceItems As Boolean, ByVal blnDisplayTraceLog As Boolean)
      If blnDisplayTraceLog Then
         mblnTraceOn = False
         mintHeaderInsertAt = 0
         RaiseEvent InsertDiagHeaderInfo()
         RaiseEvent DisplayTraceLog(Me)
      End If
      Call StopTrace(blnClearTraceItems)
   End Sub

   Friend Sub RaiseStopDiagnosticTrace()
      RaiseEvent StopDiagnosticTrace()
   End Sub


End Class

Partial Public Class CDiagTraceItem

   Private mblnIsHeaderLine As Boolean = False

   ''' <summary>True for a header line (AddTraceHeaderLine), not a traced line.</summary>
   Public Property IsHeaderLine() As Boolean
      Get
         Return mblnIsHeaderLine
      End Get
      Set(ByVal value As Boolean)
         mblnIsHeaderLine = value
      End Set
   End Property

End Class

Partial Public Class CDiagTraceItems

   ''' <summary>Puts an item at a 0-based position (header lines above the traced lines).</summary>
   Public Sub Insert(ByVal intIndex As Int32, ByVal objTraceItem As CDiagTraceItem)
      If (objTraceItem Is Nothing) Then Exit Sub
      SyncLock mcolItems
         If intIndex < 0 OrElse intIndex > mcolItems.Count Then intIndex = mcolItems.Count
         mcolItems.Insert(intIndex, objTraceItem)
      End SyncLock
   End Sub

End Class
