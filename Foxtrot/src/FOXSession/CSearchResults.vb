Option Explicit On

Namespace Global.FOXSession

    ''' <summary>
    ''' The hits of one search, in the order the search engine found them (1-based, as the main
    ''' form walks them with Item(1) .. Item(Count)). FOXCore.CSearchResults is the same thing under
    ''' its older name.
    ''' </summary>
    Public Class CSearchResults
        Inherits FTCollection.CGeneric_Collection

        ''' <summary>The hit at a position (1 = first).</summary>
        Default Public Shadows ReadOnly Property Item(ByVal intPositionIndex As Integer) As CSearchResult
            Get
                Return DirectCast(MyBase.ItemByIndex(intPositionIndex), CSearchResult)
            End Get
        End Property

        ''' <summary>Adds a hit at the end (the hits are FOXSession.CSearchResult objects, as the engine makes them).</summary>
        Public Overloads Function Add(ByVal objSearchResult As JalriRel.CSearchResult) As Boolean
            Return MyBase.Add(objSearchResult, objSearchResult.SearchItemGUID)
        End Function

    End Class

End Namespace

Namespace Global.JalriRel

    ''' <summary>The hits of a search under the core's name (see FOXSession.CSearchResults).</summary>
    Public Class CSearchResults
        Inherits FOXSession.CSearchResults
    End Class

End Namespace
