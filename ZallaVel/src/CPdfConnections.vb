' Keeps PDF connections keyed by a single uppercase letter A to Z, and links each one to the open
' Acrobat document whose file name matches its translated PdfName. Successful adds, edits and
' deletes update the base collection under the letter key, set the shared CDirty flag and raise
' events so UI code and action lists can follow. SynchIPDDomDocRefs refreshes PdfDocs and passes
' each open document to StoreIPDDomDocRefWithConnection. FlagLastTargetedConnection and
' LastTargetedIPDDomDoc then mark and read back the last document targeted. Dirty must be set
' before any change, and Core and PdfDocs before any matching; Diagnostics is optional.
Imports JalriRel
Imports GalvoTra
Imports EvlaRo
Imports AcrobatAccessLib

''' <summary>
''' ComClass exposes the collection's public members and events to COM clients.
''' </summary>
<ComClass()> _
Public Class CPdfConnections
    Inherits FTCollection.CGeneric_Collection

    ''' <summary>
    ''' Optional tracer: every use is guarded by a Nothing check and IsTraceOn, and the Diagnostics
    ''' setter hands it on to each connection.
    ''' </summary>
    Private mobjDiagnostics As CDiag
    ''' <summary>
    ''' Shared change flag, set to True after each add, update and delete. It is used without a
    ''' Nothing check, so it must be assigned before those calls.
    ''' </summary>
    Private mobjDirty As CDirty
    ''' <summary>
    ''' Supplies TranslateEntireString, which is applied to each stored PdfName before it is
    ''' compared with a live document's file name.
    ''' </summary>
    Private mobjCore As CCore
    ''' <summary>
    ''' Set of open PDF documents that SynchIPDDomDocRefs refreshes and walks to relink connections.
    ''' </summary>
    Private mobjPdfDocs As CPdfDocs


    ''' <summary>
    ''' These events let UI code react to highlight requests, additions, changes (which carry the
    ''' letter from before the change), deletions by letter, and letter renames that action lists
    ''' must follow.
    ''' </summary>
    Public Event HighlightPdfConnectionEvent(ByVal strLetter As String)
    Public Event PdfConnectionAdded(ByVal objPdfConnection As CPdfConnection)
    Public Event PdfConnectionChanged(ByVal objPdfConnection As CPdfConnection, ByVal strOriginalLetter As String)
    Public Event PdfConnectionDeleted(ByVal strLetter As String)
    Public Event UpdatePdfConnectionLetterInAllActionsEvent(ByVal strOldLetter As String, ByVal strNewLetter As String)


    Public Property Core() As CCore
        Get
            Core = mobjCore
        End Get
        Set(ByVal Value As CCore)
            mobjCore = Value
        End Set
    End Property

    Public Overrides ReadOnly Property Count() As Integer
        Get
            Count = MyBase.Count
        End Get
    End Property

    Public Property Diagnostics() As CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(ByVal Value As CDiag)
            Dim objPdfConnection As CPdfConnection

            ' Stores the tracer, then pushes it to every connection already held. Connections
            ' added later through AddPdfConnection get it there, but objects passed straight to
            ' AddPdfConnectionByObject keep whatever tracer they had.
            mobjDiagnostics = Value
            For Each objPdfConnection In Me
                objPdfConnection.Diagnostics = Value
            Next
        End Set
    End Property

    Public Property Dirty() As CDirty
        Get
            Dirty = mobjDirty
        End Get
        Set(ByVal Value As CDirty)
            mobjDirty = Value
        End Set
    End Property

    Public ReadOnly Property PdfConnection(ByVal intPositionIndex As Integer) As CPdfConnection
        Get
            ' Returns Nothing for a missing position instead of letting the base collection fail;
            ' Item behaves the same way.
            If MyBase.ItemExists(intPositionIndex) Then
                PdfConnection = MyBase.ItemByIndex(intPositionIndex)
            Else
                PdfConnection = Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property PdfConnection(ByVal strKey As String) As CPdfConnection
        Get
            ' Looks up by letter key and returns Nothing when the key is absent; ItemByStrKey is
            ' the same lookup.
            If MyBase.ItemExists(strKey) Then
                PdfConnection = MyBase.ItemByKey(strKey)
            Else
                PdfConnection = Nothing
            End If
        End Get
    End Property

    Public Property PdfDocs() As CPdfDocs
        Get
            PdfDocs = mobjPdfDocs
        End Get
        Set(ByVal Value As CPdfDocs)
            mobjPdfDocs = Value
        End Set
    End Property

    Public ReadOnly Property Item(ByVal intPositionIndex As Integer) As CPdfConnection
        Get
            If MyBase.ItemExists(intPositionIndex) Then
                Item = MyBase.ItemByIndex(intPositionIndex)
            Else
                Item = Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property ItemByStrKey(ByVal strKey As String) As CPdfConnection
        Get
            If MyBase.ItemExists(strKey) Then
                ItemByStrKey = MyBase.ItemByKey(strKey)
            Else
                ItemByStrKey = Nothing
            End If
        End Get
    End Property

    Public Function AddPdfConnection(ByVal strLetter As String, _
                                     ByVal strPdfName As String, _
                                     ByVal strNote As String) As Boolean

        'this function returns TRUE if the PdfConnection was successfully added without any errors.
        Dim objPdfConnection As CPdfConnection = Nothing

        On Error GoTo ErrorHandler

        AddPdfConnection = False

        'cleanup the letter
        Dim blnErr As Boolean = False
        ' Normalizes the letter: 'b' becomes 'B' and passes, 'AB' fails the length test, and '1'
        ' (code 49) fails the A to Z range of codes 65 to 90. Len is checked first, so Asc never
        ' sees an empty string.
        strLetter = UCase(strLetter)
        If Len(strLetter) <> 1 Then
            blnErr = True
        Else
            If Asc(strLetter) < 65 Or Asc(strLetter) > 90 Then
                blnErr = True
            End If
        End If

        ' An invalid letter falls through with the result still False and nothing changed.
        If blnErr Then
        Else
            ' An existing letter is not duplicated. The call reuses UpdatePDFConnection with the
            ' same old and new letter, so only PdfName and Note can change, and the function still
            ' returns True.
            If Me.ItemExists(strLetter) Then
                Call UpdatePDFConnection(strLetter, strLetter, strPdfName, strNote, True)
            Else
                ' A new connection gets the current tracer before its fields are filled.
                objPdfConnection = New CPdfConnection
                With objPdfConnection
                    .Diagnostics = mobjDiagnostics
                    .Letter = strLetter
                    .PdfName = strPdfName
                    .Note = strNote
                End With

                ' If AddPdfConnectionByObject refuses the letter, the jump skips setting the
                ' result to True.
                If AddPdfConnectionByObject(objPdfConnection) = False Then
                    GoTo AddPdfConnectionCleanup
                End If
            End If

            AddPdfConnection = True

        End If

AddPdfConnectionCleanup:
        On Error Resume Next
        objPdfConnection = Nothing
        Exit Function

ErrorHandler:

        Dim intErr As Integer = Err.Number
        Dim strErr As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErr, strErr, 0, genmTraceLineColor.genmTraceLineColor_Error)
            End If
        End If

        ' Resume Next continues at the statement after the one that failed, so an error is traced
        ' and the remaining steps still run.
        Resume Next

    End Function

    Public Function AddPdfConnectionByObject(ByVal objPdfConnection As CPdfConnection) As Boolean
        'purpose:  use this function to add a PdfConnection to the collection when it is already assembled into a PdfConnection object

        On Error GoTo ErrorHandler

        AddPdfConnectionByObject = False

        With objPdfConnection
            ' Availability is tested on the trimmed, uppercased letter, but the key below is
            ' .Letter as given. Callers should therefore pass a single uppercase letter so the
            ' test and the key agree.
            If LetterIsAvailable(.Letter) = False Then
                Exit Function
            End If

            'Add the PdfConnection
            Call MyBase.Add(objPdfConnection, objPdfConnection.Letter)

            ' Listeners see the connection once it is in the collection, before the dirty flag is
            ' set.
            RaiseEvent PdfConnectionAdded(objPdfConnection)
        End With

        mobjDirty.Dirty = True

        AddPdfConnectionByObject = True

        Exit Function

ErrorHandler:

        Dim intErr As Integer = Err.Number
        Dim strErr As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErr, strErr, 0, genmTraceLineColor.genmTraceLineColor_Error)
            End If
        End If

        Resume Next

    End Function

    Public Overrides Sub Clear()
        ' Empties the collection and discards any exception. Unlike DeleteAllPDFConnections, it
        ' raises no events and leaves the dirty flag alone.
        Try
            MyBase.Clear()
        Catch ex As Exception

        End Try
    End Sub

    Public Function ClearIPDDomDocRef(ByVal objLiveIPDDomDoc As IPDDomDocument) As Boolean
        On Error GoTo ErrorHandler

        Dim objPdfConnection As CPdfConnection

        ' Compares object identity with Is, so only connections holding this exact document
        ' reference are cleared; several are cleared if they share it.
        For Each objPdfConnection In Me
            If objPdfConnection.LiveIPDDomDoc Is objLiveIPDDomDoc Then
                objPdfConnection.LiveIPDDomDoc = Nothing
            End If
        Next objPdfConnection

        On Error Resume Next

        Exit Function

ErrorHandler:

        Dim intErr As Integer = Err.Number
        Dim strErr As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErr, strErr, 0, genmTraceLineColor.genmTraceLineColor_Error)
            End If
        End If

        Resume Next

    End Function

    Public Function ConnectionExists(ByVal objPdfDoc As CPdfDoc, _
                                     Optional ByRef strLetter As String = "") As Boolean
        'this function loops through each connection and compares each connection's PdfName to the passed PdfENT's FileName (DOM Doc's FileName)
        'if it returns true, then it returns the letter of the connection
        Dim objPdfConnection As CPdfConnection = Nothing
        Dim intIndex As Integer
        Dim blnMatch As Boolean = False

        On Error GoTo ErrorHandler

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.genmTraceLineColor_Enter)
                ' The If operator evaluates only the chosen branch, so GetFileName is called only
                ' when objPdfDoc is set.
                Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Inbound params -> (objPdfDoc Is " & If(objPdfDoc Is Nothing, "Nothing!)", "Something!)(objPdfDoc.GetFileName='" & objPdfDoc.GetFileName(False) & "')"), 0, 0, False, genmTraceLineColor.genmTraceLineColor_Data, True, False)
            End If
        End If

        ' With no document, the result stays at its default of False and strLetter is left
        ' untouched.
        If objPdfDoc Is Nothing Then
        Else
            With Me
                ' Walks positions 1 to Count through PdfConnection, which yields Nothing for a
                ' position that does not exist.
                For intIndex = 1 To MyBase.Count
                    objPdfConnection = Me.PdfConnection(intIndex)
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Checking Connection " & objPdfConnection.Letter & " -> (objPdfConnection.PdfName='" & objPdfConnection.PdfName & "')", 0, 0, False, genmTraceLineColor.genmTraceLineColor_Data, True, False)
                        End If
                    End If
                    'Found a match!
                    If mobjCore.TranslateEntireString(objPdfConnection.PdfName) = objPdfDoc.GetFileName(False) Then
                        ' The first connection whose translated PdfName equals the document's file
                        ' name wins. For example, if A and C both name the open file, strLetter
                        ' becomes 'A' and the loop stops.
                        blnMatch = True
                        strLetter = objPdfConnection.Letter
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                Call mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FOUND a matching Connection!  Stop searching.", 0, 0, False, genmTraceLineColor.genmTraceLineColor_Data, True, False)
                            End If
                        End If
                        Exit For
                    End If
                Next intIndex
            End With
            ConnectionExists = blnMatch
        End If

        On Error Resume Next
        objPdfConnection = Nothing
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.genmTraceLineColor_Exit)
            End If
        End If

        Exit Function

ErrorHandler:

        Dim intErr As Integer = Err.Number
        Dim strErr As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErr, strErr, 0, genmTraceLineColor.genmTraceLineColor_Error)
            End If
        End If

        Resume Next
    End Function

    Public Sub DeletePDFConnection(ByVal strLetter As String)
        'this function removes the Connection object for the passed letter and RAISES an event so that the
        'UI controls can update themeselves in case there is something else that needs to be done...

        On Error GoTo ErrorHandler

        ' If Remove raises, for example on an unknown letter, the handler jumps to cleanup, so no
        ' deletion event is raised and the dirty flag is not set.
        MyBase.Remove(strLetter)

        RaiseEvent PdfConnectionDeleted(strLetter)

        mobjDirty.Dirty = True

DeletePDFConnectionCleanup:
        On Error Resume Next

        Exit Sub

ErrorHandler:

        Dim intErr As Integer = Err.Number
        Dim strErr As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                Call mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErr, strErr, 0, genmTraceLineColor.genmTraceLineColor_Error)
            End If
        End If

        GoTo DeletePDFConnectionCleanup

    End Sub

    Public Sub DeleteAllPDFConnections(ByVal blnRaiseEvents As Boolean)
        On Error GoTo ErrorHandler

        Dim objPdfConnection As CPdfConnection

        ' One event per letter is raised while the connections are still in the collection, before
        ' the single Clear below.
        If blnRaiseEvents = True Then
            For Each objPdfConnection In Me

                RaiseEvent PdfConnectionDeleted(objPdfConnection.Letter)

            Next objPdfConnection
        End If

        ' The base Clear is called directly, so a failure here is traced and resumed rather than
        ' swallowed as in the Clear override.
        MyBase.Clear()

        mobjDirty.Dirty = True

        On Error Resume Next

        Exit Sub

ErrorHandler:

        Dim intErr As Integer = Err.Number
        Dim strErr As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErr, strErr, 0, genmTraceLineColor.genmTraceLineColor_Error)
            End If
        End If

        Resume Next

    End Sub

    Public Sub FlagLastTargetedConnection(ByVal objLiveIPDDomDoc As IPDDomDocument)
        On Error GoTo ErrorHandler

        Dim objPdfConnection As CPdfConnection

        ' Every connection is either flagged or unflagged, so afterwards only those holding this
        ' exact document are LastTargeted. Passing Nothing flags the connections that hold no
        ' document.
        For Each objPdfConnection In Me
            With objPdfConnection
                If .LiveIPDDomDoc Is objLiveIPDDomDoc Then
                    .LastTargeted = True
                Else
                    .LastTargeted = False
                End If
            End With
        Next

        On Error Resume Next

        Exit Sub

ErrorHandler:

        Dim intErr As Integer = Err.Number
        Dim strErr As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErr, strErr, 0, genmTraceLineColor.genmTraceLineColor_Error)
            End If
        End If

        Resume Next

    End Sub

    Public Function GetConnectionFromIPDDomDoc(ByVal objLiveIPDDomDoc As IPDDomDocument) As CPdfConnection
        On Error GoTo ErrorHandler

        GetConnectionFromIPDDomDoc = Nothing

        Dim objPdfConnection As CPdfConnection

        ' Returns the first connection, in collection order, that holds this exact document, or
        ' Nothing.
        For Each objPdfConnection In Me
            With objPdfConnection
                If .LiveIPDDomDoc Is objLiveIPDDomDoc Then
                    GetConnectionFromIPDDomDoc = objPdfConnection
                    Exit For
                End If
            End With
        Next

        On Error Resume Next

        Exit Function

ErrorHandler:

        Dim intErr As Integer = Err.Number
        Dim strErr As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErr, strErr, 0, genmTraceLineColor.genmTraceLineColor_Error)
            End If
        End If

        Resume Next

    End Function

    Public Function GetConnectionFromLetter(ByVal strLetter As String) As CPdfConnection
        On Error GoTo ErrorHandler

        GetConnectionFromLetter = Nothing

        Dim objPdfConnection As CPdfConnection

        ' Scans with an equality test on Letter rather than the key lookup, and returns the first
        ' match or Nothing.
        For Each objPdfConnection In Me
            With objPdfConnection
                If .Letter = strLetter Then
                    GetConnectionFromLetter = objPdfConnection
                    Exit For
                End If
            End With
        Next

        On Error Resume Next

        Exit Function

ErrorHandler:

        Dim intErr As Integer = Err.Number
        Dim strErr As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErr, strErr, 0, genmTraceLineColor.genmTraceLineColor_Error)
            End If
        End If

        Resume Next

    End Function

    Public Function GetNextAvailableLetter(ByRef strLetter As String) As Boolean
        On Error GoTo ErrorHandler

        Dim blnFound As Boolean = False
        Dim intLetterCounter As Integer

        ' Tries codes 65 to 90, A to Z, in order: with A and B taken, the result is 'C'. When all
        ' 26 are taken, the loop ends at 91, the function returns False and strLetter keeps its
        ' value.
        intLetterCounter = 65

        Do
            If LetterIsAvailable(Chr(intLetterCounter)) Then
                blnFound = True
                Exit Do
            End If
            intLetterCounter = intLetterCounter + 1
        Loop While intLetterCounter <= 90

        If blnFound = True Then
            strLetter = Chr(intLetterCounter)
        End If

        GetNextAvailableLetter = blnFound

        Exit Function

ErrorHandler:

        Dim intErr As Integer = Err.Number
        Dim strErr As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErr, strErr, 0, genmTraceLineColor.genmTraceLineColor_Error)
            End If
        End If

        Resume Next

    End Function

    Public Sub HighlightPDFConnection(ByVal strLetter As String)
        On Error GoTo ErrorHandler

        'this sub merely raises an event to tell the UI about the LatestConnectionTarget components to highlight themselves...

        RaiseEvent HighlightPdfConnectionEvent(strLetter)

        Exit Sub

ErrorHandler:

        Dim intErr As Integer = Err.Number
        Dim strErr As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErr, strErr, 0, genmTraceLineColor.genmTraceLineColor_Error)
            End If
        End If

        Resume Next

    End Sub

    Public Overrides Function ItemExists(ByVal strLetter As String) As Boolean
        Try
            ' A thrown exception is discarded, and the function returns its default of False; the
            ' two ItemExists variants below behave the same way.
            ItemExists = MyBase.ItemExists(strLetter)
        Catch ex As Exception

        End Try

    End Function

    Public Function ItemExistsByKey(ByVal strKey As String) As Boolean
        'purpose:  use this function to determine if an Connection already exists in the collection

        Try
            ItemExistsByKey = MyBase.ItemExists(strKey)
        Catch ex As Exception

        End Try
    End Function

    Public Function ItemExistsByPosIndex(ByVal intPositionIndex As Integer) As Boolean
        Try
            ItemExistsByPosIndex = MyBase.ItemExists(intPositionIndex)
        Catch ex As Exception

        End Try

    End Function

    Public Function LastTargetedIPDDomDoc() As IPDDomDocument
        On Error GoTo ErrorHandler

        LastTargetedIPDDomDoc = Nothing

        Dim objPdfConnection As CPdfConnection

        ' Returns the document of the first connection flagged by FlagLastTargetedConnection, or
        ' Nothing when none is flagged.
        For Each objPdfConnection In Me
            With objPdfConnection
                If .LastTargeted = True Then
                    LastTargetedIPDDomDoc = .LiveIPDDomDoc
                    Exit For
                End If
            End With
        Next

        On Error Resume Next

        Exit Function

ErrorHandler:

        Dim intErr As Integer = Err.Number
        Dim strErr As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErr, strErr, 0, genmTraceLineColor.genmTraceLineColor_Error)
            End If
        End If

        Resume Next

    End Function

    Public Function LetterIsAvailable(ByVal strLetter As String) As Boolean
        On Error GoTo ErrorHandler

        LetterIsAvailable = False

        ' ' c ' becomes 'C'; an empty or blank letter is never available.
        strLetter = UCase(Trim(strLetter))

        If strLetter = "" Then
        Else

            Dim objPdfConnection As CPdfConnection
            For Each objPdfConnection In Me
                ' Any connection already using the letter makes the jump leave the result False.
                If objPdfConnection.Letter = strLetter Then
                    GoTo LetterIsAvailableCleanup
                End If
            Next objPdfConnection

            LetterIsAvailable = True
        End If

LetterIsAvailableCleanup:
        On Error Resume Next

        Exit Function

ErrorHandler:

        Dim intErr As Integer = Err.Number
        Dim strErr As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErr, strErr, 0, genmTraceLineColor.genmTraceLineColor_Error)
            End If
        End If

        Resume Next

    End Function

    Public Function StoreIPDDomDocRefWithConnection(ByVal objLiveIPDDomDoc As IPDDomDocument) As Boolean
        'this sub compares the passed DOMDoc with each Connection to see if there is a match.
        'if there is, then it stores the passed DOMDoc with the PdfENT object of that match.

        Dim objPdfDoc As CPdfDoc = Nothing
        Dim objPdfConnection As CPdfConnection

        On Error GoTo ErrorHandler

        ' A temporary CPdfDoc wraps the live document only to read its file name, the same way
        ' ConnectionExists reads it.
        objPdfDoc = New CPdfDoc
        objPdfDoc.LiveIPDDomDoc = objLiveIPDDomDoc

        ' Every matching connection receives the document, not just the first. Connections that do
        ' not match keep whatever document they already held.
        If MyBase.Count > 0 Then
            For Each objPdfConnection In Me
                'check for a match...
                If objPdfDoc.GetFileName(False) = mobjCore.TranslateEntireString(objPdfConnection.PdfName) Then
                    'we found our match, so record that we targeted this PdfENT
                    objPdfConnection.LiveIPDDomDoc = objLiveIPDDomDoc
                End If
            Next objPdfConnection
        End If

        On Error Resume Next

        objPdfDoc = Nothing

        Exit Function

ErrorHandler:

        Dim intErr As Integer = Err.Number
        Dim strErr As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErr, strErr, 0, genmTraceLineColor.genmTraceLineColor_Error)
            End If
        End If

        Resume Next

    End Function

    Public Sub SynchIPDDomDocRefs()
        'this sub stores the LiveIPDDomDoc reference to each Connection so that acrobat objects
        'remain connected to the respective Connection as well.
        On Error GoTo ErrorHandler

        Dim objPdfDoc As CPdfDoc

        ' Refreshing first lets the loop see the documents open right now; Core and PdfDocs must
        ' both be set.
        Call mobjPdfDocs.RefreshPdfDocs()

        'loop through the pdfdocs collection and call StoreIPDDomDocRefWithConnection() for each pdfdoc
        For Each objPdfDoc In mobjPdfDocs
            Call StoreIPDDomDocRefWithConnection(objPdfDoc.LiveIPDDomDoc)
        Next objPdfDoc

        On Error Resume Next

        Exit Sub

ErrorHandler:

        Dim intErr As Integer = Err.Number
        Dim strErr As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErr, strErr, 0, genmTraceLineColor.genmTraceLineColor_Error)
            End If
        End If

        Resume Next

    End Sub

    Public Sub UpdatePDFConnection(ByVal strOrigLetter As String, _
                                    ByVal strNewLetter As String, _
                                    ByVal strPdfName As String, _
                                    ByVal strNote As String, _
                                    Optional ByVal blnUpdateNote As Boolean = True)
        'purpose:    this sub updates an Connection property
        Dim objPdfConnection As CPdfConnection

        On Error GoTo ErrorHandler

        ' The original letter is a key lookup. An unknown letter ends the call with no change, no
        ' event and no dirty flag.
        objPdfConnection = Me.PdfConnection(strOrigLetter)
        If objPdfConnection Is Nothing Then
            GoTo UpdatePDFConnectionCleanup
        End If

        'cleanup the strings
        strNewLetter = UCase(Trim(strNewLetter))

        ' If the letter, name and note are all identical, there is nothing to do; the note is
        ' compared even when blnUpdateNote is False.
        With objPdfConnection
            If .Letter = strNewLetter And _
                .PdfName = strPdfName And _
                .Note = strNote Then
                GoTo UpdatePDFConnectionCleanup
            End If
        End With

        'an empty letter, or a new letter that already belongs to another connection, is not taken...
        If strNewLetter = "" OrElse (MyBase.ItemExists(strNewLetter) AndAlso Me.PdfConnection(strNewLetter) IsNot objPdfConnection) Then
            GoTo UpdatePDFConnectionCleanup
        End If

        With objPdfConnection
            ' The object's Letter changes before its key moves, so until the re-keying below it
            ' sits under the old key.
            .Letter = strNewLetter

            'CHECK IF WE NEED TO ERASE THE LIVEDOMDOC OBJECT, TOO, SINCE IT MAY NO LONGER BE VALID...
            If .PdfName <> strPdfName Then
                ' A new name may point at a different file, so the old document link is dropped;
                ' SynchIPDDomDocRefs below can relink it.
                .LiveIPDDomDoc = Nothing
                .PdfName = strPdfName
            End If

            If blnUpdateNote = True Then
                .Note = strNote
            End If

        End With


        'now update the collection...
        'if the connection letter has changed then we need to remove and then re-collection the connection using the new letter as the key...

        If strOrigLetter <> strNewLetter Then
            ' Re-keys the object: renaming B to D removes key 'B' and adds the same object under
            ' 'D', keeping the letter and the key in step.
            Call MyBase.Remove(strOrigLetter)
            Call MyBase.Add(objPdfConnection, strNewLetter)
        End If

        'clear out any LastTargeted flags that might still be lingering from the old connection and just in case there are duplicate
        'connections with the same pdfname...
        Call SynchIPDDomDocRefs()

        'if the connection letter has changed then we need to update all manual actions that are assigned to that letter!
        If strOrigLetter <> strNewLetter Then
            ' After the sync, listeners get ('B','D') to retarget their actions, and only then is
            ' PdfConnectionChanged raised with the connection and 'B'.
            Call UpdatePdfConnectionLetterInAllActions(strOrigLetter, strNewLetter)
        End If

        RaiseEvent PdfConnectionChanged(objPdfConnection, strOrigLetter)

        ' The dirty flag is set only when the call has passed every early exit.
        mobjDirty.Dirty = True

UpdatePDFConnectionCleanup:
        On Error Resume Next
        objPdfConnection = Nothing

        Exit Sub

ErrorHandler:

        Dim intErr As Integer = Err.Number
        Dim strErr As String = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErr, strErr, 0, genmTraceLineColor.genmTraceLineColor_Error)
            End If
        End If

        Resume Next

    End Sub

    ''' <summary>
    ''' Only raises the rename event; the action lists that use letters are updated by its
    ''' listeners.
    ''' </summary>
    Private Sub UpdatePdfConnectionLetterInAllActions(ByVal strOldLetter As String, ByVal strNewLetter As String)
        On Error GoTo ErrorHandler

        'when update an connection letter, we need to update all manual actions that used the old connection with the new one
        RaiseEvent UpdatePdfConnectionLetterInAllActionsEvent(strOldLetter, strNewLetter)

        On Error Resume Next

        Exit Sub

ErrorHandler:

        Dim intErr As Integer = Err.Number
        Dim strErr As String = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErr, strErr, 0, genmTraceLineColor.genmTraceLineColor_Error)
            End If
        End If

        Resume Next

    End Sub

End Class
