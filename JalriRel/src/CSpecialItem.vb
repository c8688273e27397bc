' Holds the descriptive data for one special item: category, item type, key, name, description and
' associated list column name. Every property but Token is a plain read/write wrapper over its
' private field, with no validation. Token is derived from Key each time it is read, so the two
' always stay in step.
Option Strict Off
Option Explicit On
Imports GalvoTra

<ComClass()> _
Public Class CSpecialItem

    'local variable(s) to hold property value(s)
    '   Local Copy of Properties
    Private mvenmCategory As genmSpecialItemsCategory
    Private mstrDescription As String
    Private mvenmItemType As genmSpecialItems
    Private mstrKey As String
    Private mstrName As String
    Private mstrAssociatedListColName As String

    'Events
    Public Shadows Event FTNotify(ByVal strMsg As String)
    Public Shadows Event FTError(ByVal strMsg As String, ByVal strMsgTitle As String, ByVal intErrNum As Integer, ByVal intFlags As Integer)
    ''' <summary>
    ''' btnResponse is passed ByRef, so a handler can write its chosen answer back into the variable
    ''' the raiser passed in.
    ''' </summary>
    Public Shadows Event FTQuery(ByVal strMsg As String, ByVal strMsgTitle As String, ByRef btnResponse As genmMsgBoxResult, ByVal btnDefault As genmMsgBoxResult)


    '********************************
    '    Properties
    '********************************

    'Associated list column
    Public Property AssociatedListColName() As String
        Get
            AssociatedListColName = mstrAssociatedListColName
        End Get
        Set(ByVal Value As String)
            mstrAssociatedListColName = Value
        End Set
    End Property
    'Category
    Public Property Category() As genmSpecialItemsCategory
        Get
            Category = mvenmCategory
        End Get
        Set(ByVal Value As genmSpecialItemsCategory)
            mvenmCategory = Value
        End Set
    End Property

    'Special item description (ex: pdf cover location)
    Public Property Description() As String
        Get
            Description = mstrDescription
        End Get
        Set(ByVal Value As String)
            mstrDescription = Value
        End Set
    End Property

    'Component Type
    Public Property ItemType() As genmSpecialItems
        Get
            ItemType = mvenmItemType
        End Get
        Set(ByVal Value As genmSpecialItems)
            mvenmItemType = Value
        End Set
    End Property

    'Special item key ( the name that will be used to access the key if the collection is keyes)
    Public Property Key() As String
        Get
            Key = mstrKey
        End Get
        Set(ByVal Value As String)
            ' Any string is accepted here, with no check for empty or repeated keys. Setting Key
            ' also changes what Token returns from then on.
            mstrKey = Value
        End Set
    End Property

    'Name of the special item
    Public Property Name() As String
        Get
            Name = mstrName
        End Get
        Set(ByVal Value As String)
            mstrName = Value
        End Set
    End Property

    'Token Key ([*key])
    Public ReadOnly Property Token() As String
        Get
            ' The token is built fresh on every read by wrapping the current key, so nothing needs
            ' updating when Key changes. For example, Key "Cover" gives "[*Cover]".
            Token = "[*" & mstrKey & "]"
        End Get
    End Property
    ''' <summary>
    ''' String fields start as empty strings rather than Nothing, so the getters can be concatenated
    ''' or compared safely before any setter runs.
    ''' </summary>
    Public Sub New()
        Try
            mstrAssociatedListColName = ""
            ' The enum fields start at 0, which means whichever enum member has the value zero.
            mvenmCategory = 0
            mstrDescription = ""
            mvenmItemType = 0
            mstrKey = ""
            mstrName = ""
        Catch excep As System.Exception
        End Try
    End Sub

End Class
