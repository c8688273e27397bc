' Keeps restore points as a bounded last-in, first-out stack built on a generic collection. Push
' appends a point and drops the oldest one once more than 25 are held, and Pop returns and removes
' the newest. Lookups by position or key return Nothing for missing items instead of raising. Copy
' fills this collection with new CRestorePoint objects built from a source collection, optionally
' clearing it first.
Option Strict Off
Option Explicit On

Imports EvlaRo.CDiag
Imports GalvoTra

<ComClass()>
Public Class CRestorePoints
    Inherits FTCollection.CGeneric_Collection

#Region "Intenal Variables"
    Private mobjDiagnostics As EvlaRo.CDiag
#End Region

#Region "Properties"
    Public Overrides ReadOnly Property Count() As Integer
        Get
            Count = MyBase.Count
        End Get
    End Property

    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(ByVal value As EvlaRo.CDiag)
            mobjDiagnostics = value
        End Set
    End Property

    ''' <summary>
    ''' Default indexer by position, where positions run from 1 to Count as Push and Pop assume. A
    ''' missing position returns Nothing instead of raising.
    ''' </summary>
    Default Public ReadOnly Property RestorePoint(ByVal intPositionIndex As Integer) As CRestorePoint
        Get
            If Me.ItemExists(intPositionIndex) = True Then
                RestorePoint = MyBase.ItemByIndex(intPositionIndex)
            Else
                RestorePoint = Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Overload of the default indexer keyed by string. It returns Nothing when the key is absent.
    ''' </summary>
    Default Public ReadOnly Property RestorePoint(ByVal strKey As String) As CRestorePoint
        Get
            If Me.ItemExists(strKey) = True Then
                RestorePoint = MyBase.ItemByKey(strKey)
            Else
                RestorePoint = Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property Item(ByVal intPositionIndex As Integer) As CRestorePoint
        Get
            If Me.ItemExists(intPositionIndex) = True Then
                Item = MyBase.ItemByIndex(intPositionIndex)
            Else
                Item = Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property ItemByStrKey(ByVal strKey As String) As CRestorePoint
        Get
            If Me.ItemExists(strKey) = True Then
                ItemByStrKey = MyBase.ItemByKey(strKey)
            Else
                ItemByStrKey = Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property ItemExistsByKey(ByVal strKey As String) As Boolean
        Get
            ItemExistsByKey = MyBase.ItemExists(strKey)
        End Get
    End Property

    Public ReadOnly Property ItemExistsByPosIndex(ByVal intPositionIndex As Integer) As Boolean
        Get
            ItemExistsByPosIndex = MyBase.ItemExists(intPositionIndex)
        End Get
    End Property
#End Region

#Region "Methods"
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Caps the stack at 25 entries. Pushing a 26th point appends it and then removes position 1,
    ''' the oldest, leaving 25.
    ''' </summary>
    Public Sub Push(ByVal objAction As CRestorePoint)
        Add(objAction)
        If Count > 25 Then
            RemoveAt(1)
        End If
    End Sub

    ''' <summary>
    ''' Reads the item at position Count, the most recent push, and then removes it. Callers must
    ''' make sure Count is at least 1, because an empty collection would be read at position 0.
    ''' </summary>
    Public Function Pop() As CRestorePoint
        Dim objRestorePointLast As CRestorePoint = MyBase.ItemByIndex(Count)
        RemoveAt(Count)
        Pop = objRestorePointLast
    End Function

    ''' <summary>
    ''' Exceptions from the base clear are swallowed, so Clear never throws.
    ''' </summary>
    Public Overrides Sub Clear()
        Try

            MyBase.Clear()

        Catch ex As Exception
            Dim x As Exception = ex
            'NOP
        End Try
    End Sub

    ''' <summary>
    ''' Appends one new CRestorePoint for each source point, built by its constructor and then
    ''' CRestorePoint.Copy, so the destination holds separate objects rather than the source's. With
    ''' blnClearDestinationBefCopy False they go after the existing entries, and Push's limit of 25
    ''' is not applied.
    ''' </summary>
    Public Sub Copy(ByRef objSourceObjects As CRestorePoints, ByVal blnClearDestinationBefCopy As Boolean)
        Dim objCopy As CRestorePoint
        Dim lngErrNum As Integer
        Dim strErrDesc As String

        On Error GoTo ErrorHandler

        If objSourceObjects Is Nothing Then
            If mobjDiagnostics Is Nothing = False Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Incoming objSourceObjects (CRestorePoints) is NOTHING -> Exit Funct", 0, 0, False, genmTraceLineColor.geTraceLineColor_Black, True, False)
                End If
            End If
        Else
            If blnClearDestinationBefCopy = True Then
                Me.Clear()
            End If
            For Each objAction As CRestorePoint In objSourceObjects
                objCopy = New CRestorePoint
                objCopy.Copy(objAction)
                Me.Add(objCopy)
            Next objAction
        End If

        On Error Resume Next
        objCopy = Nothing
        Exit Sub

' Errors are traced when tracing is on and then resumed at the next statement, so a failure on one
' item lets the loop go on with the rest.
ErrorHandler:
        lngErrNum = Err.Number
        strErrDesc = Err.Description
        If Me.Diagnostics Is Nothing = False Then
            If Me.Diagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNum, strErrDesc, 0, genmTraceLineColor.geTraceLineColor_Red)
            End If
        End If
        Resume Next
    End Sub
#End Region

End Class
