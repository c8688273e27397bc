Option Explicit On

Imports GalvoTra

''' <summary>
'''     Class Module: CDiagTraceItems
'''     The lines recorded by a CDiag, 1-based in the order they were added. Each new item is
'''     numbered with its position. The longest module and procedure names seen are kept for the
'''     column widths of CDiag.WriteDiagnosticTrace.
''' </summary>
Public Class CDiagTraceItems
   Implements IEnumerable
   Implements IDisposable

#Region "Private Class Scoped Module Level Variables"
   Private ReadOnly mcolItems As New List(Of CDiagTraceItem)
   Private mintMaxModuleNameLen As Int32 = 0
   Private mintMaxProcedureNameLen As Int32 = 0
#End Region

#Region "Public Class Scoped Properties"
   Public ReadOnly Property Count() As Int32
      Get
         Return mcolItems.Count
      End Get
   End Property

   ''' <summary>
   ''' The item at the 1-based position, or Nothing outside 1 to Count.
   ''' </summary>
   Public ReadOnly Property DiagTraceItem(ByVal intPositionIndex As Int32) As CDiagTraceItem
      Get
         If ((intPositionIndex < 1) Or (intPositionIndex > mcolItems.Count)) Then
            Return Nothing
         End If
         Return mcolItems(intPositionIndex - 1)
      End Get
   End Property

   Default Public ReadOnly Property Item(ByVal intPositionIndex As Int32) As CDiagTraceItem
      Get
         Return DiagTraceItem(intPositionIndex)
      End Get
   End Property

   Public Property MaxModuleNameLen() As Int32
      Get
         Return mintMaxModuleNameLen
      End Get
      Set(ByVal Value As Int32)
         mintMaxModuleNameLen = Value
      End Set
   End Property

   Public Property MaxProcedureNameLen() As Int32
      Get
         Return mintMaxProcedureNameLen
      End Get
      Set(ByVal Value As Int32)
         mintMaxProcedureNameLen = Value
      End Set
   End Property
#End Region

#Region "Public Class Methods"
   ''' <summary>
   ''' Adds an existing item as it is (CDiag.Copy keeps the source's line numbers).
   ''' </summary>
   Public Sub Add(ByVal objTraceItem As CDiagTraceItem)
      If (objTraceItem Is Nothing) Then Exit Sub
      ' Threads trace at the same time, so the list is changed under a lock.
      SyncLock mcolItems
         mcolItems.Add(objTraceItem)
         Call TrackNameLengths(objTraceItem)
      End SyncLock
   End Sub

   ''' <summary>
   ''' Records a line for the method given. Without a method the module and procedure names stay
   ''' empty (dividers).
   ''' </summary>
   Public Function AddTraceItem(
      ByVal objMethodBase As System.Reflection.MethodBase,
      ByVal strDetail As String,
      Optional ByVal intIndentLev As Int32 = 0,
      Optional ByVal blnIsError As Boolean = False,
      Optional ByVal venmColor As genmTraceLineColor = 0) As CDiagTraceItem

      Dim strModuleName As String = String.Empty
      Dim strProcedureName As String = String.Empty

      If (Not objMethodBase Is Nothing) Then
         strProcedureName = objMethodBase.Name
         If (Not objMethodBase.ReflectedType Is Nothing) Then
            strModuleName = objMethodBase.ReflectedType.Name
         End If
      End If

      Return AddTraceItem_Legacy(strModuleName, strProcedureName, strDetail, intIndentLev, blnIsError, venmColor)
   End Function

   Public Function AddTraceItem_Legacy(
      ByVal strModuleName As String,
      ByVal strProcedureName As String,
      ByVal strDetail As String,
      Optional ByVal intIndentLev As Int32 = 0,
      Optional ByVal blnIsError As Boolean = False,
      Optional ByVal venmColor As genmTraceLineColor = 0) As CDiagTraceItem

      Dim objTraceItem As New CDiagTraceItem

      With objTraceItem
         .TimeStamp = Now
         .ModuleName = If(strModuleName, String.Empty)
         .ProcedureName = If(strProcedureName, String.Empty)
         .Detail = If(strDetail, String.Empty)
         .IndentLev = intIndentLev
         .IsError = blnIsError
         .Color = venmColor
      End With

      SyncLock mcolItems
         objTraceItem.LineNumber = mcolItems.Count + 1
         Call Add(objTraceItem)
      End SyncLock

      Return objTraceItem
   End Function

   ''' <summary>
   ''' Empties the collection. The items hold no resources, so the flag changes nothing here.
   ''' </summary>
   Public Sub ClearCollection(Optional ByVal blnDisposeChildObjects As Boolean = True)
      SyncLock mcolItems
         mcolItems.Clear()
      End SyncLock
   End Sub

   Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
      ' A copy, so an item traced while a caller walks the list does not break the walk.
      SyncLock mcolItems
         Return mcolItems.ToArray().GetEnumerator()
      End SyncLock
   End Function

   Public Sub Dispose() Implements IDisposable.Dispose
      Call ClearCollection(True)
      GC.SuppressFinalize(Me)
   End Sub
#End Region

#Region "Private Class Methods"
   Private Sub TrackNameLengths(ByVal objTraceItem As CDiagTraceItem)
      If (Len(objTraceItem.ModuleName) > mintMaxModuleNameLen) Then
         mintMaxModuleNameLen = Len(objTraceItem.ModuleName)
      End If
      If (Len(objTraceItem.ProcedureName) > mintMaxProcedureNameLen) Then
         mintMaxProcedureNameLen = Len(objTraceItem.ProcedureName)
      End If
   End Sub
#End Region

End Class
