' Keeps a collection of FTP connection objects, each stored under a one-letter key, and raises
' events so outside listeners stay in step with every add, change, delete and highlight. New
' connections are checked and routed through AddFtpConnectionByObject, which gives each one the
' shared Diagnostics and RunSettings objects and subscribes to its status changes.
' UpdateFtpConnection edits a connection in place and re-keys it when its letter changes. Every
' add, update and delete sets the shared Dirty flag, so Dirty must be assigned before any of them
' run. Core must be assigned before ConnectionExists is called. Errors are written to the
' Diagnostics trace when tracing is on and are not passed back to the caller.
Option Strict On
Option Explicit On
Imports EvlaRo
Imports GalvoTra

''' <summary>
''' Exposed to COM through ComClass and built on the generic keyed collection, where each key is the
''' connection's Letter.
''' </summary>
<ComClass()> _
Public Class CFtpConnections
    Inherits FTCollection.CGeneric_Collection

    ''' <summary>
    ''' Trace sink for every error handler here; it may be Nothing, so each use checks for that
    ''' first.
    ''' </summary>
    Private mobjDiagnostics As CDiag
    ''' <summary>
    ''' Shared change flag set to True after every successful mutation; it is not null-checked
    ''' before use.
    ''' </summary>
    Private mobjDirty As JalriRel.CDirty
    ''' <summary>
    ''' Used only by ConnectionExists to translate stored host strings before comparing them.
    ''' </summary>
    Private mobjCore As JalriRel.CCore
    ''' <summary>
    ''' Handed to each connection when it is added; connections already in the collection are not
    ''' updated when this is reassigned.
    ''' </summary>
    Private mobjRunSettings As JalriRel.CRunSettings

    Public Event FtpConnectionAdded(objFtpConnection As CFtpConnection)
    ''' <summary>
    ''' strOriginalLetter is the letter before the change, so listeners can find their old entry;
    ''' when raised for a status change it equals the current letter.
    ''' </summary>
    Public Event FtpConnectionChanged(objFtpConnection As CFtpConnection, strOriginalLetter As String)
    Public Event FtpConnectionDeleted(strLetter As String)
    Public Event HighlightFtpConnectionEvent(strLetter As String)
    ''' <summary>
    ''' Lets listeners rewrite any stored reference from the old letter to the new one after a
    ''' connection is re-keyed.
    ''' </summary>
    Public Event UpdateFtpConnectionLetterInAllActionsEvent(strOldLetter As String, strNewLetter As String)

    Public Property Core As JalriRel.CCore
        Get
            Core = mobjCore
        End Get
        Set(value As JalriRel.CCore)
            mobjCore = value
        End Set
    End Property

    Public Overrides ReadOnly Property Count As Integer
        Get
            Count = MyBase.Count
        End Get
    End Property

    Public Property Diagnostics As CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(value As CDiag)
            ' Pushes the new Diagnostics object down to every connection already held; connections
            ' added later get it in AddFtpConnectionByObject.
            Dim objFtpConnection As CFtpConnection

            mobjDiagnostics = value

            'set the diagnostics object on all the CFtpConnection objects
            For Each objFtpConnection In Me
                objFtpConnection.Diagnostics = value
            Next
        End Set
    End Property

    Public Property Dirty As JalriRel.CDirty
        Get
            Dirty = mobjDirty
        End Get
        Set(value As JalriRel.CDirty)
            mobjDirty = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing for a missing position instead of raising an error; ConnectionExists passes
    ''' positions from 1 to Count.
    ''' </summary>
    Default Public ReadOnly Property FtpConnection(intPositionIndex As Integer) As CFtpConnection
        Get
            If MyBase.ItemExists(intPositionIndex) = True Then
                FtpConnection = CType(ItemByIndex(intPositionIndex), CFtpConnection)
            Else
                FtpConnection = Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Key lookup by letter that returns Nothing when the key is absent, so callers test for
    ''' Nothing rather than catching errors.
    ''' </summary>
    Default Public ReadOnly Property FtpConnection(strKey As String) As CFtpConnection
        Get
            If MyBase.ItemExists(strKey) = True Then
                FtpConnection = CType(ItemByKey(strKey), CFtpConnection)
            Else
                FtpConnection = Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Hides the base Item with a typed version that behaves the same as the integer default
    ''' property.
    ''' </summary>
    Public Overloads ReadOnly Property Item(intPositionIndex As Integer) As CFtpConnection
        Get
            If MyBase.ItemExists(intPositionIndex) = True Then
                Item = CType(ItemByIndex(intPositionIndex), CFtpConnection)
            Else
                Item = Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same as the string default property, under a name that is not overloaded.
    ''' </summary>
    Public ReadOnly Property ItemByStrKey(strKey As String) As CFtpConnection
        Get
            If MyBase.ItemExists(strKey) = True Then
                ItemByStrKey = CType(ItemByKey(strKey), CFtpConnection)
            Else
                ItemByStrKey = Nothing
            End If
        End Get
    End Property

    Public Property RunSettings As JalriRel.CRunSettings
        Get
            RunSettings = mobjRunSettings
        End Get
        Set(value As JalriRel.CRunSettings)
            mobjRunSettings = value
        End Set
    End Property

    ''' <summary>
    ''' Adds a connection, or updates it if the letter is already taken, and returns True when it
    ''' gets past validation and the add.
    ''' </summary>
    Public Function AddFtpConnection(strLetter As String, _
                                        strHost As String, _
                                        strPort As String, _
                                        venmLoginType As genmFtpLoginType, _
                                        strUsername As String, _
                                        strPassword As String, _
                                        strNote As String) As Boolean
        Dim objFtpConnection As CFtpConnection = Nothing
        Dim blnInvalidLetter As Boolean
        Dim intErrNumber As Integer
        Dim strErrDescription As String

        On Error GoTo ErrorHandler

        AddFtpConnection = False

        blnInvalidLetter = False
        ' The letter is uppercased before checking, so "b" becomes "B" and is accepted, while
        ' "AB", "" and "1" are rejected and the function returns False.
        strLetter = UCase(strLetter)
        If Len(strLetter) <> 1 Then
            blnInvalidLetter = True
        Else
            If Asc(strLetter) < Asc("A") Or Asc(strLetter) > Asc("Z") Then
                blnInvalidLetter = True
            End If
        End If

        If blnInvalidLetter = True Then
            GoTo ExitRoutine
        End If

        ' The existing entry is updated with the same letter as original and new, so there is no
        ' re-keying and the note is overwritten (blnUpdateNote True).
        If ItemExists(strLetter) = True Then
            UpdateFtpConnection(strLetter, strLetter, strHost, strPort, venmLoginType, strUsername, strPassword, strNote, True)
        Else
            objFtpConnection = New CFtpConnection
            With objFtpConnection
                .Letter = strLetter
                .Host = strHost
                .Port = strPort
                .LoginType = venmLoginType
                .Username = strUsername
                .Password = strPassword
                .Note = strNote
            End With
            ' Ownership passes to the collection here; a False result means the letter became
            ' unavailable, and the function returns False.
            If AddFtpConnectionByObject(objFtpConnection) = False Then
                GoTo ExitRoutine
            End If
        End If

        AddFtpConnection = True

ExitRoutine:
        ' From here on any cleanup error is ignored, so the exit path cannot loop back into the
        ' handler.
        On Error Resume Next

        objFtpConnection = Nothing

        Exit Function
ErrorHandler:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.enmTLC_Red)
        End If

        ' Resume Next continues with the statement after the one that raised the error.
        Resume Next
    End Function

    ''' <summary>
    ''' Subscribed to each connection's ConnectionStatusChanged in AddFtpConnectionByObject and
    ''' re-raised as FtpConnectionChanged.
    ''' </summary>
    Private Sub ConnectionStatusChangedEvent(ByVal sender As Object)
        'handles a connection object's ConnectionStatusChanged event

        Dim objFtpConnection As CFtpConnection = Nothing
        Dim intErrNumber As Integer
        Dim strErrDescription As String

        On Error Resume Next

        objFtpConnection = CType(sender, CFtpConnection)

        If objFtpConnection Is Nothing Then
            GoTo ExitRoutine
        End If

        ' The current letter is passed as the original letter because a status change does not
        ' re-key the connection.
        RaiseEvent FtpConnectionChanged(objFtpConnection, objFtpConnection.Letter)

ExitRoutine:
        On Error Resume Next

        objFtpConnection = Nothing

        Exit Sub
ErrorHandler:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error " & CStr(intErrNumber) & ": '" & strErrDescription, 0, 0, False, genmTraceLineColor.enmTLC_Black, True, False)
        End If

        Resume Next
    End Sub

    ''' <summary>
    ''' Returns False without touching the collection, firing events or setting Dirty when the
    ''' object's letter is already used or blank.
    ''' </summary>
    Public Function AddFtpConnectionByObject(objFtpConnection As CFtpConnection) As Boolean
        'adds the passed CFtpConnection object to the collection, sets it's
        '   Diagnostics property, and sets it's mobjRunSettings object member to this
        '   class' mobjRunSettings value

        Dim intErrNumber As Integer
        Dim strErrDescription As String

        On Error GoTo ErrorHandler

        AddFtpConnectionByObject = False

        With objFtpConnection
            ' LetterIsAvailable receives a copy of Letter, so its trimming and uppercasing do not
            ' change the object, and the key used below is Letter as stored.
            If LetterIsAvailable(.Letter) = True Then
                'set the Diagnostics object on the CFtpConnection object to this classes' Diagnostics object
                .Diagnostics = mobjDiagnostics

                'set the RunSettings property of the objFtpConnection object
                If mobjRunSettings Is Nothing = False Then
                    ' A missing RunSettings object does not stop the add; it is only reported in
                    ' red on the trace.
                    .RunSettings = mobjRunSettings
                Else
                    If mobjDiagnostics Is Nothing = False Then
                        If mobjDiagnostics.IsTraceOn = True Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "FAILED to pass a reference to RunSettings into the FTPConnection object! mobjRunSettings is NOTHING!", 0, 0, True, genmTraceLineColor.enmTLC_Red, True, False)
                        End If
                    End If
                End If

                'handle the connection's ConnectionStatusChanged event - so we can raise the FtpConnectionChanged event to the calling module
                AddHandler objFtpConnection.ConnectionStatusChanged, AddressOf ConnectionStatusChangedEvent

                'add the objFtpConnection to the collection
                MyBase.Add(objFtpConnection, objFtpConnection.Letter)

                'inform the calling object (service class) that a new FTP connnection object was added to the collection
                RaiseEvent FtpConnectionAdded(objFtpConnection)
            Else
                Exit Function
            End If
        End With

        ' Dirty is set only after the add and the FtpConnectionAdded event, so listeners see the
        ' new item already in the collection.
        mobjDirty.Dirty = True

        AddFtpConnectionByObject = True
ExitRoutine:

        Exit Function
ErrorHandler:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.enmTLC_Red)
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Any exception from the base Clear is caught and dropped, and no delete events are raised;
    ''' DeleteAllFtpConnections is the path that notifies listeners.
    ''' </summary>
    Public Overrides Sub Clear()
        Try
            MyBase.Clear()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' strHostName is not translated, but each stored host is passed through
    ''' Core.TranslateEntireString. Both sides are uppercased, so a stored host that translates to
    ''' "abc" matches "ABC".
    ''' </summary>
    Public Function ConnectionExists(strHostName As String, Optional ByRef strLetter As String = "") As Boolean
        'checks whether an FTPConnection object already exists with the passed strHostName

        Dim intLoop As Integer
        Dim objFtpConnection As CFtpConnection
        Dim blnExists As Boolean = False
        Dim intErrNumber As Integer
        Dim strErrDescription As String

        On Error GoTo ErrorHandler

        For intLoop = 1 To MyBase.Count
            objFtpConnection = Me.FtpConnection(intLoop)
            If mobjCore.TranslateEntireString(objFtpConnection.Host).ToUpper = strHostName.ToUpper Then
                blnExists = True
                ' Only the first match is reported; strLetter is left unchanged when nothing
                ' matches.
                strLetter = objFtpConnection.Letter
                Exit For
            End If
        Next

ExitRoutine:
        ' Assigned at the exit label so the result is set on both the match and the no-match path.
        ConnectionExists = blnExists

        On Error Resume Next

        objFtpConnection = Nothing

        Exit Function
ErrorHandler:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.enmTLC_Red)
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Removes by key, then notifies listeners and marks the collection dirty.
    ''' </summary>
    Public Sub DeleteFtpConnection(strLetter As String)
        Dim intErrNumber As Integer
        Dim strErrDescription As String

        On Error GoTo ErrorHandler

        MyBase.Remove(strLetter)

        'inform the system that a connection object was deleted - so events can do the right
        '   thing
        RaiseEvent FtpConnectionDeleted(strLetter)

        mobjDirty.Dirty = True

ExitRoutine:
        On Error Resume Next

        Exit Sub
ErrorHandler:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.enmTLC_Red)
        End If

        ' Unlike the other handlers, this jumps to the exit, so a failed Remove raises no
        ' FtpConnectionDeleted event and does not set Dirty.
        Resume ExitRoutine
    End Sub

    Public Sub DeleteAllFtpConnections(blnRaiseEvents As Boolean)
        Dim intErrNumber As Integer
        Dim strErrDescription As String

        On Error GoTo ErrorHandler

        ' Events fire before the clear, so each handler can still look up the connection it is
        ' told about.
        If blnRaiseEvents = True Then
            For Each objFtpConnection As CFtpConnection In Me
                'inform the system that a connection object was deleted - so events can do the right
                '   thing
                RaiseEvent FtpConnectionDeleted(objFtpConnection.Letter)
            Next
        End If

        ' The base Clear is called directly, so an error here reaches this method's handler
        ' instead of being swallowed by the overridden Clear.
        MyBase.Clear()

        mobjDirty.Dirty = True

ExitRoutine:
        On Error Resume Next

        Exit Sub
ErrorHandler:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.enmTLC_Red)
        End If

        Resume Next
    End Sub

    ''' <summary>
    ''' Unlike ConnectionExists, the raw Host is compared with exact case. Every non-matching
    ''' connection is cleared, so no match leaves nothing flagged, and duplicate hosts are all
    ''' flagged.
    ''' </summary>
    Public Sub FlagLastTargetedConnection(strHostName As String)
        'set the passed host object as the last targeted host - flag all the rest of the objects as
        '   not the last targetted host -> used to show the last targeted host

        Dim intErrNumber As Integer
        Dim strErrDescription As String

        On Error GoTo ErrorHandler

        For Each objFtpConnection As CFtpConnection In Me
            With objFtpConnection
                If .Host = strHostName Then
                    .LastTargeted = True
                Else
                    .LastTargeted = False
                End If
            End With
        Next

ExitRoutine:
        On Error Resume Next

        Exit Sub
ErrorHandler:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.enmTLC_Red)
        End If

        Resume Next
    End Sub

    ''' <summary>
    ''' A linear scan with exact comparison against the stored Letter, unlike the keyed default
    ''' property; the first match wins.
    ''' </summary>
    Public Function GetConnectionFromLetter(strLetter As String) As CFtpConnection
        'returns the connection object with the passd letter or Nothing if it doesn't exist

        Dim intErrNumber As Integer
        Dim strErrDescription As String

        On Error GoTo ErrorHandler

        GetConnectionFromLetter = Nothing

        For Each objFtpConnection As CFtpConnection In Me
            With objFtpConnection
                If .Letter = strLetter Then
                    GetConnectionFromLetter = objFtpConnection
                    Exit For
                End If
            End With
        Next

ExitRoutine:
        On Error Resume Next

        Exit Function
ErrorHandler:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.enmTLC_Red)
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Compares the untranslated Host with exact case and returns the first match.
    ''' </summary>
    Public Function GetConnectionFromHostName(strHostName As String) As CFtpConnection
        'returns the connection object with the passd strHostName or Nothing if it doesn't exist

        Dim intErrNumber As Integer
        Dim strErrDescription As String

        On Error GoTo ErrorHandler

        GetConnectionFromHostName = Nothing

        For Each objFtpConnection As CFtpConnection In Me
            With objFtpConnection
                If .Host = strHostName Then
                    GetConnectionFromHostName = objFtpConnection
                    Exit For
                End If
            End With
        Next

ExitRoutine:
        On Error Resume Next

        Exit Function
ErrorHandler:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.enmTLC_Red)
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Scans A to Z for the first letter that LetterIsAvailable reports as taken; with connections
    ''' C and F it returns "C" and True.
    ''' </summary>
    Public Function GetFirstUsedConnectionLetter(ByRef strLetter As String) As Boolean
        'returns the first letter that is used. Returns False if no connections have been defined. Otherwise, returns True

        Dim intLoop As Integer
        Dim blnPassed As Boolean = False
        Dim intErrNumber As Integer
        Dim strErrDescription As String

        On Error GoTo ErrorHandler

        For intLoop = Asc("A") To Asc("Z")
            If LetterIsAvailable(Chr(intLoop)) = False Then
                blnPassed = True
                Exit For
            End If
        Next

        If blnPassed = True Then
            ' After Exit For, intLoop still holds the code of the letter that was found.
            strLetter = Chr(intLoop)
        End If

ExitRoutine:
        On Error Resume Next

        If blnPassed = False Then
            ' An empty collection leaves strLetter cleared to "" and the result False.
            strLetter = ""
        End If

        GetFirstUsedConnectionLetter = blnPassed

        Exit Function
ErrorHandler:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.enmTLC_Red)
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Returns the lowest free letter from A to Z; with A and B taken it gives "C".
    ''' </summary>
    Public Function GetNextAvailableLetter(ByRef strLetter As String) As Boolean
        'gets the next available letter in a sequence - returns False on failure. Otherwise True

        Dim intLoop As Integer
        Dim intErrNumber As Integer
        Dim strErrDescription As String

        On Error GoTo ErrorHandler

        Dim blnPassed As Boolean = False

        For intLoop = Asc("A") To Asc("Z")
            If LetterIsAvailable(Chr(intLoop)) = True Then
                blnPassed = True
                Exit For
            End If
        Next

        ' When all 26 letters are taken the result is False and strLetter keeps whatever the
        ' caller passed in.
        If blnPassed = True Then
            strLetter = Chr(intLoop)
        End If

ExitRoutine:
        GetNextAvailableLetter = blnPassed

        Exit Function
ErrorHandler:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.enmTLC_Red)
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Does not check that the letter exists; listeners decide what to do with an unknown letter.
    ''' </summary>
    Public Sub HighlightFtpConnection(strLetter As String)
        'raise the HighlightFtpConnectionEvent with the letter of the item to highlight

        Dim intErrNumber As Integer
        Dim strErrDescription As String

        On Error GoTo ErrorHandler

        'raise the event
        RaiseEvent HighlightFtpConnectionEvent(strLetter)

ExitRoutine:

        Exit Sub
ErrorHandler:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.enmTLC_Red)
        End If

        Resume Next
    End Sub

    ''' <summary>
    ''' Any exception from the base lookup is swallowed, and the function then returns its default
    ''' of False.
    ''' </summary>
    Public Overrides Function ItemExists(ByVal strLetter As String) As Boolean
        Try
            ItemExists = MyBase.ItemExists(strLetter)
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Same behavior as ItemExists, under a name that states the key form.
    ''' </summary>
    Public Function ItemExistsByKey(strKey As String) As Boolean
        Try
            ItemExistsByKey = MyBase.ItemExists(strKey)
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Position lookup whose exceptions are swallowed, so a failure reads as False.
    ''' </summary>
    Public Function ItemExistsByPosIndex(intPositionIndex As Integer) As Boolean
        Try
            ItemExistsByPosIndex = MyBase.ItemExists(intPositionIndex)
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Returns the Host of the first connection flagged by FlagLastTargetedConnection.
    ''' </summary>
    Public Function LastTargetedHost() As String
        'returns the last targeted host name - will return an empty string is none is set

        Dim intErrNumber As Integer
        Dim strErrDescription As String

        On Error GoTo ErrorHandler

        LastTargetedHost = String.Empty

        For Each objFtpConnection As CFtpConnection In Me
            With objFtpConnection
                If .LastTargeted = True Then
                    LastTargetedHost = .Host
                    Exit For
                End If
            End With
        Next

ExitRoutine:
        On Error Resume Next

        Exit Function
ErrorHandler:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.enmTLC_Red)
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Compares against each stored Letter, not the collection key, so the scan works without a key
    ''' lookup.
    ''' </summary>
    Public Function LetterIsAvailable(strLetter As String) As Boolean
        'returns True if the passed letter is available

        Dim intErrNumber As Integer
        Dim strErrDescription As String

        On Error GoTo ErrorHandler

        LetterIsAvailable = False

        ' The trimmed, uppercased copy means " c " is checked as "C"; a blank letter is reported
        ' as not available.
        strLetter = UCase(Trim(strLetter))
        If strLetter = "" Then
            GoTo ExitRoutine
        End If

        For Each objFtpConnection As CFtpConnection In Me
            With objFtpConnection
                If .Letter = strLetter Then
                    GoTo ExitRoutine
                End If
            End With
        Next

        LetterIsAvailable = True

ExitRoutine:
        On Error Resume Next

        Exit Function
ErrorHandler:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.enmTLC_Red)
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Edits the connection found under strOrigLetter. It returns without an event or Dirty when
    ''' the connection is missing, nothing differs, or the new letter is blank or owned by another
    ''' connection.
    ''' </summary>
    Public Sub UpdateFtpConnection(strOrigLetter As String, _
                                            strNewLetter As String, _
                                            strHost As String, _
                                            strPort As String, _
                                            venmLoginType As genmFtpLoginType, _
                                            strUsername As String, _
                                            strPassword As String, _
                                            strNote As String, _
                                            Optional blnUpdateNote As Boolean = True)
        Dim intErrNumber As Integer
        Dim strErrDescription As String

        On Error GoTo ErrorHandler

        Dim objFtpConnection As CFtpConnection = FtpConnection(strOrigLetter)

        If objFtpConnection Is Nothing Then
            GoTo ExitRoutine
        End If

        ' Only the new letter is trimmed and uppercased; strOrigLetter is used as passed, both for
        ' the lookup and for the comparisons below.
        strNewLetter = UCase(Trim(strNewLetter))

        With objFtpConnection
            ' A call that changes nothing ends here, so listeners are not told and Dirty stays as
            ' it was.
            If .Letter = strNewLetter And _
                    .Host = strHost And _
                    .Port = strPort And _
                    .LoginType = venmLoginType And _
                    .Username = strUsername And _
                    .Password = strPassword And _
                    .Note = strNote = True Then
                GoTo ExitRoutine
            End If
        End With

        ' An empty letter, or a new letter that already belongs to another connection, is not taken.
        If strNewLetter = "" OrElse (MyBase.ItemExists(strNewLetter) AndAlso FtpConnection(strNewLetter) IsNot objFtpConnection) Then
            GoTo ExitRoutine
        End If

        With objFtpConnection
            .Letter = strNewLetter
            .Host = strHost
            .Port = strPort
            .LoginType = venmLoginType
            .Username = strUsername
            .Password = strPassword
            ' With blnUpdateNote False a differing note is not written, yet the call still raises
            ' FtpConnectionChanged and sets Dirty.
            If blnUpdateNote = True Then
                .Note = strNote
            End If
        End With

        'remove and re-add the object if the letter has changed
        If strOrigLetter <> strNewLetter Then
            ' The base collection is keyed by letter, so without removing and re-adding, key
            ' lookups would keep finding the object under its old letter.
            MyBase.Remove(strOrigLetter)
            MyBase.Add(objFtpConnection, strNewLetter)
        End If

        'update the connection letter in all other action and group objects
        'this is not absolutley necessary for add or remove, but MUST be done when changeing the comm letter
        If strOrigLetter <> strNewLetter Then
            ' Raised after re-keying, so listeners that look up the new letter find the object.
            UpdateConnectionLetterInAllActions(strOrigLetter, strNewLetter)
        End If

        ' The original letter is passed so listeners can move their entry from the old letter to
        ' the new one.
        RaiseEvent FtpConnectionChanged(objFtpConnection, strOrigLetter)

        mobjDirty.Dirty = True

ExitRoutine:
        On Error Resume Next

        objFtpConnection = Nothing

        Exit Sub
ErrorHandler:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.enmTLC_Red)
        End If

        Resume Next
    End Sub

    ''' <summary>
    ''' Only a wrapper that raises UpdateFtpConnectionLetterInAllActionsEvent; the actual rewrite of
    ''' references is done by whoever handles that event.
    ''' </summary>
    Private Sub UpdateConnectionLetterInAllActions(strOldLetter As String, strNewLetter As String)
        Dim intErrNumber As Integer
        Dim strErrDescription As String

        On Error GoTo ErrorHandler

        RaiseEvent UpdateFtpConnectionLetterInAllActionsEvent(strOldLetter, strNewLetter)

ExitRoutine:
        On Error Resume Next

        Exit Sub
ErrorHandler:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.enmTLC_Red)
        End If

        Resume Next
    End Sub

End Class
