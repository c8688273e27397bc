' Wraps the generic base collection so that stored items come back typed as CTemplate_Object.
' Every typed getter first asks the base ItemExists about the index or key, and returns Nothing
' when the entry is absent instead of doing the lookup. Count and the two existence checks pass
' straight through to the base class.
Option Explicit On
Option Strict On

Imports FTCollection.CGeneric_Collection

<ComClass()> _
Public Class CTemplate_Objects
    Inherits FTCollection.CGeneric_Collection

#Region "Properties"

    Public Overrides ReadOnly Property Count() As Integer
        Get
            Count = MyBase.Count()
        End Get
    End Property

    'This property can be used to retrieve an objects in the collection.
    Public ReadOnly Property Template_Object(ByVal intPositionIndex As Integer) As CTemplate_Object
        Get
            If MyBase.ItemExists(intPositionIndex) Then
                ' CType throws an InvalidCastException if the stored item is not a
                ' CTemplate_Object, because the existence check only guards against absent
                ' entries.
                Template_Object = CType(MyBase.ItemByIndex(intPositionIndex), CTemplate_Object)
            Else
                Template_Object = Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property Template_Object(ByVal strKey As String) As CTemplate_Object
        Get
            If MyBase.ItemExists(strKey) Then
                Template_Object = CType(MyBase.ItemByKey(strKey), CTemplate_Object)
            Else
                Template_Object = Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Gives the same result as the integer Template_Object overload, under the name Item.
    ''' </summary>
    Public Overloads ReadOnly Property [Item](ByVal intPositionIndex As Integer) As CTemplate_Object
        Get
            If MyBase.ItemExists(intPositionIndex) = True Then
                [Item] = CType(MyBase.ItemByIndex(intPositionIndex), CTemplate_Object)
            Else
                [Item] = Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Gives the same result as the string Template_Object overload.
    ''' </summary>
    Public Overloads ReadOnly Property ItemByStrKey(ByVal strKey As String) As CTemplate_Object
        Get
            If MyBase.ItemExists(strKey) = True Then
                ItemByStrKey = CType(MyBase.ItemByKey(strKey), CTemplate_Object)
            Else
                ItemByStrKey = Nothing
            End If
        End Get
    End Property

    Public Overloads ReadOnly Property ItemExistsByKey(ByVal strKey As String) As Boolean
        Get
            ItemExistsByKey = MyBase.ItemExists(strKey)
        End Get
    End Property

    Public Overloads ReadOnly Property ItemExistsByPosIndex(ByVal intPositionIndex As Integer) As Boolean
        Get
            ItemExistsByPosIndex = MyBase.ItemExists(intPositionIndex)
        End Get
    End Property

#End Region

#Region "Constructors & destructors"

    Public Sub New()
        MyBase.New()

    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Any exception from the base Clear is swallowed, so callers get no sign that the clear
    ''' failed.
    ''' </summary>
    Public Overrides Sub Clear()
        Try
            MyBase.Clear()

        Catch exException As Exception
            'Do nothing.

        End Try
    End Sub

#End Region

End Class
