' Presents a generic collection base class as a container of CTemplate_Object items, adding typed
' lookups by position or by key. Each lookup first asks the base whether the item exists and only
' then casts what the base returns, so a missing entry yields Nothing. Diagnostics only holds a
' CDiag reference that a caller assigns.
Option Strict On
Option Explicit On

Imports EvlaRo
#Region "CTemplate_Objects -- Template Objects Collection object"
'''''*************************************************
'''''
'''''  Name:    CTemplate_Objects -- Template Objects Collection Object
'''''  Desc:    Maintainer of the Template_Object objects; holds the objects that can
'''''           be collected into a collection and used as a group.
'''''
'''''  Dependencies:
'''''           QuaneVan.CTemplate_Object
'''''
'''''  Functional Purpose:
'''''           Maintainer of the Template_Object objects; holds the objects that can
'''''           be collected into a collection and used as a group.
'''''
'''''*************************************************
''' -----------------------------------------------------------------------------
''' Interface: CTemplate_Objects
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Template_Object Container objects
''' </summary>
''' -----------------------------------------------------------------------------
#Enable Warning BC42353, BC42356, BC42376, BC42105, BC42106, BC42107, BC42355, BC42354, BC42372
<Microsoft.VisualBasic.ComClass()> _
Public Class CTemplate_Objects
    Inherits FTCollection.CGeneric_Collection

    ''' <summary>
    ''' Nothing in this class sets this field, so it stays Nothing until a caller assigns
    ''' Diagnostics.
    ''' </summary>
    Private mobjDiagnostics As CDiag

    '**************
    '* Properties
    '**************

    Public Overrides ReadOnly Property [Count]() As Integer
        Get
            ' Passes the base count straight through, with no filtering of items.
            Count = MyBase.Count
        End Get
    End Property

    Public Property Diagnostics() As CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(ByVal Value As CDiag)
            mobjDiagnostics = Value
        End Set
    End Property

    ''' <summary>
    ''' Gives the same result as the default Item indexer, under a named accessor.
    ''' </summary>
    Public ReadOnly Property [Template_Object](ByVal intPositionIndex As Integer) As CTemplate_Object
        Get
            If Me.ItemExists(intPositionIndex) Then
                ' The existence check does not test the item's type, so DirectCast throws
                ' InvalidCastException if the base holds an object that is not a CTemplate_Object.
                Template_Object = DirectCast(MyBase.ItemByIndex(intPositionIndex), CTemplate_Object)
            Else
                Template_Object = Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property [Template_Object](ByVal strKey As String) As CTemplate_Object
        Get
            If Me.ItemExists(strKey) Then
                ' Works like the positional lookup: a missing key yields Nothing, and an item of
                ' another type fails the cast.
                Template_Object = DirectCast(MyBase.ItemByKey(strKey), CTemplate_Object)
            Else
                Template_Object = Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' As the default property, collection(i) returns the same object as Template_Object(i).
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal intPositionIndex As Integer) As CTemplate_Object
        Get
            If Me.ItemExists(intPositionIndex) Then
                Item = DirectCast(MyBase.ItemByIndex(intPositionIndex), CTemplate_Object)
            Else
                Item = Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Lets callers choose the key overload of the base ItemExists by name.
    ''' </summary>
    Public ReadOnly Property ItemExistsByKey(ByVal strKey As String) As Boolean
        Get
            ItemExistsByKey = MyBase.ItemExists(strKey)
        End Get
    End Property

    ''' <summary>
    ''' Lets callers choose the position overload of the base ItemExists by name.
    ''' </summary>
    Public ReadOnly Property ItemExistsByPosIndex(ByVal intPositionIndex As Integer) As Boolean
        Get
            ItemExistsByPosIndex = MyBase.ItemExists(intPositionIndex)
        End Get
    End Property

    '**************
    '* Methods
    '**************

    '' Constructor
    Sub New()

    End Sub

    Public Overrides Sub Clear()
        ' Any exception raised by the base clear is caught here and not rethrown to the caller.
        Try
            MyBase.Clear()

        Catch ex As Exception

        End Try
    End Sub

End Class
#End Region
