Option Explicit On

Namespace Global.JalriRel

    ''' <summary>
    ''' One hit of a search through the open botflow (CEngine_Search.StartSearch): what was found
    ''' (ItemType), where (the task's GUID and the action's line for an action, the record for a
    ''' data hit) and the text shown for it. The main window names it FOXCore.CSearchResult and
    ''' FOXSession.CSearchResult; the engine makes FOXSession.CSearchResult, which is both.
    ''' </summary>
    Public Class CSearchResult
        Implements IDisposable

#Region "Private members"
        Private mvenmItemType As genmSearchItemType
        Private mstrItemGUID As String = String.Empty
        Private mstrItemName As String = String.Empty
        Private mstrParentTaskGUID As String = String.Empty
        Private mintActionLineNo As Integer
        Private mstrDetails As String = String.Empty
        Private mstrSearchItemGUID As String = Guid.NewGuid().ToString().ToUpper()
#End Region

#Region "Properties"
        ''' <summary>The kind of item found (task, action, variable, record, connection...).</summary>
        Public Property ItemType As genmSearchItemType
            Get
                Return mvenmItemType
            End Get
            Set(value As genmSearchItemType)
                mvenmItemType = value
            End Set
        End Property

        ''' <summary>The found item's key: the action's or task's GUID, a variable's name, a connection's letter.</summary>
        Public Property ItemGUID As String
            Get
                Return mstrItemGUID
            End Get
            Set(value As String)
                mstrItemGUID = If(value, String.Empty)
            End Set
        End Property

        ''' <summary>The text shown for the hit (the task's name, the action's caption, the variable's name).</summary>
        Public Property ItemName As String
            Get
                Return mstrItemName
            End Get
            Set(value As String)
                mstrItemName = If(value, String.Empty)
            End Set
        End Property

        ''' <summary>For an action: the GUID of the task that holds it.</summary>
        Public Property ParentTaskGUID As String
            Get
                Return mstrParentTaskGUID
            End Get
            Set(value As String)
                mstrParentTaskGUID = If(value, String.Empty)
            End Set
        End Property

        ''' <summary>For an action: its line in the task (1-based); for a data hit: the record.</summary>
        Public Property ActionLineNo As Integer
            Get
                Return mintActionLineNo
            End Get
            Set(value As Integer)
                mintActionLineNo = value
            End Set
        End Property

        ''' <summary>Where in the item the text was found (a field name for a data hit).</summary>
        Public Property Details As String
            Get
                Return mstrDetails
            End Get
            Set(value As String)
                mstrDetails = If(value, String.Empty)
            End Set
        End Property

        ''' <summary>The hit's own key, unique among the results of one search.</summary>
        Public Property SearchItemGUID As String
            Get
                Return mstrSearchItemGUID
            End Get
            Set(value As String)
                mstrSearchItemGUID = If(value, String.Empty)
            End Set
        End Property
#End Region

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Holds no resources; kept for the callers that release their results.
        End Sub

    End Class

End Namespace

Namespace Global.FOXSession

    ''' <summary>A search hit under the session's name (see JalriRel.CSearchResult); the search engine makes these.</summary>
    Public Class CSearchResult
        Inherits JalriRel.CSearchResult
    End Class

End Namespace
