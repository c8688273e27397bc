Imports FTCollection

''' <summary>
''' Represents collection of Lookup List columns.
''' </summary>
<ComClass()>
Public Class CLookupListCols
    Inherits CGeneric_Collection
    ''' <summary>
    ''' Returns the Lookup List count. Wrapper Property for the base class.
    ''' </summary>
    ''' <returns>Integer.</returns>
    Public Overrides ReadOnly Property Count() As Integer
        Get
            Count = MyBase.Count
        End Get
    End Property
    ''' <summary>
    ''' Returns a LookupListCol based on an index.
    ''' </summary>
    ''' <param name="intPositionIndex">Index</param>
    ''' <returns>Lookup List Column object.</returns>
    Public ReadOnly Property LookupListCol(ByVal intPositionIndex As Integer) As CLookupListCol
        Get
            ' If there is an object in the collection 
            ' return it, otherwise return nothing
            If MyBase.ItemExists(intPositionIndex) Then
                LookupListCol = CType(MyBase.ItemByIndex(intPositionIndex), CLookupListCol)
            Else
                LookupListCol = Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns a LookupListCol based on a column name.
    ''' </summary>
    ''' <param name="strKey">Column Name</param>
    ''' <returns>Lookup List Column object</returns>
    Public ReadOnly Property LookupListCol(ByVal strKey As String) As CLookupListCol
        Get
            ' If there is an object in the collection 
            ' return it, otherwise return nothing
            If MyBase.ItemExists(strKey) Then
                LookupListCol = CType(MyBase.ItemByKey(strKey), CLookupListCol)
            Else
                LookupListCol = Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns a LookupListCol.
    ''' </summary>
    ''' <param name="intPositionIndex">Column Sequence Position</param>
    ''' <returns>Lookup List Column</returns>
    Public ReadOnly Property Item(ByVal intPositionIndex As Integer) As CLookupListCol
        Get
            ' If there is an object in the collection 
            ' return it, otherwise return nothing
            If MyBase.ItemExists(intPositionIndex) Then
                Item = CType(MyBase.ItemByIndex(intPositionIndex), CLookupListCol)
            Else
                Item = Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Class Initialise method.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Add Lookup List Column Object to this lookup column collection.
    ''' </summary>
    ''' <param name="objLookupListCol">Lookup List Column Object </param>
    ''' <returns>Boolean indicating success</returns>
    Public Function AddLookupListColByObject(ByVal objLookupListCol As CLookupListCol) As Boolean
        On Error GoTo INIT_ERR

        Dim objTemp As CLookupListCol
        AddLookupListColByObject = False
        ' A Nothing argument raises on the name check below and returns False through INIT_ERR.
        objTemp = objLookupListCol
        With objTemp
            ' Column names are the collection keys, so a second column with the same name is
            ' refused and False is returned.
            If LookupListColExists(.ColumnName) = True Then
                'already exists
                Exit Function
            End If
        End With
        ' Adds the caller's object itself, keyed by ColumnName; later changes to that object show
        ' up in this collection.
        Me.Add(objLookupListCol, objLookupListCol.ColumnName)
        objTemp = Nothing
        AddLookupListColByObject = True
INIT_ERR:
        On Error Resume Next
        Exit Function

    End Function
    ''' <summary>
    ''' Removes all the columns (wrapper method).
    ''' </summary>
    Public Overrides Sub Clear()
        Try
            MyBase.Clear()
        Catch ex As System.Exception
            'do nothing on error
        End Try
    End Sub
    ''' <summary>
    ''' Returns a LookupListCol based on an index argument passed to it.
    ''' </summary>
    ''' <param name="intIndex">Integer Index</param>
    ''' <returns>Lookup List Column object.</returns>
    Public Function Column(ByVal intIndex As Integer) As CLookupListCol
        On Error GoTo ERR_ColumnFunction_ERR
        Column = Nothing
        ' An index above Count returns Nothing. Indexes within range go through LookupListCol,
        ' which also returns Nothing for a missing item.
        If intIndex > MyBase.Count Then
            Exit Function
        Else
            Column = LookupListCol(intIndex)
        End If
        Exit Function
ERR_ColumnFunction_ERR:
        Resume Next

    End Function
    ''' <summary>
    ''' Copies the passed LookupListCols to this instance.
    ''' </summary>
    ''' <param name="objSource">Source Collection</param>
    ''' <returns>Boolean indicating success</returns>
    Public Function CopyFromLookupListCols(ByVal objSource As CLookupListCols) As Boolean
        'Purpose: deep copy collection

        On Error GoTo INIT_ERR
        CopyFromLookupListCols = False
        ' A Nothing source returns False before Clear, so the existing columns are kept.
        If objSource Is Nothing = True Then
            'invalid collection dclass
            Exit Function
        End If

        'Remove all the columns
        Me.Clear()

        Dim objTemp As CLookupListCol
        Dim enmEnumerator As IEnumerator

        ' Get an enumerator object
        enmEnumerator = objSource.GetEnumerator
        ' Each source column is copied into a new object, so the two collections share no column
        ' instances. Source order is kept.
        Do While enmEnumerator.MoveNext
            Dim objSourceCol As CLookupListCol = CType(enmEnumerator.Current, CLookupListCol)
            objTemp = New CLookupListCol
            objTemp.CopyFromLookupListCol(objSourceCol)
            ' Source keys are unique, so no copied column is refused here.
            Me.AddLookupListColByObject(objTemp)
        Loop
        ' Dispose the enumerator
        If TypeOf enmEnumerator Is System.IDisposable Then
            TryCast(enmEnumerator, IDisposable).Dispose()
        End If

        CopyFromLookupListCols = True
INIT_ERR:
        On Error Resume Next
        objTemp = Nothing
        Exit Function
    End Function
    ''' <summary>
    ''' Returns the column based on the column name passed as a string.
    ''' </summary>
    ''' <param name="strColumnName">The column name</param>
    ''' <returns> CLookupListCol</returns>
    Public Function GetColumnByName(ByVal strColumnName As String) As CLookupListCol
        On Error GoTo ERR_PropertyGetColumnByName_ERR
        ' Returns Nothing when no column has this name. Callers such as GetLookupValue check
        ' LookupListColExists first.
        GetColumnByName = Me.LookupListCol(strColumnName)
        Exit Function
ERR_PropertyGetColumnByName_ERR:
        Resume Next

    End Function
    ''' <summary>
    ''' Determines whether a Lookup List column is part of the collection.
    ''' </summary>
    ''' <param name="strLookupListColName">Column Name</param>
    ''' <returns>Boolean indicating whether column exists in the collection.</returns>
    Public Function LookupListColExists(ByVal strLookupListColName As String) As Boolean
        Dim blnExist As Boolean
        blnExist = False
        Try
            ' Any error from the lookup is reported as "does not exist".
            blnExist = MyBase.ItemExists(strLookupListColName)
            LookupListColExists = blnExist
        Catch ex As Exception
            LookupListColExists = blnExist
        End Try
    End Function
    ''' <summary>
    ''' Removes all the columns.
    ''' </summary>
    Public Sub RemoveAllColumns()
        Try
            ' Does the same as Clear.
            MyBase.Clear()
        Catch ex As System.Exception
            'do nothing on error
        End Try
    End Sub

End Class
