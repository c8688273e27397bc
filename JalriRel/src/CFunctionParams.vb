' Keeps an ordered collection of CFunctionParam objects on top of the generic collection base
' class. Lookups by position or string key return Nothing for a missing item instead of failing.
' InitializeParameters builds one parameter per slot of a function definition, keyed by its
' position. Copy refills this collection with new parameter objects copied from another
' collection.
Option Strict Off
Option Explicit On

Imports GalvoTra

<ComClass()> Public Class CFunctionParams
    Inherits FTCollection.CGeneric_Collection

    Public Overloads Overrides ReadOnly Property Count() As Integer
        Get
            Count = MyBase.Count
        End Get
    End Property

    ''' <summary>
    ''' Both FunctionParam overloads, Item and ItemByStrKey check ItemExists first, so an
    ''' out-of-range index or an unknown key yields Nothing.
    ''' </summary>
    Public Overloads ReadOnly Property FunctionParam(ByVal intPositionIndex As Integer) As CFunctionParam
        Get
            If ItemExists(intPositionIndex) = True Then
                FunctionParam = ItemByIndex(intPositionIndex)
            Else
                FunctionParam = Nothing
            End If
        End Get
    End Property

    Public Overloads ReadOnly Property FunctionParam(ByVal strKey As String) As CFunctionParam
        Get
            If ItemExists(strKey) = True Then
                FunctionParam = ItemByKey(strKey)
            Else
                FunctionParam = Nothing
            End If
        End Get
    End Property

    Default Public Overloads ReadOnly Property Item(ByVal intPositionIndex As Integer) As CFunctionParam
        Get
            If ItemExists(intPositionIndex) = True Then
                Item = ItemByIndex(intPositionIndex)
            Else
                Item = Nothing
            End If
        End Get
    End Property

    Public Overloads ReadOnly Property ItemByStrKey(ByVal strKey As String) As CFunctionParam
        Get
            If ItemExists(strKey) = True Then
                ItemByStrKey = ItemByKey(strKey)
            Else
                ItemByStrKey = Nothing
            End If
        End Get
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub Clear()
        Try
            MyBase.Clear()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Clear runs first, so afterwards the collection holds only the copies. Each copy is added
    ''' through Add with no key argument.
    ''' </summary>
    Public Sub Copy(ByRef objSourceObjects As CFunctionParams)
        Dim objNew As CFunctionParam

        On Error GoTo Copy_Error

        Clear()
        For Each objCurrentParam As CFunctionParam In objSourceObjects
            objNew = New CFunctionParam
            objNew.Copy(objCurrentParam)
            Add(objNew)
        Next objCurrentParam

    Copy_Exit:
        On Error Resume Next
        objNew = Nothing
        Exit Sub

    Copy_Error:
        Resume Next
    End Sub

    ''' <summary>
    ''' Adds one parameter per definition slot, taking IsOptional and VariableType from the
    ''' definition and leaving the value unset. Keys are the 1-based positions as strings:
    ''' ParamCount 3 adds keys "1", "2" and "3", and ParamCount 0 adds none. Existing items are not
    ''' cleared first.
    ''' </summary>
    Public Sub InitializeParameters(ByRef objFunctionDef As CFunctionDef)
        Dim objNew As CFunctionParam
        Dim intIndex As Integer

        On Error GoTo InitializeParameters_Error

        For intIndex = 1 To objFunctionDef.ParamCount
            objNew = New CFunctionParam
            With objNew
                .IsOptional = objFunctionDef.ParamOptional(intIndex)
                .VariableType = objFunctionDef.ParamType(intIndex)
            End With
            Add(objNew, CStr(intIndex))
            If Not (objNew Is Nothing) Then objNew = Nothing
        Next

    InitializeParameters_Exit:
        On Error Resume Next
        ' objFunctionDef is passed ByRef, so here and in the error handler the caller's own
        ' variable is set to Nothing.
        If Not (objFunctionDef Is Nothing) Then objFunctionDef = Nothing
        Exit Sub

    InitializeParameters_Error:
        objFunctionDef = Nothing
        ' Unlike the other methods, this passes errors on to the caller with the original number,
        ' source and description.
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Sub

    ''' <summary>
    ''' This method and ItemExistsByPosIndex turn any exception from ItemExists into False.
    ''' </summary>
    Public Function ItemExistsByKey(ByVal strKey As String) As Boolean
        Dim blnReturn As Boolean = False

        Try
            blnReturn = ItemExists(strKey)
            Return blnReturn
        Catch ex As Exception
            Return blnReturn
        End Try
    End Function

    Public Function ItemExistsByPosIndex(ByVal intPositionIndex As Integer) As Boolean
        Dim blnReturn As Boolean = False

        Try
            blnReturn = ItemExists(intPositionIndex)
            Return blnReturn
        Catch ex As Exception
            Return blnReturn
        End Try
    End Function

End Class
