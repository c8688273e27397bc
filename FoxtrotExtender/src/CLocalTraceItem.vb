' Records trace entries and keeps them in an ordered collection that For Each can walk.
' CLocalTraceItem holds one entry: procedure and module names, a detail text, a sequence number,
' an indent level, an error flag and a creation time. CLocalTraceItems builds entries either from
' a ready item or from a reflected MethodBase, and uses Count + 1 as each new key. Most of its
' members swallow their own exceptions, so a failing call returns quietly instead of raising.
' CLocalTraceItemsEnumerator walks the collection by zero-based position.
Option Explicit On

''' <summary>
''' Local save trace item.
''' </summary>
<ComClass()>
Public Class CLocalTraceItem
    Private mintLineNumber As Integer = 0
    Private mstrProcedureName As String = String.Empty
    Private mstrModuleName As String = String.Empty
    Private mstrDetail As String = String.Empty
    ''' <summary>
    ''' Assigning Nothing to a DateTime gives its default value, so an item made with the
    ''' parameterless constructor keeps that default until TimeStamp is set.
    ''' </summary>
    Private mobjDateTimeStamp As DateTime = Nothing
    Private mintIndentLev As Integer = 0
    Private mblnError As Boolean = False
    Property Detail() As String
        Get
            Detail = mstrDetail
        End Get
        Set(value As String)
            mstrDetail = value
        End Set
    End Property
    Property IndentLev() As Integer
        Get
            IndentLev = mintIndentLev
        End Get
        Set(value As Integer)
            mintIndentLev = value
        End Set
    End Property
    Property IsError() As Boolean
        Get
            IsError = mblnError
        End Get
        Set(value As Boolean)
            mblnError = value
        End Set
    End Property
    Property LineNumber() As Integer
        Get
            LineNumber = mintLineNumber
        End Get
        Set(value As Integer)
            mintLineNumber = value
        End Set
    End Property
    Property ModuleName() As String
        Get
            ModuleName = mstrModuleName
        End Get
        Set(value As String)
            mstrModuleName = value
        End Set
    End Property
    Property ProcedureName() As String
        Get
            ProcedureName = mstrProcedureName
        End Get
        Set(value As String)
            mstrProcedureName = value
        End Set
    End Property
    Property TimeStamp() As Date
        Get
            TimeStamp = mobjDateTimeStamp
        End Get
        Set(value As Date)
            mobjDateTimeStamp = value
        End Set
    End Property
    ''' <summary>
    ''' Leaves every field at its initial value; the caller fills the properties or uses Copy.
    ''' </summary>
    Public Sub New()
    End Sub
    Public Sub New(strProcedureName As String, strModuleName As String,
                   strDetail As String, intLineNumber As Integer, Optional intIndentLev As Integer = 0,
                   Optional blnError As Boolean = False)
        Try
            mstrProcedureName = strProcedureName
            mstrModuleName = strModuleName
            mstrDetail = strDetail
            mintLineNumber = intLineNumber
            ' The time stamp is the local clock at construction, not a value passed in.
            mobjDateTimeStamp = Now()
            mintIndentLev = intIndentLev
            mblnError = blnError
        Catch ex As Exception
            ' Trap the error to avoid infinite loop.
        End Try
    End Sub
    ''' <summary>
    ''' Copies every property from objSource onto this item. The handler resumes at the next
    ''' statement, so a failing read is skipped and the rest still copy. With a Nothing source every
    ''' line fails and this item stays unchanged.
    ''' </summary>
    Public Sub Copy(objSource As CLocalTraceItem)
        On Error GoTo localhandler
        Detail = objSource.Detail
        IndentLev = objSource.IndentLev
        IsError = objSource.IsError
        LineNumber = objSource.LineNumber
        ModuleName = objSource.ModuleName
        ProcedureName = objSource.ProcedureName
        TimeStamp = objSource.TimeStamp
        Exit Sub
localhandler:
        ' Trap the error and ignore it.
        Resume Next
    End Sub
End Class

''' <summary>
''' Keys are the text form of the count at the moment of adding, so the first item gets "1". The
''' String overloads look up by that key, while the Integer overloads use the zero-based position.
''' The item keyed "1" sits at position 0 until something is removed.
''' </summary>
Public Class CLocalTraceItems
    Inherits System.Collections.Specialized.NameObjectCollectionBase
    Sub New()
        MyBase.New()
    End Sub

    Overloads Sub Add(objTraceItem As CLocalTraceItem)
        Try
            ' The key is Count + 1 turned into text; the item's own LineNumber is left as
            ' supplied.
            MyBase.BaseAdd(Me.Count + 1, objTraceItem)
        Catch ex As Exception
        End Try
    End Sub
    Overloads Sub Add(objMethodBase As System.Reflection.MethodBase, strDetail As String,
                      Optional intIndentLev As Integer = 0, Optional blnError As Boolean = False)
        Dim strWorkProcedureName As String = String.Empty
        Dim strWorkModuleName As String = String.Empty
        Dim objTraceItem As CLocalTraceItem = Nothing
        Try
            ' A missing MethodBase still produces an entry, with empty procedure and module names.
            If objMethodBase Is Nothing = True Then
                strWorkProcedureName = ""
                strWorkModuleName = ""
            Else
                strWorkProcedureName = objMethodBase.Name
                ' ReflectedType is the class the method was obtained through, which for an
                ' inherited member can differ from the declaring class.
                strWorkModuleName = objMethodBase.ReflectedType.Name
            End If
            objTraceItem = New CLocalTraceItem(strWorkProcedureName, strWorkModuleName,
                                               strDetail, Me.Count + 1, intIndentLev, blnError)
            MyBase.BaseAdd(Me.Count + 1, objTraceItem)
        Catch ex As Exception
        Finally
            objTraceItem = Nothing
        End Try
    End Sub
    Overloads Sub Clear()
        Try
            MyBase.BaseClear()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Looks up by zero-based position. An out-of-range position throws inside BaseGet, which is
    ''' caught and leaves the default False; an entry whose value is Nothing also reports False.
    ''' </summary>
    Overloads Function ItemExists(intPositionIndex As Integer) As Boolean
        Try
            If Not MyBase.BaseGet(intPositionIndex) Is Nothing Then
                ' Item exists
                ItemExists = True
            Else
                ItemExists = False
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' A missing key makes BaseGet return Nothing, so the result is False.
    ''' </summary>
    Overloads Function ItemExists(strKey_PositionIndex As String) As Boolean
        Try
            If Not MyBase.BaseGet(strKey_PositionIndex) Is Nothing Then
                ' Item exists
                ItemExists = True
            Else
                ItemExists = False
            End If
        Catch ex As Exception
        End Try
    End Function


    Overloads Sub Remove(strKey_PositionIndex As String)
        Try
            If Me.ItemExists(strKey_PositionIndex) = True Then
                MyBase.BaseRemove(strKey_PositionIndex)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Removing by position shifts later entries down, but their keys and LineNumbers keep their
    ''' old numbers.
    ''' </summary>
    Overloads Sub Remove(intPositionIndex As Integer)
        Try
            If Me.ItemExists(intPositionIndex) = True Then
                MyBase.BaseRemoveAt(intPositionIndex)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Getting with an unknown key returns Nothing; setting with an unknown key adds a new entry
    ''' under that key.
    ''' </summary>
    Default Public Property Item(strKey_PositionIndex As String) As CLocalTraceItem
        Get
            Item = MyBase.BaseGet(strKey_PositionIndex)
        End Get
        Set(value As CLocalTraceItem)
            MyBase.BaseSet(strKey_PositionIndex, value)
        End Set
    End Property
    ''' <summary>
    ''' Positional access has no guard, so an index outside 0 to Count − 1 throws.
    ''' </summary>
    Default Public Property Item(intPositionIndex As Integer) As CLocalTraceItem
        Get
            Item = MyBase.BaseGet(intPositionIndex)
        End Get
        Set(value As CLocalTraceItem)
            MyBase.BaseSet(intPositionIndex, value)
        End Set
    End Property
    Overrides Function GetEnumerator() As System.Collections.IEnumerator
        GetEnumerator = New CLocalTraceItemsEnumerator(Me)
    End Function
End Class

Public Class CLocalTraceItemsEnumerator
    Implements System.Collections.IEnumerator
    ''' <summary>
    ''' Starts before the first item; MoveNext must return True before Current is read.
    ''' </summary>
    Private mint_EnumeratorIndex As Integer = -1
    Private mobj_TraceItems As CLocalTraceItems
    Sub New(objTraceItems As CLocalTraceItems)
        Try
            mobj_TraceItems = objTraceItems
            Me.Reset()
        Catch ex As Exception
        End Try
    End Sub
    Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
        Try
            If mobj_TraceItems.Count = 0 Then
                MoveNext = False
            Else
                ' Count is read on every call, so the walk ends at the last position of the
                ' collection as it is now. An exception leaves the default False and ends the
                ' loop.
                If mint_EnumeratorIndex < mobj_TraceItems.Count - 1 Then
                    mint_EnumeratorIndex += 1
                    MoveNext = True
                Else
                    MoveNext = False
                End If
            End If
        Catch ex As Exception
        End Try
    End Function
    ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
        Get
            ' Uses the Integer indexer, so Current is the item at this zero-based position, not
            ' the one keyed by that number.
            Current = mobj_TraceItems(mint_EnumeratorIndex)
        End Get
    End Property
    Sub Reset() Implements System.Collections.IEnumerator.Reset
        mint_EnumeratorIndex = -1
    End Sub
End Class
