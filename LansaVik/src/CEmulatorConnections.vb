' Holds emulator connections in a keyed collection built on CGeneric_Collection, using each
' connection's single letter as the key, so at most one connection exists per letter. New
' connections come in through AddEmulatorConnection, which checks the letter and then either
' updates the existing entry or builds a connection and passes it to
' AddEmulatorConnectionByObject. Adds, updates, re-keying and deletes raise events so listeners
' can follow the changes, and each one sets the shared dirty flag. Dirty must be assigned before
' any of these calls, or setting the flag raises an error that the handler traces and skips.
' Diagnostics and EmulatorDefs must also be assigned before adding, so that new connections
' receive them. Each method traps its errors with On Error, traces them when tracing is on and
' resumes at the next statement, so errors are not passed back to callers.
Option Strict Off
Option Explicit On

Imports FTCollection
Imports JalriRel
Imports EvlaRo

''' <summary>
''' ComClass exposes the class and its public events to COM clients. Positions are treated as
''' starting at 1 throughout, and the loops run from 1 to Count.
''' </summary>
<ComClass()> Public Class CEmulatorConnections
    Inherits CGeneric_Collection

    ''' <summary>
    ''' Tracer shared with every connection this collection stores. When it is Nothing, every trace
    ''' call is skipped.
    ''' </summary>
    Private mobjDiagnostics As CDiag
    ''' <summary>
    ''' Shared change flag. It is set True after each successful add, update or delete, and nothing
    ''' here sets it back to False.
    ''' </summary>
    Private mobjDirty As CDirty
    ''' <summary>
    ''' Definitions object given to each connection as it is added, overwriting whatever that
    ''' connection held before.
    ''' </summary>
    Private mobjEmulatorDefs As CEmulatorDefs


#Region "Event Declarations"
    Public Event EmulatorConnectionAdded(ByRef objEmulatorConnection As CEmulatorConnection)
    ''' <summary>
    ''' strOriginalLetter is the key the connection had before the update. It equals the current
    ''' letter when the letter did not change.
    ''' </summary>
    Public Event EmulatorConnectionChanged(ByRef objEmulatorConnection As CEmulatorConnection, ByVal strOriginalLetter As String)
    Public Event EmulatorConnectionDeleted(ByVal strLetter As String)
    Public Event HighlightEmulatorConnection(ByVal strLetter As String)
    ''' <summary>
    ''' Both arguments are ByRef, so a handler can write its translation back into strResult for the
    ''' code that raised the event.
    ''' </summary>
    Public Event TranslateTokens(ByRef strStringToTranslate As String, ByRef strResult As String)
    ''' <summary>
    ''' Raised only when an update actually moves a connection to a new key, so listeners can
    ''' re-point anything that refers to the old letter.
    ''' </summary>
    Public Event UpdateEmulatorLetterInAllActions(ByVal strOrigLetter As String, ByVal strNewLetter As String)
#End Region


#Region " Properties "
    ''' <summary>
    ''' Passes straight through to the base count. The scans below use it as the upper bound of
    ''' positions 1 to Count.
    ''' </summary>
    Public Overrides ReadOnly Property Count() As Integer
        Get
            Return MyBase.Count
        End Get
    End Property

    Public Property Diagnostics() As CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(ByVal value As CDiag)
            mobjDiagnostics = value
        End Set
    End Property

    Public Property Dirty() As CDirty
        Get
            Dirty = mobjDirty
        End Get
        Set(ByVal value As CDirty)
            mobjDirty = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the connection at a position, or Nothing if the base collection holds no item there.
    ''' On an error, the handler traces at indent level 2, prints a debug message and resumes. The
    ''' result was set to Nothing first, so a failed lookup still returns Nothing and does not pass
    ''' the error on to callers such as ConnectionExists and LetterIsAvailable.
    ''' </summary>
    Public ReadOnly Property EmulatorConnection(ByVal intPositionIndex As Integer) As CEmulatorConnection
        Get
            On Error GoTo Err_Propert

            EmulatorConnection = Nothing

            If MyBase.ItemExists(intPositionIndex) Then
                EmulatorConnection = MyBase.ItemByIndex(intPositionIndex)
            Else
                If EmulatorConnection IsNot Nothing Then
                    EmulatorConnection = Nothing
                End If
            End If

            On Error Resume Next

            Exit Property

        Err_Propert:
            Dim intErrNum As Integer
            Dim strErrDesc As String

            intErrNum = Err.Number
            strErrDesc = Err.Description

            'TRACE THE ERROR
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 2, GalvoTra.genmTraceLineColor.[RED])
            End If

            PrintDebugMessage(Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)

            ' Resume Next carries on after the statement that failed and reaches the Exit Property
            ' above, so the handler is not re-entered.
            Resume Next
        End Get
    End Property

    ''' <summary>
    ''' Lookup by key with no error trap. An unknown letter returns Nothing. The key is used exactly
    ''' as passed, with no trimming or case change.
    ''' </summary>
    Public ReadOnly Property EmulatorConnection(ByVal strKey As String) As CEmulatorConnection
        Get
            If MyBase.ItemExists(strKey) Then
                EmulatorConnection = MyBase.ItemByKey(strKey)
            Else
                EmulatorConnection = Nothing
            End If
        End Get
    End Property

    Public Property EmulatorDefs() As CEmulatorDefs
        Get
            EmulatorDefs = mobjEmulatorDefs
        End Get
        Set(ByVal value As CEmulatorDefs)
            mobjEmulatorDefs = value
        End Set
    End Property

    ''' <summary>
    ''' Same lookup by position as EmulatorConnection(Integer), but without the tracing error
    ''' handler.
    ''' </summary>
    Public ReadOnly Property Item(ByVal intPositionIndex As Integer) As CEmulatorConnection
        Get
            If MyBase.ItemExists(intPositionIndex) Then
                Item = MyBase.ItemByIndex(intPositionIndex)
            Else
                Item = Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property ItemExistsByKey(ByVal strKey As String) As Boolean
        Get
            Return MyBase.ItemExists(strKey)
        End Get
    End Property

    Public ReadOnly Property ItemExistsByPosIndex(ByVal intPositionIndex As Integer) As Boolean
        Get
            Return MyBase.ItemExists(intPositionIndex)
        End Get
    End Property
#End Region


#Region "Public Methods"
    ''' <summary>
    ''' Clears through DeleteAllEmulatorConnections with events off, so listeners get no per-item
    ''' EmulatorConnectionDeleted calls, but the dirty flag is still set.
    ''' </summary>
    Public Overrides Sub Clear()
        On Error GoTo Err_Clear


        DeleteAllEmulatorConnections(False)


        Exit Sub

    Err_Clear:
        Dim intErrNum As Integer
        Dim strErrDesc As String

        intErrNum = Err.Number
        strErrDesc = Err.Description

        'TRACE THE ERROR
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.[RED])
        End If

        Resume Next
    End Sub

    ''' <summary>
    ''' Returns False for a letter that is not a single character A to Z after trimming and
    ''' uppercasing. For example, " b " becomes "B" and is accepted, while "AB", "" and "7" are
    ''' rejected. A letter already in use is updated in place rather than added again, and still
    ''' returns True.
    ''' </summary>
    Public Function AddEmulatorConnection(ByVal strLetter As String, ByVal venmEmulatorType As GalvoTra.genmEmulatorType, ByVal venmHostType As GalvoTra.genmHostType, ByVal strShortName As String, ByVal strNote As String) As Boolean
        Dim objEmulatorConnection As CEmulatorConnection = Nothing
        Dim blnLetterErr As Boolean = False
        Dim blnFunctionReturnValue As Boolean = False

        On Error GoTo Err_AddEmulatorConnection

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, GalvoTra.genmTraceLineColor.[GREEN])
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound Params -> (strLetter='" & strLetter & "') (venmEmulatorType = " & venmEmulatorType.ToString & ") " & "(strShortName='" & strShortName & "') (strNote='" & strNote & "')", 0, 0, False, GalvoTra.genmTraceLineColor.[GREEN], True, False)
            End If
        End If

        ' The normalised letter is used both for the existence check and as the new connection's
        ' key, so " q" and "Q" refer to the same entry.
        strLetter = UCase(Trim(strLetter))

        If Len(strLetter) <> 1 Then
            blnLetterErr = True
        Else
            'MAKE SURE LETTER IS A CAPITAL LETTER A-Z
            If Asc(strLetter) < Asc("A") Or Asc(strLetter) > Asc("Z") Then
                blnLetterErr = True
            End If
        End If

        If blnLetterErr Then
            'DO NOTHING -> RETURN FALSE

        Else
            'IF CONNECTION ALREADY EXIST -> UPDATE INSTEAD OF TRYING TO ADD
            If MyBase.ItemExists(strLetter) Then
                UpdateEmulatorConnection(strLetter, strLetter, venmEmulatorType, venmHostType, strShortName, strNote, True)
                blnFunctionReturnValue = True
            Else
                'CONNECTION DOES NOT ALREADY EXIST -> CREATE A NEW CONNECTION
                objEmulatorConnection = New CEmulatorConnection
                With objEmulatorConnection
                    .Diagnostics = mobjDiagnostics
                    .EmulatorDefs = mobjEmulatorDefs
                    .Letter = strLetter
                    .EmulatorType = venmEmulatorType
                    .HostType = venmHostType
                    .ShortName = strShortName
                    .Note = strNote
                End With

                ' AddEmulatorConnectionByObject returns False for a duplicate letter. The jump
                ' skips setting True, so this function returns False with its exit trace still
                ' written.
                If Not AddEmulatorConnectionByObject(objEmulatorConnection) Then
                    GoTo Exit_AddEmulatorConnection
                End If

                blnFunctionReturnValue = True
            End If
        End If

Exit_AddEmulatorConnection:
        ' From here on, errors are ignored, so a failing trace call cannot send control back into
        ' the error handler.
        On Error Resume Next

        If objEmulatorConnection IsNot Nothing Then
            objEmulatorConnection = Nothing
        End If

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Returning " & blnFunctionReturnValue.ToString.ToUpper, 0, 0, False, GalvoTra.genmTraceLineColor.[GREEN], True, False)
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, GalvoTra.genmTraceLineColor.[BLACK])
            End If
        End If

        AddEmulatorConnection = blnFunctionReturnValue

        Exit Function

    Err_AddEmulatorConnection:
        Dim intErrNum As Integer
        Dim strErrDesc As String

        intErrNum = Err.Number
        strErrDesc = Err.Description

        'TRACE THE ERROR
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.[RED])
        End If

        ' After an error, execution continues past the failing statement and usually reaches the
        ' exit block. The result is whatever blnFunctionReturnValue held by then, which starts as
        ' False.
        Resume Next
    End Function

    ''' <summary>
    ''' Stores a ready-made connection under its own Letter. It returns False for Nothing or for a
    ''' letter already in use, and True only after the item is stored. Unlike AddEmulatorConnection,
    ''' it does no trimming, uppercasing or A to Z check on the letter, so callers must pass the key
    ''' in the form they will look it up by.
    ''' </summary>
    Public Function AddEmulatorConnectionByObject(ByRef objEmulatorConnection As CEmulatorConnection) As Boolean
        On Error GoTo Err_AddEmulatorConnectionByObject

        Dim intErrNum As Integer
        Dim strErrDesc As String

        AddEmulatorConnectionByObject = False

        'TRACE
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 3, GalvoTra.genmTraceLineColor.[GREEN])
        End If

        If objEmulatorConnection Is Nothing Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "WARNING:  objEmulatorConnection is NOTHING.", 3, 0, True, GalvoTra.genmTraceLineColor.[BLACK], True, False)
            End If
        Else
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "objEmulatorConnection.EmulatorType=" & objEmulatorConnection.EmulatorType, 3, 0, False, GalvoTra.genmTraceLineColor.[GREEN], True, False)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "objEmulatorConnection.Letter      ='" & objEmulatorConnection.Letter & "'", 3, 0, False, GalvoTra.genmTraceLineColor.[GREEN], True, False)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "objEmulatorConnection.ShortName   ='" & objEmulatorConnection.ShortName & "'", 3, 0, False, GalvoTra.genmTraceLineColor.[GREEN], True, False)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "objEmulatorConnection.Note        ='" & objEmulatorConnection.Note & "'", 3, 0, False, GalvoTra.genmTraceLineColor.[GREEN], True, False)
                End If
            End If

            With objEmulatorConnection

                ' The duplicate check uses the same key that the Add below uses, so two
                ' connections never share a letter through this path.
                If MyBase.ItemExists(.Letter) Then
                    'CONNECTION WITH THIS LETTER ALREADY EXISTS! DO NOT ADD!
                    GoTo Exit_AddEmulatorConnectionByObject
                End If

                'TRACE
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BEFORE MyBase.Add() -> MyBase.Count = " & MyBase.Count.ToString, 3, 0, False, GalvoTra.genmTraceLineColor.[GREEN], True, False)
                End If

                ' These assignments replace whatever the caller set, so every stored connection
                ' shares this collection's tracer and definitions.
                objEmulatorConnection.Diagnostics = mobjDiagnostics
                objEmulatorConnection.EmulatorDefs = mobjEmulatorDefs

                ' The item is stored before the event is raised, so handlers of
                ' EmulatorConnectionAdded already see it in the collection and in Count.
                MyBase.Add(objEmulatorConnection, objEmulatorConnection.Letter)

                'TRACE
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "AFTER MyBase.Add() -> MyBase.Count = " & MyBase.Count.ToString, 3, 0, False, GalvoTra.genmTraceLineColor.[GREEN], True, False)
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BEFORE RaiseEvent EmulatorConnectionAdded()", 3, 0, False, GalvoTra.genmTraceLineColor.[GREEN], True, False)
                    End If
                End If
                'RAISE EVENT-WE ADDED A NEW EMULATOR CONNECTION!
                RaiseEvent EmulatorConnectionAdded(objEmulatorConnection)
                'TRACE
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "AFTER RaiseEvent EmulatorConnectionAdded()", 3, 0, False, GalvoTra.genmTraceLineColor.[GREEN], True, False)
                End If
            End With

            ' Reached only when the item was stored. The duplicate path jumps to the exit label
            ' and leaves the flag untouched.
            mobjDirty.Dirty = True

            AddEmulatorConnectionByObject = True
        End If

Exit_AddEmulatorConnectionByObject:
        On Error Resume Next

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Return = " & AddEmulatorConnectionByObject, 3, 0, False, GalvoTra.genmTraceLineColor.[GREEN], True, False)
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 3, GalvoTra.genmTraceLineColor.[GREEN])
            End If
        End If

        Exit Function

    Err_AddEmulatorConnectionByObject:
        intErrNum = Err.Number
        strErrDesc = Err.Description

        'TRACE THE ERROR
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 3, GalvoTra.genmTraceLineColor.[RED])
        End If

        PrintDebugMessage(Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc)

        Resume Next
    End Function

    ''' <summary>
    ''' Looks for an existing connection with the same emulator type and host type and a short name
    ''' that matches without regard to case. It scans from position 1 and stops at the first match,
    ''' returning its letter through strLetter. Example: a stored "Prod" matches a strShortName of "
    ''' prod " because the argument is trimmed and both sides are uppercased. The stored name itself
    ''' is not trimmed. With no match, False is returned and strLetter is cleared.
    ''' </summary>
    Public Function ConnectionExists(ByVal venmEmulatorType As GalvoTra.genmEmulatorType, ByVal venmHostType As GalvoTra.genmHostType, ByVal strShortName As String, Optional ByRef strLetter As String = "") As Boolean
        Dim intIndex As Integer
        Dim intErrNum As Integer
        Dim strErrDesc As String
        Dim objEmulatorConnection As CEmulatorConnection = Nothing
        Dim blnFunctionReturnValue As Boolean = False
        Dim strTranslatedShortName As String = String.Empty

        On Error GoTo Err_ConnectionExists

        'TRACE
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                With mobjDiagnostics
                    .AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 3, GalvoTra.genmTraceLineColor.BLACK)
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound params -> (venmEmulatorType=" & venmEmulatorType & ") " & "(strShortName='" & strShortName & "')", 3, 0, False, GalvoTra.genmTraceLineColor.BLACK, True, False)
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Existing connections to examine -> " & MyBase.Count.ToString, 3, 0, False, GalvoTra.genmTraceLineColor.BLACK, True, False)
                End With
            End If
        End If

        With Me
            For intIndex = 1 To MyBase.Count
                'TRACE
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Examining connection " & intIndex.ToString & " of " & MyBase.Count.ToString & ":", 3, 0, False, GalvoTra.genmTraceLineColor.BLACK, True, False)
                End If

                ' Lookup by position through the trapping property, so a missing item comes back
                ' as Nothing rather than raising an error here.
                objEmulatorConnection = EmulatorConnection(intIndex)

                'TRACE
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        If objEmulatorConnection Is Nothing Then
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "WARNING: objEmulatorConnection is NOTHING!", 3, 0, False, GalvoTra.genmTraceLineColor.BLACK, True, False)
                        End If
                    End If
                End If

                'DOES CONNECTION MATCH (EXCEPT FOR LETTER)?
                With objEmulatorConnection
                    ' Both the emulator type and the host type must be equal before the short name
                    ' is compared. The plain And evaluates both tests.
                    If .EmulatorType = venmEmulatorType And .HostType = venmHostType Then
                        'TRACE
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Emulator Type MATCHES -> (objEmulatorConnection.EmulatorType=" & objEmulatorConnection.EmulatorType.ToString & ")", 3, 0, False, GalvoTra.genmTraceLineColor.BLACK, True, False)
                        End If

                        RaiseEvent TranslateTokens(objEmulatorConnection.ShortName, strTranslatedShortName)

                        If objEmulatorConnection.ShortName.ToUpper = strShortName.Trim.ToUpper Then
                            'TRACE
                            If mobjDiagnostics IsNot Nothing Then
                                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "ShortName MATCHES -> (objEmulatorConnection.ShortName=" & objEmulatorConnection.ShortName.ToString & ")", 3, 0, False, GalvoTra.genmTraceLineColor.BLACK, True, False)
                            End If

                            'IT DOES MATCH!
                            blnFunctionReturnValue = True
                            strLetter = objEmulatorConnection.Letter

                            If mobjDiagnostics IsNot Nothing Then
                                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "FOUND MATCHING existing connection -> Searching STOPPED.", 3, 0, False, GalvoTra.genmTraceLineColor.BLACK, True, False)
                            End If

                            ' Leaving the loop on the first match means that the letter returned
                            ' is the match at the lowest position.
                            Exit For
                        Else
                            'TRACE
                            If mobjDiagnostics IsNot Nothing Then
                                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "ShortName does NOT match -> (objEmulatorConnection.ShortName=" & objEmulatorConnection.ShortName.ToString & ")", 3, 0, False, GalvoTra.genmTraceLineColor.BLACK, True, False)
                            End If
                        End If
                    Else
                        'TRACE
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Emulator Type does NOT match -> (objEmulatorConnection.EmulatorType=" & objEmulatorConnection.EmulatorType.ToString & ")", 3, 0, False, GalvoTra.genmTraceLineColor.BLACK, True, False)
                        End If

                    End If
                End With
            Next intIndex
        End With

        On Error Resume Next

        If objEmulatorConnection IsNot Nothing Then
            objEmulatorConnection = Nothing
        End If

        ' Clears strLetter so that a caller's incoming value is never mistaken for a found letter.
        If blnFunctionReturnValue = False Then
            strLetter = ""
        End If

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                If blnFunctionReturnValue Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Returning " & blnFunctionReturnValue.ToString.ToUpper & " -> (strLetter='" & strLetter & "')", 3, 0, False, GalvoTra.genmTraceLineColor.BLACK, True, False)
                Else
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Returning " & blnFunctionReturnValue.ToString.ToUpper, 3, 0, False, GalvoTra.genmTraceLineColor.BLACK, True, False)
                End If

                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 3, GalvoTra.genmTraceLineColor.BLACK)
            End If
        End If

        ConnectionExists = blnFunctionReturnValue

        Exit Function

    Err_ConnectionExists:
        intErrNum = Err.Number
        strErrDesc = Err.Description

        'TRACE THE ERROR
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.[RED])
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Direct key check with the letter exactly as given, with no trimming or uppercasing, unlike
    ''' LetterIsAvailable.
    ''' </summary>
    Public Function ConnectionLetterExists(ByVal strLetter As String) As Boolean
        On Error GoTo Err_ConnectionLetterExists

        ConnectionLetterExists = False

        ConnectionLetterExists = Me.ItemExistsByKey(strLetter)

        On Error Resume Next

        Exit Function

Err_ConnectionLetterExists:
        Dim intErrNum As Integer
        Dim strErrDesc As String

        intErrNum = Err.Number
        strErrDesc = Err.Description

        'TRACE THE ERROR
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.[RED])
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' A blank or whitespace-only letter and an unknown letter both do nothing: no removal, no
    ''' event and no dirty flag. The item is removed before EmulatorConnectionDeleted is raised, so
    ''' handlers already see the collection without it.
    ''' </summary>
    Public Sub DeleteEmulatorConnection(ByVal strLetter As String)
        On Error GoTo Err_DeleteEmulatorConnection

        Dim objEmulatorConnection As CEmulatorConnection

        If strLetter.Trim = "" Then Exit Sub

        objEmulatorConnection = EmulatorConnection(strLetter)

        If objEmulatorConnection IsNot Nothing Then
            MyBase.Remove(strLetter)

            'RAISE EVENT DELETED
            RaiseEvent EmulatorConnectionDeleted(strLetter)

            'DIRTY
            mobjDirty.Dirty = True

        End If

        Exit Sub

Err_DeleteEmulatorConnection:
        Dim intErrNum As Integer
        Dim strErrDesc As String

        intErrNum = Err.Number
        strErrDesc = Err.Description

        'TRACE THE ERROR
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.[RED])
            End If
        End If

        Resume Next
    End Sub

    ''' <summary>
    ''' Repeatedly takes the item at position 1 and removes it until Count reaches 0. When
    ''' blnRaiseEvents is True, the deleted event is raised for each letter before that item is
    ''' removed. The dirty flag is set even when the collection was already empty.
    ''' </summary>
    Public Sub DeleteAllEmulatorConnections(ByVal blnRaiseEvents As Boolean)
        Dim objEmulatorConnection As CEmulatorConnection = Nothing

        On Error GoTo Err_DeleteAllEmulatorConnections

        'DELETES ALL EMULATOR CONNECTIONS
        With Me
            While MyBase.Count > 0
                objEmulatorConnection = EmulatorConnection(1)

                'RAISE EVENT DELETED
                If blnRaiseEvents Then
                    RaiseEvent EmulatorConnectionDeleted(objEmulatorConnection.Letter)
                End If

                MyBase.RemoveAt(1)
            End While

            ' Runs after the loop has already emptied the items, clearing whatever else the base
            ' collection keeps.
            MyBase.Clear()

            'DIRTY
            mobjDirty.Dirty = True
        End With

        On Error Resume Next

        objEmulatorConnection = Nothing

        Exit Sub

    Err_DeleteAllEmulatorConnections:
        Dim intErrNum As Integer
        Dim strErrDesc As String

        intErrNum = Err.Number
        strErrDesc = Err.Description

        'TRACE THE ERROR
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.[RED])
            End If
        End If

        Resume Next
    End Sub

    ''' <summary>
    ''' Tries letters A to Z in order and returns the first one that LetterIsAvailable reports as
    ''' free. Example: if A and B are in use and C is free, strLetter becomes "C" and True is
    ''' returned. If all 26 are taken, strLetter becomes "" and False is returned.
    ''' </summary>
    Public Function GetNextAvailableLetter(ByRef strLetter As String) As Boolean
        On Error GoTo Err_GetNextAvailableLetter

        Dim intIndex As Integer
        Dim intErrNum As Integer
        Dim strErrDesc As String
        Dim blnFoundIt As Boolean = False
        Dim blnFunctionReturnValue As Boolean = False

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 3, GalvoTra.genmTraceLineColor.[BLACK])
        End If

        With Me
            For intIndex = Asc("A") To Asc("Z")
                ' Chr(...).ToString produces a temporary string, so LetterIsAvailable's ByRef
                ' normalisation does not touch the loop variable.
                If LetterIsAvailable(Chr(intIndex).ToString, 4) Then
                    blnFoundIt = True
                    Exit For
                End If
            Next intIndex

            If blnFoundIt Then
                ' After Exit For, intIndex still holds the code of the free letter. This is why it
                ' is converted again here instead of being tracked separately.
                strLetter = Chr(intIndex).ToString

                blnFunctionReturnValue = True
            Else
                strLetter = ""
            End If
        End With

        GetNextAvailableLetter = blnFunctionReturnValue

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Returning " & blnFunctionReturnValue.ToString.ToUpper & " -> (strLetter='" & strLetter & "')", 3, 0, False, GalvoTra.genmTraceLineColor.[BLACK], True, False)
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 3, GalvoTra.genmTraceLineColor.[BLACK])
            End If
        End If

        Exit Function

    Err_GetNextAvailableLetter:
        intErrNum = Err.Number
        strErrDesc = Err.Description

        'TRACE THE ERROR
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.[RED])
        End If

        Resume Next

    End Function

    ''' <summary>
    ''' Only raises HighlightEmulatorConnection for listeners. The collection and the dirty flag are
    ''' left unchanged.
    ''' </summary>
    Public Sub HighlightEmulConnection(ByVal strLetter As String)
        On Error GoTo Err_HighlightEmulConnection
        RaiseEvent HighlightEmulatorConnection(strLetter)

        Exit Sub

Err_HighlightEmulConnection:
        Dim intErrNum As Integer
        Dim strErrDesc As String

        intErrNum = Err.Number
        strErrDesc = Err.Description

        'TRACE THE ERROR
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.[RED])
        End If

        Resume Next
    End Sub

    ''' <summary>
    ''' Returns True when the trimmed, uppercased letter is non-empty and no stored connection has
    ''' that Letter. A blank letter returns False. Because strLetter is ByRef, the caller's variable
    ''' is left normalised. For example, " c " becomes "C".
    ''' </summary>
    Public Function LetterIsAvailable(ByRef strLetter As String, Optional ByVal intTRACE_INDENT As Integer = 0) As Boolean
        Dim intIndex As Integer
        Dim intErrNum As Integer
        Dim strErrDesc As String
        Dim objEmulatorConnection As CEmulatorConnection = Nothing
        Dim blnFunctionReturnValue As Boolean = False

        On Error GoTo Err_LetterIsAvailable

        'REMOVE ANY EXTRA SPACES
        strLetter = strLetter.Trim.ToUpper

        'CHECK TO SEE IF THIS LETTER IS AVAILABLE FOR USE
        If strLetter = "" Then
            'NO LETTER -> NOT AVAILABLE
        Else
            'FIND OUT IF THIS LETTER IS BEING USED ALREADY ANYWHERE ELSE
            For intIndex = 1 To Count
                objEmulatorConnection = EmulatorConnection(intIndex)
                ' The comparison is exact and case-sensitive against the uppercased input. The
                ' first hit jumps to the exit with the result still False.
                If objEmulatorConnection.Letter = strLetter Then GoTo Exit_LetterIsAvailable
            Next intIndex

            'LETTER IS NOT IN USE
            blnFunctionReturnValue = True
        End If

Exit_LetterIsAvailable:
        On Error Resume Next

        If objEmulatorConnection IsNot Nothing Then
            objEmulatorConnection = Nothing
        End If

        LetterIsAvailable = blnFunctionReturnValue

        Exit Function

    Err_LetterIsAvailable:
        intErrNum = Err.Number
        strErrDesc = Err.Description

        'TRACE THE ERROR
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.[RED])
            End If
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Finds the connection by its original letter and normalises the new letter. It does nothing
    ''' when every field already matches, or when the new letter belongs to a different connection.
    ''' Otherwise it writes the fields, re-keys the connection if its letter changed, raises the
    ''' events and sets the dirty flag. Note is written only when blnUpdateNote is True.
    ''' </summary>
    Public Sub UpdateEmulatorConnection(ByVal strOrigLetter As String, ByVal strNewLetter As String, ByVal venmEmulatorType As GalvoTra.genmEmulatorType, ByVal venmHostType As GalvoTra.genmHostType, ByVal strShortName As String, ByVal strNote As String, Optional ByVal blnUpdateNote As Boolean = True)
        Dim objEmulatorConnection As CEmulatorConnection = Nothing

        On Error GoTo Err_UpdateEmulatorConnection

        objEmulatorConnection = EmulatorConnection(strOrigLetter)

        strNewLetter = UCase(Trim(strNewLetter))

        With objEmulatorConnection
            ' All five values equal means there is nothing to change, so no event is raised and
            ' the dirty flag stays unset.
            If .Letter = strNewLetter And .EmulatorType = venmEmulatorType And .HostType = venmHostType And .ShortName = strShortName And .Note = strNote Then
                'Do Nothing
            ElseIf MyBase.ItemExists(strNewLetter) AndAlso EmulatorConnection(strNewLetter) IsNot objEmulatorConnection Then
                'Do Nothing
            Else
                With objEmulatorConnection
                    .Letter = strNewLetter
                    .EmulatorType = venmEmulatorType
                    .HostType = venmHostType
                    .ShortName = strShortName
                    If blnUpdateNote Then .Note = strNote
                End With

                ' The base collection stores items by key, so changing the letter means removing
                ' the item under the old key and adding it under the new one. Example: moving "B"
                ' to "D" removes key B, adds key D, and raises
                ' UpdateEmulatorLetterInAllActions("B", "D").
                If strOrigLetter <> strNewLetter Then
                    If Not MyBase.ItemExists(strNewLetter) Then
                        Remove(strOrigLetter)
                        Add(objEmulatorConnection, strNewLetter)
                        RaiseEvent UpdateEmulatorLetterInAllActions(strOrigLetter, strNewLetter)
                    End If
                End If

                ' Raised for every applied update, whether or not the letter changed, with the
                ' original letter so listeners can find their old entry.
                RaiseEvent EmulatorConnectionChanged(objEmulatorConnection, strOrigLetter)

                mobjDirty.Dirty = True
            End If
        End With

        ' Errors during cleanup are ignored, so they cannot re-enter the handler below.
        On Error Resume Next

        objEmulatorConnection = Nothing

        Exit Sub

    Err_UpdateEmulatorConnection:
        Dim intErrNum As Integer
        Dim strErrDesc As String

        intErrNum = Err.Number
        strErrDesc = Err.Description

        'TRACE THE ERROR
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.[RED])
            End If
        End If

        Resume Next
    End Sub

#End Region

End Class
