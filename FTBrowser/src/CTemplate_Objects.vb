''' <summary>
''' Keeps CTemplate_Object items in the keyed, positional collection inherited from the generic
''' base, and adds typed lookups that return Nothing instead of failing when a position or key is
''' absent. ClearCollection empties the collection and can dispose each item first through
''' RemoveByIndex, which disposes one item and then takes it out of the base collection. Dispose
''' calls ClearCollection with disposal on, so disposing the collection disposes every item it still
''' holds. It then releases the diagnostics reference under the same once-only flag as the item
''' class.
''' </summary>
<Microsoft.VisualBasic.ComClass()> Public Class CTemplate_Objects
  Inherits FTCollection.CGeneric_Collection
  Implements System.IDisposable

  Private mblnDisposedValue As Boolean

  ''' <summary>
  ''' Reports the base collection's count unchanged; the loop in ClearCollection reads it again
  ''' after each removal.
  ''' </summary>
  Public Overrides ReadOnly Property Count() As Integer
    Get
      Count = MyBase.Count()
    End Get
  End Property

  ' Diagnostics Object
  Private mobjDiagnostics As EvlaRo.CDiag

  Public Property Diagnostics() As EvlaRo.CDiag
    Set(ByVal value As EvlaRo.CDiag)
      Me.mobjDiagnostics = value
    End Set
    Get
      Diagnostics = Me.mobjDiagnostics
    End Get
  End Property

  ''' <summary>
  ''' The position is checked with ItemExists before reading, so an absent position yields Nothing;
  ''' the CType cast expects every stored item to be a CTemplate_Object.
  ''' </summary>
  Public ReadOnly Property Template_Object(ByVal intPositionIndex As Integer) As CTemplate_Object
    Get
      If Me.ItemExists(intPositionIndex) Then
        Template_Object = CType(Me.ItemByIndex(intPositionIndex), CTemplate_Object)
      Else
        Template_Object = Nothing
      End If
    End Get
  End Property
  ''' <summary>
  ''' Key form of the same lookup; an unknown key yields Nothing.
  ''' </summary>
  Public ReadOnly Property Template_Object(ByVal strKey As String) As CTemplate_Object
    Get
      If Me.ItemExists(strKey) Then
        Template_Object = CType(Me.ItemByKey(strKey), CTemplate_Object)
      Else
        Template_Object = Nothing
      End If
    End Get
  End Property

  ''' <summary>
  ''' Default property, so objColl(3) returns a typed item or Nothing. It hides the base Item rather
  ''' than overriding it, so a call made through a base-class reference reaches the base member
  ''' instead.
  ''' </summary>
  Default Public Shadows ReadOnly Property Item(ByVal intPositionIndex As Integer) As CTemplate_Object
    Get
      If Me.ItemExists(intPositionIndex) Then
        Item = CType(Me.ItemByIndex(intPositionIndex), CTemplate_Object)
      Else
        Item = Nothing
      End If
    End Get
  End Property

  Public Shadows ReadOnly Property ItemByStrKey(ByVal strKey As String) As CTemplate_Object
    Get
      If Me.ItemExists(strKey) Then
        ItemByStrKey = CType(Me.ItemByKey(strKey), CTemplate_Object)
      Else
        ItemByStrKey = Nothing
      End If
    End Get
  End Property

  ''' <summary>
  ''' This and the next wrapper expose the base ItemExists overloads under names that say which
  ''' overload is meant.
  ''' </summary>
  Public Shadows ReadOnly Property ItemExistsByKey(ByVal strKey As String) As Boolean
    Get
      ItemExistsByKey = Me.ItemExists(strKey)
    End Get
  End Property

  Public Shadows ReadOnly Property ItemExistsByPosIndex(ByVal intPositionIndex As Integer) As Boolean
    Get
      ItemExistsByPosIndex = Me.ItemExists(intPositionIndex)
    End Get
  End Property

  Public Sub New()
    MyBase.New()
  End Sub

  ''' <summary>
  ''' Clearing runs between the entry and exit traces and before Diagnostics is dropped, so each
  ''' item removal can still report its errors.
  ''' </summary>
  Protected Overridable Sub Dispose(ByVal blnDisposing As Boolean)
    On Error GoTo ErrorHandler
    If Me.mblnDisposedValue = False Then
      ' Was Code in Dispose event of class
      If Me.Diagnostics IsNot Nothing Then
        If Me.Diagnostics.IsTraceOn = True Then
          Diagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 0, GalvoTra.genmTraceLineColor.genmTraceLineColor_Default)
          If blnDisposing = True Then
            Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "blnDisposing = True -> Explicitly called programmatically", 0, 0, False, GalvoTra.genmTraceLineColor.genmTraceLineColor_Default, True, False)
          Else
            Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "blnDisposing = False -> Called by Garbage Collection via Finalize() method", 0, 0, False, GalvoTra.genmTraceLineColor.genmTraceLineColor_Default, True, False)
          End If
        End If
      End If

      ' Passing True disposes each item before it leaves the collection.
      ClearCollection(True)

      If Me.Diagnostics IsNot Nothing Then
        If Me.Diagnostics.IsTraceOn = True Then
          Me.Diagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 0, GalvoTra.genmTraceLineColor.genmTraceLineColor_Default)
        End If
      End If
      Me.Diagnostics = Nothing
    End If
    Me.mblnDisposedValue = True
    On Error Resume Next
    Exit Sub
ErrorHandler:
      Dim lngErrNum As Integer = Err.Number, strErrText As String = Err.Description
      If Me.Diagnostics IsNot Nothing Then
        If Me.Diagnostics.IsTraceOn = True Then
          Me.Diagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrText, 0, GalvoTra.genmTraceLineColor.genmTraceLineColor_Error)
        End If
      End If
      Resume Next
  End Sub

  Public Sub Dispose() Implements System.IDisposable.Dispose
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Dispose(True)
    System.GC.SuppressFinalize(Me)
  End Sub

  ''' <summary>
  ''' With blnDisposeChildObjects False, the base Clear only drops the items and does not dispose
  ''' them, so they remain usable by any other holder.
  ''' </summary>
  Public Sub ClearCollection(ByVal blnDisposeChildObjects As Boolean)
    On Error GoTo ErrorHandler
      If Me.Diagnostics IsNot Nothing Then
        If Me.Diagnostics.IsTraceOn = True Then
          Me.Diagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 0, GalvoTra.genmTraceLineColor.genmTraceLineColor_Default)
        End If
      End If
      If blnDisposeChildObjects = True Then
        While Me.Count > 0
          ' Takes the item at position Count each time; each successful removal lowers Count by
          ' one until it reaches zero.
          Call Me.RemoveByIndex(Me.Count)
        End While
      End If
      ' Runs in both modes and removes whatever the loop left.
      Call MyBase.Clear()
      On Error Resume Next
      ' Diagnostics can be Nothing here, so the exit trace is skipped.
      If Me.Diagnostics Is Nothing Then Exit Sub
      If Me.Diagnostics.IsTraceOn = True Then
        Me.Diagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 0, GalvoTra.genmTraceLineColor.genmTraceLineColor_Default)
      End If
      Exit Sub
ErrorHandler:
      Dim lngErrNum As Integer = Err.Number, strErrText As String = Err.Description
      If Me.Diagnostics IsNot Nothing Then
        If Me.Diagnostics.IsTraceOn = True Then
          Me.Diagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrText, 0, GalvoTra.genmTraceLineColor.genmTraceLineColor_Error)
        End If
      End If
      Resume Next
  End Sub
  ''' <summary>
  ''' Returns True only when an item was found at the position, disposed and removed; an absent
  ''' position returns False and changes nothing.
  ''' </summary>
  Public Function RemoveByIndex(ByVal intPositionIndex As Integer) As Boolean
    On Error GoTo ErrorHandler
    Dim blnResult As Boolean = False
    Dim objItem As CTemplate_Object
      objItem = Me.Template_Object(intPositionIndex)
      If objItem IsNot Nothing Then
        ' Disposal comes before RemoveAt. An error in either step is traced, and the result stays
        ' False.
        objItem.Dispose()
        objItem = Nothing
        Call RemoveAt(intPositionIndex)
        blnResult = True
      End If
EarlyExit:
      On Error Resume Next
      objItem = Nothing
      RemoveByIndex = blnResult
      Exit Function
ErrorHandler:
      Dim lngErrNum As Integer = Err.Number, strErrText As String = Err.Description
      If Me.Diagnostics IsNot Nothing Then
        If Me.Diagnostics.IsTraceOn = True Then
          Me.Diagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrText, 0, GalvoTra.genmTraceLineColor.genmTraceLineColor_Error)
        End If
      End If
      ' Jumps to the common exit, so the function still returns blnResult, which is False whenever
      ' the failure came before the removal finished.
      GoTo EarlyExit
  End Function


End Class
