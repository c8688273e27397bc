Option Explicit On

''' <summary>
'''     Class Module: CGeneric_Collection
'''     The base of the keyed collections of every part. Positions are 1-based from 1 to Count;
'''     keys are optional strings compared without regard to case. Removing an item moves the
'''     items after it up by one. A missing position or key is refused the way a Visual Basic
'''     Collection refuses it: ItemByIndex and ItemByKey raise, while ItemExists answers False
'''     and Remove returns False, so callers test ItemExists first.
''' </summary>
Public Class CGeneric_Collection
   Implements IEnumerable
   Implements IDisposable

#Region "Class Scoped Module Level Variables"
   ''' <summary>
   ''' Shared with the derived collections, which trace through it.
   ''' </summary>
   Protected mobjDiagnostics As EvlaRo.CDiag = Nothing

   Private mcolItems As New Microsoft.VisualBasic.Collection
   Private mblnDisposedValue As Boolean = False
#End Region

#Region "Class Constructor"
   Public Sub New()
      MyBase.New()
   End Sub
#End Region

#Region "Public Class Scoped Properties"
   Public Overridable ReadOnly Property Count() As Integer
      Get
         Return mcolItems.Count
      End Get
   End Property

   Public Property Diagnostics() As EvlaRo.CDiag
      Get
         Return mobjDiagnostics
      End Get
      Set(ByVal Value As EvlaRo.CDiag)
         mobjDiagnostics = Value
      End Set
   End Property

   Default Public ReadOnly Property Item(ByVal intPositionIndex As Integer) As Object
      Get
         Return ItemByIndex(intPositionIndex)
      End Get
   End Property

   ''' <summary>
   ''' The item at the 1-based position. A position outside 1 to Count raises an
   ''' ArgumentException.
   ''' </summary>
   Public ReadOnly Property ItemByIndex(ByVal intPositionIndex As Integer) As Object
      Get
         If ((intPositionIndex < 1) Or (intPositionIndex > mcolItems.Count)) Then
            Throw New ArgumentException("No item at position " & intPositionIndex & " of " & mcolItems.Count & ".", NameOf(intPositionIndex))
         End If
         Return mcolItems(intPositionIndex)
      End Get
   End Property

   ''' <summary>
   ''' The item stored under the key. A key that is not there raises an ArgumentException.
   ''' </summary>
   Public ReadOnly Property ItemByKey(ByVal strKey As String) As Object
      Get
         If (Not ItemExistsByKeyInternal(strKey)) Then
            Throw New ArgumentException("No item with the key '" & strKey & "'.", NameOf(strKey))
         End If
         Return mcolItems(strKey)
      End Get
   End Property
#End Region

#Region "Public Class Methods"
   ''' <summary>
   ''' Appends the item without a key.
   ''' </summary>
   Public Function Add(ByVal objItem As Object) As Boolean
      mcolItems.Add(objItem)
      Return True
   End Function

   ''' <summary>
   ''' Appends the item under the key. An empty key adds it without one; a key already in use
   ''' adds nothing and returns False.
   ''' </summary>
   Public Function Add(ByVal objItem As Object, ByVal strKey As String) As Boolean
      If (String.IsNullOrEmpty(strKey)) Then Return Add(objItem)
      If (ItemExistsByKeyInternal(strKey)) Then Return False

      mcolItems.Add(objItem, strKey)
      Return True
   End Function

   ''' <summary>
   ''' Inserts the item without a key after the given position: 0 (or less) puts it first, Count
   ''' (or more) puts it last.
   ''' </summary>
   Public Function Add(ByVal objItem As Object, ByVal intInsertAfter As Integer) As Boolean
      Return InsertAt(objItem, Nothing, intInsertAfter + 1)
   End Function

   ''' <summary>
   ''' Inserts the item under the key after the item stored under strInsertAfterKey. An empty
   ''' after-key appends. A key already in use or an after-key not found adds nothing and returns
   ''' False.
   ''' </summary>
   Public Function Add(ByVal objItem As Object, ByVal strKey As String, ByVal strInsertAfterKey As String) As Boolean
      If (String.IsNullOrEmpty(strInsertAfterKey)) Then Return Add(objItem, strKey)
      If (Not ItemExistsByKeyInternal(strInsertAfterKey)) Then Return False

      Return InsertAt(objItem, strKey, PositionOfKey(strInsertAfterKey) + 1)
   End Function

   ''' <summary>
   ''' Inserts the item without a key before the given position: 1 (or less) puts it first, past
   ''' Count puts it last.
   ''' </summary>
   Public Function AddBefore(ByVal objItem As Object, ByVal intInsertBefore As Integer) As Boolean
      Return InsertAt(objItem, Nothing, intInsertBefore)
   End Function

   ''' <summary>
   ''' Inserts the item under the key before the item stored under strInsertBeforeKey. An empty
   ''' before-key appends. A key already in use or a before-key not found adds nothing and returns
   ''' False.
   ''' </summary>
   Public Function AddBefore(ByVal objItem As Object, ByVal strKey As String, ByVal strInsertBeforeKey As String) As Boolean
      If (String.IsNullOrEmpty(strInsertBeforeKey)) Then Return Add(objItem, strKey)
      If (Not ItemExistsByKeyInternal(strInsertBeforeKey)) Then Return False

      Return InsertAt(objItem, strKey, PositionOfKey(strInsertBeforeKey))
   End Function

   Public Overridable Sub Clear()
      mcolItems.Clear()
   End Sub

   ''' <summary>
   ''' Empties the collection, first disposing each item that can be disposed when asked to.
   ''' </summary>
   Public Overridable Sub ClearCollection(Optional ByVal blnDisposeChildObjects As Boolean = True)
      If (blnDisposeChildObjects) Then
         For Each objItem As Object In mcolItems
            If (TypeOf objItem Is IDisposable) Then
               Try
                  DirectCast(objItem, IDisposable).Dispose()
               Catch ex As Exception
                  If (Not mobjDiagnostics Is Nothing) AndAlso (mobjDiagnostics.IsTraceOn) Then
                     mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, ex.Message)
                  End If
               End Try
            End If
         Next
      End If

      Me.Clear()
   End Sub

   Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
      Return mcolItems.GetEnumerator()
   End Function

   Public Overridable Function IsEmpty() As Boolean
      Return (mcolItems.Count = 0)
   End Function

   Public Overridable Function ItemExists(ByVal strKey As String) As Boolean
      Return ItemExistsByKeyInternal(strKey)
   End Function

   Public Overridable Function ItemExists(ByVal intPositionIndex As Integer) As Boolean
      Return ((intPositionIndex >= 1) And (intPositionIndex <= mcolItems.Count))
   End Function

   ''' <summary>
   ''' Removes the item stored under the key. Returns False, removing nothing, when the key is
   ''' not there.
   ''' </summary>
   Public Overridable Function Remove(ByVal strKey As String) As Boolean
      If (Not ItemExistsByKeyInternal(strKey)) Then Return False

      mcolItems.Remove(strKey)
      Return True
   End Function

   ''' <summary>
   ''' Removes the item at the 1-based position. A position outside 1 to Count raises an
   ''' ArgumentException.
   ''' </summary>
   Public Overridable Sub RemoveAt(ByVal intPositionIndex As Integer)
      If ((intPositionIndex < 1) Or (intPositionIndex > mcolItems.Count)) Then
         Throw New ArgumentException("No item at position " & intPositionIndex & " of " & mcolItems.Count & ".", NameOf(intPositionIndex))
      End If

      mcolItems.Remove(intPositionIndex)
   End Sub
#End Region

#Region "Public Class Destructor"
   Protected Overridable Sub Dispose(ByVal blnDisposing As Boolean)
      If (Not mblnDisposedValue) Then
         If (blnDisposing) Then
            Call ClearCollection(True)
         End If
         mobjDiagnostics = Nothing
      End If
      mblnDisposedValue = True
   End Sub

   Public Sub Dispose() Implements IDisposable.Dispose
      Dispose(True)
      GC.SuppressFinalize(Me)
   End Sub
#End Region

#Region "Private Class Methods"
   Private Function ItemExistsByKeyInternal(ByVal strKey As String) As Boolean
      If (String.IsNullOrEmpty(strKey)) Then Return False
      Return mcolItems.Contains(strKey)
   End Function

   ''' <summary>
   ''' The 1-based position of the item stored under an existing key.
   ''' </summary>
   Private Function PositionOfKey(ByVal strKey As String) As Integer
      Dim objTarget As Object = mcolItems(strKey)

      For intPos As Integer = 1 To mcolItems.Count
         If (mcolItems(intPos) Is objTarget) Then Return intPos
      Next
      Return 0
   End Function

   ''' <summary>
   ''' Puts the item at the 1-based position, clamped to 1 .. Count + 1, under the key if one is
   ''' given.
   ''' </summary>
   Private Function InsertAt(ByVal objItem As Object, ByVal strKey As String, ByVal intPosition As Integer) As Boolean
      If (Not String.IsNullOrEmpty(strKey)) AndAlso (ItemExistsByKeyInternal(strKey)) Then Return False
      If (String.IsNullOrEmpty(strKey)) Then strKey = Nothing

      If (intPosition > mcolItems.Count) Then
         mcolItems.Add(objItem, strKey)
      Else
         If (intPosition < 1) Then intPosition = 1
         mcolItems.Add(objItem, strKey, Before:=intPosition)
      End If
      Return True
   End Function
#End Region

End Class
