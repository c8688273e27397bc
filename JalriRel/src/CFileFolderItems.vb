' Typed collection of CFileFolderItem objects on top of CGeneric_Collection. Each lookup checks
' ItemExists first and returns Nothing for an unknown position or key, so callers must test for
' Nothing rather than catch an error. Add and Clear pass straight to the base behaviour but
' discard any exception, so a failed call leaves no signal.
Option Strict On
Imports FTCollection
Imports EvlaRo
Imports GalvoTra
Imports FTTimer

<ComClass()>
Public Class CFileFolderItems
    Inherits CGeneric_Collection


    ''' <summary>
    ''' Overridden only to satisfy the base declaration; it returns the base count unchanged.
    ''' </summary>
    Public Overrides ReadOnly Property Count() As Integer
        Get
            Return MyBase.Count
        End Get
    End Property


    ''' <summary>
    ''' Position lookup; an index for which ItemExists is False yields Nothing.
    ''' </summary>
    Public ReadOnly Property File(ByVal intPositionIndex As Integer) As CFileFolderItem
        Get
            Dim objRtn As CFileFolderItem
            If ItemExists(intPositionIndex) = True Then
                objRtn = CType(MyBase.ItemByIndex(intPositionIndex), CFileFolderItem)
            Else
                objRtn = Nothing
            End If
            Return objRtn
        End Get
    End Property

    ''' <summary>
    ''' Key lookup with the same Nothing-on-miss rule as the positional overload.
    ''' </summary>
    Public ReadOnly Property File(ByVal strKey As String) As CFileFolderItem
        Get
            Dim objRtn As CFileFolderItem

            If ItemExists(strKey) = True Then
                objRtn = CType(MyBase.ItemByKey(strKey), CFileFolderItem)
            Else
                objRtn = Nothing
            End If

            Return objRtn
        End Get
    End Property


    ''' <summary>
    ''' Shadows the base Item with a typed return and behaves exactly like File(Integer).
    ''' </summary>
    Public Shadows ReadOnly Property Item(ByVal intPositionIndex As Integer) As CFileFolderItem
        Get
            Dim objRtn As CFileFolderItem

            If ItemExists(intPositionIndex) = True Then
                objRtn = CType(MyBase.ItemByIndex(intPositionIndex), CFileFolderItem)
            Else
                objRtn = Nothing
            End If

            Return objRtn
        End Get
    End Property

#Region "Class Events"

    Public Sub New()
        MyBase.New()
    End Sub


#End Region 'Class Events

#Region "Class Functions"


    ''' <summary>
    ''' Any exception from the base Clear is swallowed, so the caller cannot tell whether the items
    ''' were removed.
    ''' </summary>
    Public Overrides Sub Clear()
        Try
            MyBase.Clear()
        Catch ex As System.Exception
            ' Leave the exception blank (it is intentional).
        End Try
    End Sub


    Public Overloads Sub Add(ByVal objFile As CFileFolderItem)
        Try
            ' The cast to Object makes overload resolution choose the Add that takes Object
            ' instead of this typed Add, which would otherwise call itself.
            Add(CType(objFile, Object))
        Catch ex As System.Exception
            ' Leave the exception blank (it is intentional).
        End Try
    End Sub


#End Region   'Class Functions


End Class
