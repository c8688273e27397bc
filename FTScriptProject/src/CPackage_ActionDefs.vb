' Holds a fixed catalogue of package action definitions and translates between their names, keys
' and types. The constructor creates the Win32 helper and then fills the collection through
' SetupPackageActionDefs, which calls AddPackageActionDef once per action. Each definition is
' stored under a key that the helper's GenerateKey derives from the action name. The lookup
' functions walk the collection in order and stop at the first match. They return an empty string,
' 0 or Nothing when nothing matches or an error is raised. The helper must exist before setup
' runs, since key generation depends on it.
Option Explicit On

Imports FTCollection
Imports JalriRel
Imports GalvoTra
Imports FTWin32

<ComClass()>
Public Class CPackage_ActionDefs
    Inherits CGeneric_Collection

#Region "Class Variables"

    ''' <summary>
    ''' Used only to generate the storage key for each definition in AddPackageActionDef.
    ''' </summary>
    Private mobjFTWin32 As CWin32Helper

#End Region

#Region "Class Properties"

    ''' <remarks>Master as of 4/6/2018</remarks>
    Public Overrides ReadOnly Property Count() As Integer
        Get
            Return MyBase.Count
        End Get
    End Property


    ''' <remarks>Master as of 4/6/2018</remarks>
    ReadOnly Property Package_ActionDef(intPositionIndex As Integer) As CPackage_ActionDef
        Get
            ' A position that does not exist gives Nothing instead of raising an error.
            If MyBase.ItemExists(intPositionIndex) Then
                Return CType(MyBase.ItemByIndex(intPositionIndex), CPackage_ActionDef)
            Else
                Return Nothing
            End If
        End Get
    End Property


    ''' <remarks>Master as of 4/6/2018</remarks>
    ReadOnly Property Package_ActionDef(strKey As String) As CPackage_ActionDef
        Get

            ' A missing key gives Nothing, so callers that read members from the result without
            ' checking will raise an error.
            If MyBase.ItemExists(strKey) Then
                Return CType(MyBase.ItemByKey(strKey), CPackage_ActionDef)
            Else
                Return Nothing
            End If

        End Get
    End Property

#End Region

#Region "Class Methods"

    ''' <summary>
    ''' The helper is created first because SetupPackageActionDefs needs it to build keys; any
    ''' exception here leaves the collection partly or wholly empty.
    ''' </summary>
    Public Sub New()

        Try
            'Variable(s) Initialization
            mobjFTWin32 = New CWin32Helper

            SetupPackageActionDefs()
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Removes every definition, including the three built-in ones, and nothing re-adds them
    ''' afterwards.
    ''' </summary>
    Public Overrides Sub Clear()
        Try
            MyBase.Clear()
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Checks whether the specified action type exists
    ''' </summary>
    ''' <remarks>Master as of 11/9/2018</remarks>
    Function Exists(strPackageActionName As String) As Boolean
        ' The argument is used as a collection key. When no item has that key, the property
        ' returns Nothing and reading PackageActionName raises an error; the handler jumps to the
        ' exit with the result still False.
        On Error GoTo PROC_ERR
        Exists = False

        ' A definition found under that key but with an empty name also counts as not existing.
        If Not Package_ActionDef(strPackageActionName).PackageActionName = "" Then Exists = True

PROC_EXIT:
        Exit Function

PROC_ERR:
        GoTo PROC_EXIT
    End Function


    ''' <summary>
    ''' Return reference to the Package Action Definition object associated with the specified Package Action Type
    ''' </summary>
    ''' <remarks>Master as of 3/15/2018</remarks>
    Function ItemByPkgActionType(ByRef venmPackageActionType As genmPackageActionTypes) As CPackage_ActionDef
        ' The parameter is ByRef, but the function only reads it.
        On Error GoTo PROC_ERR
        ItemByPkgActionType = Nothing

        ' Returns the first definition whose type matches; if none matches, the result stays
        ' Nothing.
        For Each objPackage_ActionDef As CPackage_ActionDef In Me
            If objPackage_ActionDef.PackageActionType = venmPackageActionType Then
                ItemByPkgActionType = objPackage_ActionDef
                Exit For
            End If
        Next

PROC_EXIT:
        On Error Resume Next
        Exit Function

PROC_ERR:
        GoTo PROC_EXIT

    End Function


    ''' <summary>
    ''' Returns a String containing the Action Key for the specified Package Action Name
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks>Master as of 4/5/2018</remarks>
    Function RetrieveActionKeyFromActionName(strPackageActionName As String) As String
        ' Compares names exactly as given, so a name that differs only in case or spacing finds
        ' nothing and yields an empty string.
        On Error GoTo PROC_ERR
        Dim strActionKey As String = ""

        For Each objItem As CPackage_ActionDef In Me
            With objItem
                If .PackageActionName = strPackageActionName Then
                    strActionKey = .PackageActionKey
                    Exit For
                End If
            End With
        Next

        RetrieveActionKeyFromActionName = strActionKey

PROC_EXIT:
        On Error Resume Next
        Exit Function

PROC_ERR:
        RetrieveActionKeyFromActionName = ""
        GoTo PROC_EXIT

    End Function


    ''' <summary>
    ''' Returns a String containing the Action Key for the specified Package Action type
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks>Master as of 4/5/2018</remarks>
    Function RetrieveActionKeyFromActionType(venmPackageActionType As genmPackageActionTypes) As String
        ' Because the loop stops at the first match, if two definitions ever shared a type, only
        ' the earlier one's key is returned.
        On Error GoTo PROC_ERR
        Dim strActionKey As String = ""

        For Each objItem As CPackage_ActionDef In Me
            With objItem
                If .PackageActionType = venmPackageActionType Then
                    strActionKey = .PackageActionKey
                    Exit For
                End If
            End With
        Next

        RetrieveActionKeyFromActionType = strActionKey

PROC_EXIT:
        On Error Resume Next
        Exit Function

PROC_ERR:
        RetrieveActionKeyFromActionType = ""
        GoTo PROC_EXIT

    End Function


    ''' <summary>
    ''' Return a String containing the specified Package Action Name associated with the Package Action Type
    ''' </summary>
    ''' <remarks>Master as of 3/15/2018</remarks>
    Function RetrieveActionNameFromActionType(venmPackageActionType As genmPackageActionTypes) As String
        ' Same first-match scan as the key lookup, returning the name instead; an unmatched type
        ' yields an empty string.
        On Error GoTo PROC_ERR
        Dim strActionName As String = ""

        For Each objItem As CPackage_ActionDef In Me
            With objItem
                If .PackageActionType = venmPackageActionType Then
                    strActionName = .PackageActionName
                    Exit For
                End If
            End With
        Next

        RetrieveActionNameFromActionType = strActionName

PROC_EXIT:
        On Error Resume Next
        Exit Function

PROC_ERR:
        RetrieveActionNameFromActionType = ""
        GoTo PROC_EXIT

    End Function


    Function RetrieveActionTypeFromActionKey(strActionKey As String) As genmPackageActionTypes
        On Error GoTo PROC_ERR
        ' A value of 0 is returned when no definition has the given key, so callers cannot tell a
        ' missing key from a definition whose type is 0.
        Dim venmPackageActionType As genmPackageActionTypes = 0

        For Each objItem As CPackage_ActionDef In Me
            With objItem
                If .PackageActionKey = strActionKey Then
                    venmPackageActionType = .PackageActionType
                    Exit For
                End If
            End With
        Next

        RetrieveActionTypeFromActionKey = venmPackageActionType

PROC_EXIT:
        On Error Resume Next
        Exit Function

PROC_ERR:
        RetrieveActionTypeFromActionKey = 0
        GoTo PROC_EXIT

    End Function


    ''' <summary>
    ''' The result is set to 0 up front so an unmatched name or a raised error both return 0.
    ''' </summary>
    Function RetrieveActionTypeFromActionName(strPackageActionName As String) As genmPackageActionTypes
        On Error GoTo PROC_ERR
        RetrieveActionTypeFromActionName = 0

        For Each objPackage_ActionDef As CPackage_ActionDef In Me
            With objPackage_ActionDef
                If .PackageActionName = strPackageActionName Then
                    RetrieveActionTypeFromActionName = .PackageActionType
                    Exit For
                End If
            End With
        Next

PROC_EXIT:
        On Error Resume Next
        Exit Function

PROC_ERR:
        GoTo PROC_EXIT

    End Function


    ''' <summary>
    ''' Add a Package Action Definition object into the Package Action Definitions object
    ''' </summary>
    ''' <returns>Boolean</returns>
    ''' <remarks>Master as of 3/15/2018</remarks>
    Private Function AddPackageActionDef(strPackageActionName As String, venmPackageActionType As genmPackageActionTypes) As Boolean
        ' Returns True only if every step after the error handler is armed ran without raising an
        ' error.
        Dim objPackage_ActionDef As CPackage_ActionDef = Nothing
        Dim strActionKey As String = String.Empty
        Dim blnFailed As Boolean = False

        On Error GoTo PROC_ERR
        AddPackageActionDef = False
        objPackage_ActionDef = New CPackage_ActionDef
        ' The key comes from the name, so each name produces one key; adding a second definition
        ' with the same name would give the same key.
        strActionKey = mobjFTWin32.GenerateKey(strPackageActionName)

        With objPackage_ActionDef
            .PackageActionKey = strActionKey
            .PackageActionName = strPackageActionName
            .PackageActionType = venmPackageActionType
        End With

        ' If the base Add rejects the item, for example over a duplicate key, the handler sets
        ' blnFailed and execution resumes, so the function returns False.
        MyBase.Add(objPackage_ActionDef, objPackage_ActionDef.PackageActionKey)
        AddPackageActionDef = Not blnFailed

PROC_EXIT:
        On Error Resume Next
        objPackage_ActionDef = Nothing
        Exit Function

' Resume Next continues with the statement after the failing one, so later steps still run after a
' failure.
PROC_ERR:
        blnFailed = True
        Resume Next

    End Function ' AddPackageActionDef


    ''' <summary>
    ''' Registers the built-in action definitions in this order, which is also the order the lookup
    ''' functions scan them.
    ''' </summary>
    Private Sub SetupPackageActionDefs()
        On Error GoTo PROC_ERR

        ' A failure in one call is absorbed by Resume Next, so the remaining definitions are still
        ' added.
        Call AddPackageActionDef("Run Task", genmPackageActionTypes.enmRunTask)
        Call AddPackageActionDef("Launch Application", genmPackageActionTypes.enmLaunchApplication)
        Call AddPackageActionDef("Launch URL", genmPackageActionTypes.enmLaunchURL)

PROC_EXIT:
        Exit Sub

PROC_ERR:
        Resume Next

    End Sub

#End Region

End Class
