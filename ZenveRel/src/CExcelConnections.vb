''' <summary>
''' Holds a project's workbook connections as a collection keyed by a single upper-case letter from
''' A to Z. Each connection names a workbook, carries a note and, once found, a link to the matching
''' open Excel workbook. Adds, renames and deletes go through this class, which keeps the base
''' collection key equal to each connection's Letter, flags the shared Dirty object and tells
''' listeners through the Added, Changed, Deleted and letter-rename events. SynchExcelReferences
''' asks the shared CExcelApps to refresh and then links each open workbook to every connection
''' whose translated workbook name equals that workbook's name. Core, Dirty and ExcelApps must be
''' assigned before these calls, and most methods log errors through Diagnostics when tracing is on
''' and then carry on.
''' </summary>
<ComClass()> _
Public Class CExcelConnections
  Inherits FTCollection.CGeneric_Collection
   
   Private mobjDiagnostics                      As EvlaRo.CDiag              'local copy
   ''' <summary>
   ''' Every add, update and delete sets its Dirty flag to True, so it must be assigned before any
   ''' of those run; otherwise the assignment raises an error that the handler logs.
   ''' </summary>
   Private mobjDirty                            As JalriRel.CDirty                    'local copy
   ''' <summary>
   ''' Used to translate each connection's stored WorkbookName before it is compared with a live
   ''' workbook's Name, both in ConnectionExists and in StoreWorkbookReferenceWithConnection.
   ''' </summary>
   Private mobjCore                             As JalriRel.CCore                     'local copy
   
   ''' <summary>
   ''' SynchExcelReferences refreshes this object and then walks its apps and their workbooks to
   ''' find live links.
   ''' </summary>
   Private mobjExcelApps                        As CExcelApps                       'local copy
   
   Public Event ExcelConnectionAdded(ByVal objExcelConnection As CExcelConnection)

   ''' <summary>
   ''' The original letter is passed separately because the connection already carries its new
   ''' letter when this event is raised.
   ''' </summary>
   Public Event ExcelConnectionChanged(ByVal objExcelConnection As CExcelConnection, _
                                       ByVal strOriginalLetter As String)
   ''' <summary>
   ''' Raised by DeleteExcelConnection, and once per connection by DeleteAllExcelConnections when
   ''' that method is asked to raise events.
   ''' </summary>
   Public Event ExcelConnectionDeleted(ByVal strLetter As String)
   Public Event HighlightExcelConnectionEvent(ByVal strLetter As String)
   ''' <summary>
   ''' Raised only through UpdateWorkbookLetterInAllActions, after a connection's letter has changed
   ''' and the collection has been rekeyed.
   ''' </summary>
   Public Event UpdateWorkbookLetterInAllActionsEvent(ByVal strOldLetter As String, _
                                                      ByVal strNewLetter As String)

Public Property Core() As JalriRel.CCore
   Get
      Core = mobjCore
   End Get
   Set(ByVal pobjCore As JalriRel.CCore)
      mobjCore = pobjCore
   End Set
End Property

Public Overrides ReadOnly Property Count() As Integer
   Get
      Count = MyBase.Count
   End Get
End Property

Public Property Diagnostics() As EvlaRo.CDiag
   Get
      Diagnostics = mobjDiagnostics
   End Get
   Set(ByVal pobjDiagnostics As EvlaRo.CDiag)
      Dim objExcelConnection As CExcelConnection

      ' Pushes the new diagnostics object into every connection already held. Connections added
      ' later through AddExcelConnection pick up the stored value, but AddExcelConnectionByObject
      ' leaves an object's own Diagnostics as it is.
      mobjDiagnostics = pobjDiagnostics
      
      For Each objExcelConnection In Me
         objExcelConnection.Diagnostics = pobjDiagnostics
      Next  'objExcelConnection
   End Set
End Property

Public Property Dirty() As JalriRel.CDirty
   Get
      Dirty = mobjDirty
   End Get
   Set(ByVal pobjDirty As JalriRel.CDirty)
      mobjDirty = pobjDirty
   End Set
End Property

Public Property ExcelApps() As CExcelApps
   Get
      ExcelApps = mobjExcelApps
   End Get
   Set(ByVal pobjExcelApps As CExcelApps)
      mobjExcelApps = pobjExcelApps
   End Set
End Property

''' <summary>
''' Returns Nothing for an unknown position instead of raising an error, and Item performs the same
''' lookup. ConnectionExists walks positions from 1 to Count through this property.
''' </summary>
Public ReadOnly Property ExcelConnection(intPositionIndex As Integer) As CExcelConnection
   Get
      If MyBase.ItemExists(intPositionIndex) Then
         ExcelConnection = CType(MyBase.ItemByIndex(intPositionIndex), CExcelConnection)
      Else
         ExcelConnection = Nothing
      End If  'ItemExists(intPositionIndex)
   End Get
End Property

''' <summary>
''' Looks up by key, which is the connection's letter, and returns Nothing when the key is absent;
''' ItemByStrKey does the same.
''' </summary>
Public ReadOnly Property ExcelConnection(strKey As String) As CExcelConnection
   Get
      If MyBase.ItemExists(strKey) Then
         ExcelConnection = CType(MyBase.ItemByKey(strKey), CExcelConnection)
      Else
         ExcelConnection = Nothing
      End If  'ItemExists(strKey)
   End Get
End Property

Public ReadOnly Property Item(intPositionIndex As Integer) As CExcelConnection
   Get
      If MyBase.ItemExists(intPositionIndex) Then
         Item = CType(MyBase.ItemByIndex(intPositionIndex), CExcelConnection)
      Else
         Item = Nothing
      End If  'ItemExists(intPositionIndex)
   End Get
End Property

Public ReadOnly Property ItemByStrKey(strKey As String) As CExcelConnection
   Get
      If MyBase.ItemExists(strKey) Then
         ItemByStrKey = CType(MyBase.ItemByKey(strKey), CExcelConnection)
      Else
         ItemByStrKey = Nothing
      End If  'ItemExists(strKey)
   End Get
End Property

''' <summary>
''' Adds a connection for a letter, or updates the existing one that has the same letter, and
''' returns True on success. An existing letter goes to UpdateExcelConnection with the same old and
''' new letter, so only the workbook name and the note can change, and no rekeying or letter-rename
''' event follows.
''' </summary>
Public Function AddExcelConnection(strLetter As String, _
                                   strWorkbookName As String, _
                                   strNote As String) As Boolean
Dim blnOK            As Boolean
Dim objExcelConnection As CExcelConnection

   On Error GoTo ErrorHandler
   
   'Start with failure and try for success!
   blnOK = False
   objExcelConnection = Nothing
   
   'Data validation
   Dim dataOK As Boolean: dataOK = False
   ' dataOK ends True when the letter is invalid: not exactly one character after upper-casing, or
   ' outside codes 65 to 90. For example, "b" becomes "B" with Asc 66 and is accepted. "1" (Asc
   ' 49) or " a" (two characters, since nothing is trimmed here) makes the function exit early,
   ' before ExitProc, so the result stays False.
   strLetter = UCase(strLetter)
   If Len(strLetter) <> 1 Then
      dataOK = True
   Else
      If (Asc(strLetter) < 65) Or (Asc(strLetter) > 90) Then
         dataOK = True
      End If
   End If
   If dataOK Then Exit Function

   'Test for the existence of another ExcelConnection with this letter
   If Me.ItemExists(strLetter) Then
      Call UpdateExcelConnection(strLetter, strLetter, strWorkbookName, strNote)
   Else
      'Doesn't exist - Create a new instance of an objExcelConnection
      objExcelConnection = New CExcelConnection
      With objExcelConnection
         ' A new connection gets the collection's current diagnostics object before it is added.
         .Diagnostics = mobjDiagnostics
         .Letter = strLetter
         .WorkbookName = strWorkbookName
         .Note = strNote
      End With 'objExcelConnection
      
      'Notify DA Core of the new object
      If Not AddExcelConnectionByObject(objExcelConnection) Then Exit Function
      
   End If  'Me.ItemExists(strLetter)
   
   'Finished
   blnOK = True
   
ExitProc:
   On Error Resume Next
   AddExcelConnection = blnOK
   objExcelConnection = Nothing
   Exit Function
   
' Shared error pattern: the error number and text are captured first, then logged in red when
' diagnostics exist and tracing is on. Resume Next then continues at the statement after the one
' that failed, so later steps such as events and the Dirty flag still run.
ErrorHandler:
   Dim lngErrNumber As Integer = Err.Number
   Dim strErrDescription As String = Err.Description
   If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
      Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
   End If
   Resume Next
   
End Function

''' <summary>
''' Adds a prepared connection with its own Letter as the key. It returns False when
''' LetterIsAvailable reports the letter as empty or already in use; otherwise it raises
''' ExcelConnectionAdded and marks the project dirty. The letter is checked here for emptiness and
''' duplicates but not for the A to Z range, which AddExcelConnection checks before calling.
''' </summary>
Public Function AddExcelConnectionByObject(objExcelConnection As CExcelConnection) As Boolean
Dim blnOK      As Boolean

   On Error GoTo ErrorHandler
   
   'Start with failure and try for success
   blnOK = False
   
   'Launch class intitialize code to activate new object and palce in the collection
   With objExcelConnection
      If Me.LetterIsAvailable(.Letter) = False Then
         Exit Function
      End If
         
      ' Keying by Letter is what lets ItemExists and ExcelConnection(strKey) find this entry by
      ' its letter later.
      Call MyBase.Add(objExcelConnection, objExcelConnection.Letter)
      
      'Raise a Connection Added event
      RaiseEvent ExcelConnectionAdded(objExcelConnection)
   End With  'objExcelConnection
   
   'Flag changes as being unsaved
   mobjDirty.Dirty = True
   
   'Finished
   blnOK = True
   
ExitProc:
   On Error Resume Next
   AddExcelConnectionByObject = blnOK
   Exit Function
   
ErrorHandler:
   Dim lngErrNumber As Integer = Err.Number
   Dim strErrDescription As String = Err.Description
   If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
      Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
   End If
   Resume Next
   
End Function

''' <summary>
''' Empties the collection without raising ExcelConnectionDeleted or setting Dirty, unlike
''' DeleteAllExcelConnections, and discards any exception.
''' </summary>
Public Overrides Sub Clear()
   Try
      'Clear all members of the collection
      MyBase.Clear()
   Catch ex As Exception
   End Try
End Sub

''' <summary>
''' Drops the live link from every connection bound to the given workbook object, compared by
''' reference. Names and notes stay intact, so a later SynchExcelReferences can relink them.
''' </summary>
Public Function ClearWorkbookReference(objLiveExcelWorkbook As Excel.Workbook) As Boolean

Dim objExcelConnection        As CExcelConnection

   On Error GoTo ErrorHandler
   
   For Each objExcelConnection In Me
      With objExcelConnection
         If .LiveExcelWorkbook Is objLiveExcelWorkbook Then
            .LiveExcelWorkbook = Nothing  'Clear the link!
         End If  ' .LiveExcelWorkbook Is objLiveExcelWorkbook
      End With 'objExcelConnection
   Next  'objExcelConnection
   
   
ExitFunction:
   On Error Resume Next
   Exit Function
   
ErrorHandler:
   Dim lngErrNumber As Integer = Err.Number
   Dim strErrDescription As String = Err.Description
   If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
      Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
   End If
   Resume Next
   
End Function

''' <summary>
''' Finds the first connection whose workbook name, after Core translation, equals the name of the
''' wrapped workbook. The optional ByRef strLetter receives that connection's letter and is left
''' unchanged when nothing matches. Example: if connection C's WorkbookName translates to the
''' wrapped workbook's name, the function returns True and strLetter becomes C.
''' </summary>
Public Function ConnectionExists(objExcelWorkbook As CExcelWorkbook, _
                                 Optional ByRef strLetter As String = "") As Boolean
Dim blnOK                     As Boolean
Dim objExcelConnection        As CExcelConnection
Dim lngCnt                    As Integer

   On Error GoTo ErrorHandler
   
   'Start with failure and try for success
   blnOK = False
   
   With Me
      For lngCnt = 1 To .Count
         objExcelConnection = .ExcelConnection(lngCnt)
         If mobjCore.TranslateEntireString(objExcelConnection.WorkbookName) = objExcelWorkbook.ExcelWorkbook.Name Then
            blnOK = True
            strLetter = objExcelConnection.Letter
            Exit For
         End If
      Next
   End With  'Me
   
   'Finished
   ConnectionExists = blnOK
   
ExitFunction:
   On Error Resume Next
   objExcelConnection = Nothing
   Exit Function
   
ErrorHandler:
   Dim lngErrNumber As Integer = Err.Number
   Dim strErrDescription As String = Err.Description
   If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
      Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
   End If
   Resume Next
   
End Function

''' <summary>
''' Removes the connection under its letter key, then raises the Deleted event and marks the project
''' dirty.
''' </summary>
Public Sub DeleteExcelConnection(strLetter As String)
'Deletes the passed ExcelConnection from the collection

   On Error GoTo ErrorHandler
   
   MyBase.Remove(strLetter)

   'Metaphor event
   RaiseEvent ExcelConnectionDeleted(strLetter)

   'Flag changes as being unsaved
   mobjDirty.Dirty = True

ExitSub:  ' Pro-forma entry
   On Error Resume Next
   Exit Sub
   
ErrorHandler:
   Dim lngErrNumber As Integer = Err.Number
   Dim strErrDescription As String = Err.Description
   If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
      Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
   End If
   ' Unlike most handlers in this class, this one resumes at ExitSub, so a failed removal raises
   ' no Deleted event and leaves Dirty unset.
   Resume ExitSub
   
End Sub

Public Sub DeleteAllExcelConnections(blnRaiseEvents As Boolean)
'Resets the collection of ExcelConnections

Dim objExcelConnection As CExcelConnection

   On Error GoTo ErrorHandler
   
   'Empty the collection
   If blnRaiseEvents Then
      ' Events are raised while the items are still present, before the base Clear, so handlers
      ' can still look up each letter.
      For Each objExcelConnection In Me
         RaiseEvent ExcelConnectionDeleted(objExcelConnection.Letter)
      Next  'objExcelConnection
   End If

   ' Dirty is set even when the collection was already empty.
   Call MyBase.Clear()
      
   'Flag changes as being unsaved
   mobjDirty.Dirty = True

ExitSub:  ' Pro-forma entry
   On Error Resume Next
   Exit Sub
   
ErrorHandler:
   Dim lngErrNumber As Integer = Err.Number
   Dim strErrDescription As String = Err.Description
   If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
      Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
   End If
   Resume Next
   
End Sub

''' <summary>
''' Sets LastTargeted on each connection linked to this workbook object and clears it on all others,
''' so afterwards only connections sharing that one workbook are flagged. Passing Nothing flags
''' every connection that has no live link, because Nothing Is Nothing is True.
''' </summary>
Public Sub FlagLastTargetedConnection(objLiveExcelWorkbook As Excel.Workbook)
Dim objExcelConnection        As CExcelConnection

   On Error GoTo ErrorHandler
   
   'Set all "IsLastTargeted" flags to False unless it is the one the 'copying workbook' is linked to
   For Each objExcelConnection In Me
      With objExcelConnection
         If .LiveExcelWorkbook Is objLiveExcelWorkbook Then
            .LastTargeted = True
         Else
            .LastTargeted = False
         End If
      End With 'objExcelConnection
   Next  'objExcelConnection
   
   
ExitFunction:
   On Error Resume Next
   Exit Sub
   
ErrorHandler:
   Dim lngErrNumber As Integer = Err.Number
   Dim strErrDescription As String = Err.Description
   If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
      Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
   End If
   Resume Next

End Sub

''' <summary>
''' Searches linearly on each connection's Letter property rather than on the key, and returns the
''' first match or Nothing. The passed letter is not trimmed or upper-cased, so it must already
''' match the stored form.
''' </summary>
Public Function GetConnectionFromLetter(strLetter As String) As CExcelConnection
Dim objExcelConnection        As CExcelConnection

   On Error GoTo ErrorHandler
   
   GetConnectionFromLetter = Nothing
   
   For Each objExcelConnection In Me
      With objExcelConnection
         If .Letter = strLetter Then
            GetConnectionFromLetter = objExcelConnection
            Exit For
         End If
         
      End With 'objExcelConnection
   Next  'objExcelConnection
   
ExitFunction:
   On Error Resume Next
   objExcelConnection = Nothing
   Exit Function
   
ErrorHandler:
   Dim lngErrNumber As Integer = Err.Number
   Dim strErrDescription As String = Err.Description
   If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
      Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
   End If
   Resume Next
   
End Function

''' <summary>
''' Returns the first connection whose live link is the same workbook object, or Nothing. If Nothing
''' is passed, the first connection without a live link is returned.
''' </summary>
Public Function GetConnectionFromLiveExcelWorkbook(objLiveExcelWorkbook As Excel.Workbook) As CExcelConnection
Dim objExcelConnection        As CExcelConnection

   On Error GoTo ErrorHandler
   
   GetConnectionFromLiveExcelWorkbook = Nothing
   
   For Each objExcelConnection In Me
      With objExcelConnection
         If .LiveExcelWorkbook Is objLiveExcelWorkbook Then
            GetConnectionFromLiveExcelWorkbook = objExcelConnection
            Exit For
         End If
         
      End With 'objExcelConnection
   Next  'objExcelConnection
   
ExitFunction:
   On Error Resume Next
   objExcelConnection = Nothing
   Exit Function
   
ErrorHandler:
   Dim lngErrNumber As Integer = Err.Number
   Dim strErrDescription As String = Err.Description
   If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
      Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
   End If
   Resume Next
   
End Function

''' <summary>
''' Tries the letters A to Z in order, writes the first free one into strLetter and returns True.
''' When all 26 are in use it returns False and leaves strLetter untouched. Example: with A and B
''' taken, the check fails for codes 65 and 66, succeeds at 67, and strLetter becomes C.
''' </summary>
Public Function GetNextAvailableLetter(ByRef strLetter As String) As Boolean
Dim lngCnt              As Integer
Dim blnOK               As Boolean
   
   On Error GoTo ErrorHandler
   
   'Start with failure and try for success
   blnOK = False
   
   With Me
      
      'try ABC.. Z
      For lngCnt = Asc("A") To Asc("Z")
         If LetterIsAvailable(Chr(lngCnt)) Then
            blnOK = True
            Exit For
         End If  'LetterIsAvailable(Chr(lngCnt))
      Next  'lngCnt
      
      If blnOK Then
         ' lngCnt still holds the code of the free letter because Exit For left the loop at that
         ' value; after a full loop it would be 91, which this guard keeps from being used.
         strLetter = Chr(lngCnt)
      End If  'blnOK
   End With  'Me
   
   'Finished
   GetNextAvailableLetter = blnOK
   
ExitFunction:
   On Error Resume Next
   Exit Function
   
ErrorHandler:
   Dim lngErrNumber As Integer = Err.Number
   Dim strErrDescription As String = Err.Description
   If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
      Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
   End If
   Resume Next

End Function

''' <summary>
''' Only raises the highlight event; the letter is not checked against the collection.
''' </summary>
Public Sub HighlightExcelConnection(strLetter As String)

   On Error GoTo ErrorHandler
   
   RaiseEvent HighlightExcelConnectionEvent(strLetter)
   
ExitSub:  ' Pro-forma entry
   On Error Resume Next
   Exit Sub
   
ErrorHandler:
   Dim lngErrNumber As Integer = Err.Number
   Dim strErrDescription As String = Err.Description
   If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
      Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
   End If
   Resume Next
   
End Sub

''' <summary>
''' Performs a key lookup in which any exception from the base is swallowed, giving False.
''' </summary>
Public Overrides Function ItemExists(strLetter As String) As Boolean
Dim blnItemExists As Boolean
   
   Try
      'Check for an existing object with the passed key
      blnItemExists = MyBase.ItemExists(strLetter)
   Catch ex As Exception
   End Try
   ItemExists = blnItemExists
   
End Function

Public Function ItemExistsByKey(strKey As String) As Boolean
Dim blnItemExists As Boolean

   Try
      'Check for an existing object with the passed key
      blnItemExists = MyBase.ItemExists(strKey)
   Catch ex As Exception
   End Try
   ItemExistsByKey = blnItemExists

End Function

''' <summary>
''' Performs a position check in which exceptions are swallowed, giving False.
''' </summary>
Public Function ItemExistsByPosIndex(intPositionIndex As Integer) As Boolean
Dim blnItemExists As Boolean

   Try
      'Check for an existing object at the passed position
      blnItemExists = MyBase.ItemExists(intPositionIndex)
   Catch ex As Exception
   End Try
   ItemExistsByPosIndex = blnItemExists
   
End Function

''' <summary>
''' Returns the live workbook of the first connection flagged by FlagLastTargetedConnection, or
''' Nothing when none is flagged; the flagged connection's own link may also be Nothing.
''' </summary>
Public Function LastTargetedWorkbook() As Excel.Workbook
Dim objExcelConnection        As CExcelConnection

   On Error GoTo ErrorHandler

   LastTargetedWorkbook = Nothing
   
   For Each objExcelConnection In Me
      With objExcelConnection
         If .LastTargeted Then
            LastTargetedWorkbook = .LiveExcelWorkbook
            Exit For
         End If
      End With 'objExcelConnection
   Next  'objExcelConnection
   
ExitFunction:
   On Error Resume Next
   Exit Function
   
ErrorHandler:
   Dim lngErrNumber As Integer = Err.Number
   Dim strErrDescription As String = Err.Description
   If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
      Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
   End If
   Resume Next

End Function

''' <summary>
''' Trims and upper-cases its own copy of the letter, since the parameter is passed ByVal, then
''' scans every connection's Letter. A blank letter gives False, and so does a match, because Exit
''' Function leaves before blnOK reaches the result. Only an unused, non-empty letter gives True,
''' and the A to Z range is not checked here.
''' </summary>
Public Function LetterIsAvailable(strLetter As String) As Boolean
Dim objExcelConnection        As CExcelConnection
Dim blnOK            As Boolean
   
   On Error GoTo ErrorHandler
   
   'Start with failure and try for success
   blnOK = False
   
   strLetter = UCase(Trim(strLetter))
   
   With Me
      If strLetter = "" Then
         'ignore
      Else
         For Each objExcelConnection In Me
            If objExcelConnection.Letter = strLetter Then
               Exit Function
            End If  'objExcelConnection.Letter = strLetter
         Next  'objExcelConnection
         'Finished - Didn't find a matching key
         blnOK = True
      End If
   End With  'Me
   
   'Finished
   LetterIsAvailable = blnOK
   
ExitFunction:
   On Error Resume Next
   objExcelConnection = Nothing
   Exit Function
   
ErrorHandler:
   Dim lngErrNumber As Integer = Err.Number
   Dim strErrDescription As String = Err.Description
   If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
      Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
   End If
   Resume Next
   
End Function

''' <summary>
''' Binds the given open workbook to every connection whose translated WorkbookName equals its Name,
''' so several connections may share one workbook. It only sets links; connections that do not match
''' keep whatever link they had.
''' </summary>
Public Function StoreWorkbookReferenceWithConnection(objLiveWorkbook As Excel.Workbook) As Boolean

Dim objExcelConnection        As CExcelConnection

   On Error GoTo ErrorHandler
   
   If Me.Count > 0 Then
      For Each objExcelConnection In Me
         If objLiveWorkbook.Name = mobjCore.TranslateEntireString(objExcelConnection.WorkbookName) Then
            objExcelConnection.LiveExcelWorkbook = objLiveWorkbook    'Store the live connection
         End If
      Next  'objExcelConnection
   End If  'Me.Count > 0
   
ExitFUnction:
   On Error Resume Next
   Exit Function
   
ErrorHandler:
   Dim lngErrNumber As Integer = Err.Number
   Dim strErrDescription As String = Err.Description
   If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
      Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
   End If
   Resume Next
   
End Function

''' <summary>
''' Refreshes the Excel app list first, so the workbooks walked below reflect what is open now, then
''' offers each open workbook to StoreWorkbookReferenceWithConnection. Links are added or replaced
''' but never cleared here. A connection whose workbook has closed keeps its old link until
''' ClearWorkbookReference or a workbook name change removes it.
''' </summary>
Public Sub SynchExcelReferences()
Dim objExcelWorkbook       As CExcelWorkbook
Dim objExcelApp            As CExcelApp

   On Error GoTo ErrorHandler
   
   Call mobjExcelApps.RefreshExcelAppsAndWorkbooks()
   
   'Look for "live links" to Excel objects for each pass/fail mapping and record said link
   With Me
      For Each objExcelApp In mobjExcelApps
         For Each objExcelWorkbook In objExcelApp.ExcelWorkbooks
            Call StoreWorkbookReferenceWithConnection(objExcelWorkbook.ExcelWorkbook)
         Next
      Next
   End With 'Me
   
   
ExitSub:   'Pro-forma entry
   On Error Resume Next
   Exit Sub
   
ErrorHandler:
   Dim lngErrNumber As Integer = Err.Number
   Dim strErrDescription As String = Err.Description
   If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
      Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
   End If
   Resume Next
   
End Sub

''' <summary>
''' Changes a connection found by its current letter: its letter, its workbook name and, when
''' blnUpdateNote is True, its note. It does nothing when the original letter is unknown, when
''' nothing differs, or when the new letter belongs to another connection.
''' </summary>
Public Sub UpdateExcelConnection(strOrigLetter As String, _
                                 strNewLetter As String, _
                                 strWorkbookName As String, _
                                 strNote As String, _
                                 Optional blnUpdateNote As Boolean = True)
Dim objExcelConnection        As CExcelConnection
Dim objOtherConnection        As CExcelConnection

   On Error GoTo ErrorHandler
   
   'update the passed ExcelConnection
   objExcelConnection = Me.ExcelConnection(strOrigLetter)
   
   'Get out of here if Letter not recognised
   If objExcelConnection Is Nothing Then
      Exit Sub
   End If  'objExcelConnection Is Nothing
   
   'Data validation
   strNewLetter = UCase(Trim(strNewLetter))

   With objExcelConnection
      ' With blnUpdateNote False, a differing note still gets past this check, and the update then
      ' runs with the note left as it was.
      If .Letter = strNewLetter And .WorkbookName = strWorkbookName And .Note = strNote Then
         Exit Sub  'Exit as there are no textual changes required
      End If
      
      'Exit if the new letter already belongs to another ExcelConnection
      objOtherConnection = Me.ExcelConnection(strNewLetter)
      ' A lookup that returns this same object covers a call that keeps the letter, such as the
      ' one AddExcelConnection makes.
      If Not objOtherConnection Is Nothing Then
         If Not objOtherConnection Is objExcelConnection Then
            Exit Sub
         End If
      End If
      
      'Update the ExcelConnection
      .Letter = strNewLetter
      If .WorkbookName <> strWorkbookName Then  'If the linked Workbook changed, then remove any Excel link. A RefreshExcelApps will fix it
         ' Clearing the link before the Synch below means that a renamed workbook which is not
         ' open ends up with no link.
         .LiveExcelWorkbook = Nothing
         .WorkbookName = strWorkbookName
      End If
      
      If blnUpdateNote Then
         .Note = strNote
      End If
      
      'This also requires the associated Hash to be changed
      If strOrigLetter <> strNewLetter Then
         ' The key must follow the letter, so the entry is removed under the old key before it is
         ' added under the new one; otherwise key lookups by the new letter would miss it.
         ' Example: renaming A to D leaves key D holding the same object, and key A free.
         Call MyBase.Remove(strOrigLetter)
         Call MyBase.Add(objExcelConnection, strNewLetter)
      End If
      
      'If the passorfail letter has changed then we have to update any pass/fail mapping that uses the value
      Call SynchExcelReferences()
      
      ' Letter-rename listeners are told only after rekeying and relinking, and before
      ' ExcelConnectionChanged is raised.
      If strOrigLetter <> strNewLetter Then
         Call UpdateWorkbookLetterInAllActions(strOrigLetter, strNewLetter)
      End If
      
      'Raise a Connection Changed event
      RaiseEvent ExcelConnectionChanged(objExcelConnection, _
                                        strOrigLetter)
      
      'Flag changes as being unsaved
      mobjDirty.Dirty = True
      
   End With  'objExcelConnection

ExitSub:  ' Pro-forma entry
   On Error Resume Next
   objExcelConnection = Nothing
   Exit Sub
   
ErrorHandler:
   Dim lngErrNumber As Integer = Err.Number
   Dim strErrDescription As String = Err.Description
   If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
      Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
   End If
   Resume Next
   
End Sub

''' <summary>
''' Private relay for the letter-rename event; UpdateExcelConnection calls it only when the letter
''' has actually changed.
''' </summary>
Private Sub UpdateWorkbookLetterInAllActions(strOldLetter As String, _
                                             strNewLetter As String)
            
   On Error GoTo ErrorHandler
   
   RaiseEvent UpdateWorkbookLetterInAllActionsEvent(strOldLetter, strNewLetter)

ExitSub:
   On Error Resume Next
   Exit Sub
   
ErrorHandler:
   Dim lngErrNumber As Integer = Err.Number
   Dim strErrDescription As String = Err.Description
   If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
      Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
   End If
   Resume Next
      
End Sub
End Class
