''' <summary>
''' Holds the descriptive metadata for one kind of script action: its group, key, display name and
''' action type, plus flags saying where it may appear (inside or outside error tasks and mouse
''' sequences, in mouse buttons), whether it and its note are editable, whether it is listed, and an
''' optional icon key. Each settable property reads and writes only its own private field, so values
''' change only when a caller assigns them. The constructor supplies the defaults. Deletable is
''' computed from the action type and StartsWithVowel from the name on every read. The ComClass
''' attribute exposes the class to COM clients.
''' </summary>
<ComClass()>
Public Class CActionDef

    Private mstrActionGroup As String
    Private mstrActionKey As String
    Private mstrActionName As String
    ''' <summary>
    ''' Holds gintAction from the constructor until a caller assigns a type. Deletable compares it
    ''' with enm_EndTask on each read, so setting ActionType to or from enm_EndTask changes
    ''' Deletable at once.
    ''' </summary>
    Private mvenmActionType As GalvoTra.genmAction

    Private mblnAllowClearInputInhibit As Boolean
    Private mblnAllowErrorHandling As Boolean
    Private mblnAllowInErrorTask As Boolean
    Private mblnAllowOutsideErrorTask As Boolean
    Private mblnAllowInMouseButton As Boolean
    Private mblnAllowInMouseSeq As Boolean
    Private mblnAllowOutsideMouseSeq As Boolean

    Private mintDetailLineCount As Integer
    Private mblnEditable As Boolean
    Private mblnEditableNote As Boolean
    ''' <summary>
    ''' Starts empty from the constructor and is stored and returned unchanged, with no check on its
    ''' contents.
    ''' </summary>
    Private mstrIconKeyOverride As String
    Private mblnIsHllapiCtrlKey As Boolean
    Private mblnListable As Boolean
    Private mblnStartsWithVowel As Boolean

#Region "Properties"
    Public Property ActionGroup() As String
        Get
            ActionGroup = mstrActionGroup
        End Get
        Set(Value As String)
            mstrActionGroup = Value
        End Set
    End Property

    Public Property ActionKey() As String
        Get
            ActionKey = mstrActionKey
        End Get
        Set(Value As String)
            mstrActionKey = Value
        End Set
    End Property

    Public Property ActionName() As String
        Get
            ActionName = mstrActionName
        End Get
        Set(Value As String)
            mstrActionName = Value
        End Set
    End Property

    Public Property ActionType() As GalvoTra.genmAction
        Get
            ActionType = mvenmActionType
        End Get
        Set(Value As GalvoTra.genmAction)
            mvenmActionType = Value
        End Set
    End Property

    ''' <summary>
    ''' Whether an action of this type may be deleted, cut or copied by the user: every type but
    ''' End Task, which closes each task (the editor drops it from any selection).
    ''' </summary>
    Public ReadOnly Property Deletable() As Boolean
        Get
            Deletable = (mvenmActionType <> GalvoTra.genmAction.enm_EndTask)
        End Get
    End Property

    Public Property AllowClearInputInhibit() As Boolean
        Get
            AllowClearInputInhibit = mblnAllowClearInputInhibit
        End Get
        Set(Value As Boolean)
            mblnAllowClearInputInhibit = Value
        End Set
    End Property
    Public Property AllowErrorHandling() As Boolean
        Get
            AllowErrorHandling = mblnAllowErrorHandling
        End Get
        Set(Value As Boolean)
            mblnAllowErrorHandling = Value
        End Set
    End Property

    Public Property AllowInErrorTask() As Boolean
        Get
            AllowInErrorTask = mblnAllowInErrorTask
        End Get
        Set(Value As Boolean)
            mblnAllowInErrorTask = Value
        End Set
    End Property

    Public Property AllowOutsideErrorTask() As Boolean
        Get
            AllowOutsideErrorTask = mblnAllowOutsideErrorTask
        End Get
        Set(Value As Boolean)
            mblnAllowOutsideErrorTask = Value
        End Set
    End Property

    Public Property AllowInMouseButton() As Boolean
        Get
            AllowInMouseButton = mblnAllowInMouseButton
        End Get
        Set(Value As Boolean)
            mblnAllowInMouseButton = Value
        End Set
    End Property
    Public Property AllowInMouseSeq() As Boolean
        Get
            AllowInMouseSeq = mblnAllowInMouseSeq
        End Get
        Set(Value As Boolean)
            mblnAllowInMouseSeq = Value
        End Set
    End Property

    Public Property AllowOutsideMouseSeq() As Boolean
        Get
            AllowOutsideMouseSeq = mblnAllowOutsideMouseSeq
        End Get
        Set(Value As Boolean)
            mblnAllowOutsideMouseSeq = Value
        End Set
    End Property

    Public Property DetailLineCount() As Integer
        Get
            DetailLineCount = mintDetailLineCount
        End Get
        Set(Value As Integer)
            mintDetailLineCount = Value
        End Set
    End Property

    Public Property Editable() As Boolean
        Get
            Editable = mblnEditable
        End Get
        Set(Value As Boolean)
            mblnEditable = Value
        End Set
    End Property

    Public Property EditableNote() As Boolean
        Get
            EditableNote = mblnEditableNote
        End Get
        Set(Value As Boolean)
            mblnEditableNote = Value
        End Set
    End Property

    Public Property IconKeyOverride() As String
        Get
            IconKeyOverride = mstrIconKeyOverride
        End Get
        Set(Value As String)
            mstrIconKeyOverride = Value
        End Set
    End Property

    Public Property IsHllapiCtrlKey() As Boolean
        Get
            IsHllapiCtrlKey = mblnIsHllapiCtrlKey
        End Get
        Set(Value As Boolean)
            mblnIsHllapiCtrlKey = Value
        End Set
    End Property

    Public Property Listable() As Boolean
        Get
            Listable = mblnListable
        End Get
        Set(Value As Boolean)
            mblnListable = Value
        End Set
    End Property

#End Region

#Region "Read-Only Properties"

    Public ReadOnly Property StartsWithVowel() As Boolean
        Get
            Dim strFirstLetter As String

            ' ActionName must be set to a non-empty string before this property is read. With the
            ' constructor's empty default, Substring(0, 1) throws ArgumentOutOfRangeException, and
            ' a Nothing name throws NullReferenceException. ToUpper makes the test
            ' case-insensitive, so "e" counts the same as "E".
            strFirstLetter = mstrActionName.Substring(0, 1).ToUpper
            ' Only the five letters A, E, I, O and U count, so Y and accented letters give False.
            ' For example, a name of "Insert text" gives "I" and True, while "move cursor" gives
            ' "M" and False.
            If strFirstLetter = "A" OrElse
        strFirstLetter = "E" OrElse
        strFirstLetter = "I" OrElse
        strFirstLetter = "O" OrElse
        strFirstLetter = "U" Then
                StartsWithVowel = True
            Else
                StartsWithVowel = False
            End If
        End Get
    End Property

#End Region

    Public Sub New()
        MyBase.New()

        Try
            mstrActionGroup = ""
            mstrActionKey = ""
            mstrActionName = ""
            ' gintAction is only a starting value. A caller is expected to assign the real
            ' ActionType after construction.
            mvenmActionType = GalvoTra.genmAction.gintAction
            mblnAllowClearInputInhibit = False
            mblnAllowErrorHandling = False
            ' Both error-task flags start True, so a new definition is allowed both inside and
            ' outside error tasks until a caller clears one of them.
            mblnAllowInErrorTask = True
            mblnAllowOutsideErrorTask = True
            ' Among the mouse flags, only AllowOutsideMouseSeq starts True. By default the action
            ' is allowed outside mouse sequences but not inside one or in a mouse button.
            mblnAllowInMouseButton = False
            mblnAllowInMouseSeq = False
            mblnAllowOutsideMouseSeq = True

            ' Zero is the default detail line count. The class stores whatever count is assigned
            ' without any range check, including negative values.
            mintDetailLineCount = 0

            mblnEditable = False
            mblnEditableNote = False
            mstrIconKeyOverride = ""
            mblnIsHllapiCtrlKey = False
            ' Listable is the only other flag that starts True. Editable, EditableNote,
            ' IsHllapiCtrlKey, AllowClearInputInhibit and AllowErrorHandling all start False.
            mblnListable = True

            Exit Sub
        Catch ex As Exception

        End Try

    End Sub

End Class
