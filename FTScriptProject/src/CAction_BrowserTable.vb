''' <summary>
''' Holds the settings that describe one browser table target as plain fields behind read/write
''' properties, along with the table's client and offset rectangle. The settings are column captions
''' and specifiers, row and column counts, match flags, position and source indexes, and a parent
''' level. New seeds the defaults, Copy pulls each property value from another instance through its
''' public getters, and IsEqual compares the same set one property at a time. Copy and IsEqual both
''' leave out ParentLevel and the Table reference, so two instances can compare equal while those
''' differ. Table has no setter, so nothing shown here assigns it.
''' </summary>
<ComClass()>
Public Class CAction_BrowserTable

#Region " EXPOSED PROPERTIES "
  ''' <summary>
  ''' Exposed only through the read-only Table property; Copy and IsEqual neither copy nor compare
  ''' it, and New does not touch it.
  ''' </summary>
  Dim mobjTable As mshtml.IHTMLTable
  ' *** WHICH PARENT LEVEL IF ANY ARE WE LOOKING AT BROWSER RELATIVE
  ' *** TO DOCUMENT BODY
  Dim mintParentLevel As Integer
  ' *** COLUMN CAPTIONS FOR THE TABLE JOINED WITH CRET3 (eg col1crt3col2)
  Dim mstrColCaptions As String
  ' *** NUMBER OF ROWS BEING SEARCHED
  ' *** AS PART OF THIS SEARCH
  Dim mintTotalColCount As Integer
  Dim mintTotalRowCount As Integer
  ''' <summary>
  ''' True after New, so column matching is on unless a caller turns it off.
  ''' </summary>
  Dim mblnRequireColMatch As Boolean
  Dim mintPositionIndex As Integer
  ''' <summary>
  ''' Also True after New, while IgnoreColCount and AlwaysUsePosIndex start False.
  ''' </summary>
  Dim mblnUseAllCols As Boolean
  Dim mstrColSpecifier As String
  Dim mintRequiredColCount As Integer
  Dim mintSrcIndex As Integer
  Dim mblnIgnoreColCount As Boolean
  Dim mblnAlwaysUsePosIndex As Boolean
#End Region

#Region " MEMBER VARIABLES "
  ' *** SCREEN POSITION AND DIMENSIONS
  Dim mintChildTableRowPos As Integer
  ''' <summary>
  ''' New never sets the screen fields below, so they start at zero until a caller assigns them or
  ''' Copy pulls them from another instance.
  ''' </summary>
  Dim mintChildTableColPos As Integer
  Dim mintClientLeft As Integer
  Dim mintClientTop As Integer
  Dim mintClientWidth As Integer
  Dim mintClientHeight As Integer
  Dim mintOffsetLeft As Integer
  Dim mintOffsetTop As Integer
  Dim mintOffsetWidth As Integer
  Dim mintOffsetHeight As Integer

#End Region

#Region " EXPOSED PROPERTIES "

  ''' <summary>
  ''' Like every property here, the setter stores the value unchecked: this class runs no range or
  ''' consistency test against PositionIndex or the other flags.
  ''' </summary>
  Public Property AlwaysUsePosIndex() As Boolean
    Get
      AlwaysUsePosIndex = mblnAlwaysUsePosIndex
    End Get

    Set(ByVal Value As Boolean)
      mblnAlwaysUsePosIndex = Value
    End Set
  End Property

  Public Property ChildTableColPos() As Integer
    Get
      ChildTableColPos = mintChildTableColPos
    End Get

    Set(ByVal Value As Integer)
      mintChildTableColPos = Value
    End Set
  End Property

  Public Property ChildTableRowPos() As Integer
    Get
      ChildTableRowPos = mintChildTableRowPos
    End Get

    Set(ByVal Value As Integer)
      mintChildTableRowPos = Value
    End Set
  End Property

  Public Property ClientHeight() As Integer
    Get
      ClientHeight = mintClientHeight
    End Get

    Set(ByVal Value As Integer)
      mintClientHeight = Value
    End Set
  End Property

  Public Property ClientLeft() As Integer
    Get
      ClientLeft = mintClientLeft
    End Get

    Set(ByVal Value As Integer)
      mintClientLeft = Value
    End Set
  End Property

  Public Property ClientTop() As Integer
    Get
      ClientTop = mintClientTop
    End Get

    Set(ByVal Value As Integer)
      mintClientTop = Value
    End Set
  End Property

  Public Property ClientWidth() As Integer
    Get
      ClientWidth = mintClientWidth
    End Get

    Set(ByVal Value As Integer)
      mintClientWidth = Value
    End Set
  End Property


  ''' <summary>
  ''' Stored verbatim; IsEqual compares it as one whole string, so captions in a different order or
  ''' with different separators count as unequal.
  ''' </summary>
  Public Property ColCaptions() As String
    Get
      ColCaptions = mstrColCaptions
    End Get

    Set(ByVal Value As String)
      mstrColCaptions = Value
    End Set
  End Property

  Public Property ColSpecifier() As String
    Get
      ColSpecifier = mstrColSpecifier
    End Get

    Set(ByVal Value As String)
      mstrColSpecifier = Value
    End Set
  End Property

  Public Property IgnoreColCount() As Boolean
    Get
      IgnoreColCount = mblnIgnoreColCount
    End Get

    Set(ByVal Value As Boolean)
      mblnIgnoreColCount = Value
    End Set
  End Property

  Public Property OffsetHeight() As Integer
    Get
      OffsetHeight = mintOffsetHeight
    End Get

    Set(ByVal Value As Integer)
      mintOffsetHeight = Value
    End Set
  End Property

  Public Property OffsetLeft() As Integer
    Get
      OffsetLeft = mintOffsetLeft
    End Get

    Set(ByVal Value As Integer)
      mintOffsetLeft = Value
    End Set
  End Property

  Public Property OffsetTop() As Integer
    Get
      OffsetTop = mintOffsetTop
    End Get

    Set(ByVal Value As Integer)
      mintOffsetTop = Value
    End Set
  End Property

  Public Property OffsetWidth() As Integer
    Get
      OffsetWidth = mintOffsetWidth
    End Get

    Set(ByVal Value As Integer)
      mintOffsetWidth = Value
    End Set
  End Property

  ''' <summary>
  ''' Kept only on this instance: Copy does not transfer it and IsEqual ignores it, so a caller that
  ''' needs it on a copy must set it separately.
  ''' </summary>
  Public Property ParentLevel() As Integer
    Get
      ParentLevel = mintParentLevel
    End Get

    Set(ByVal Value As Integer)
      mintParentLevel = Value
    End Set
  End Property

  ''' <summary>
  ''' Copied and compared like the other index settings; for example, two instances that differ only
  ''' by PositionIndex 3 versus 0 make IsEqual return False.
  ''' </summary>
  Public Property PositionIndex() As Integer
    Get
      PositionIndex = mintPositionIndex
    End Get

    Set(ByVal Value As Integer)
      mintPositionIndex = Value
    End Set
  End Property

  Public Property RequireColMatch() As Boolean
    Get
      RequireColMatch = mblnRequireColMatch
    End Get

    Set(ByVal Value As Boolean)
      mblnRequireColMatch = Value
    End Set
  End Property

  Public Property RequiredColCount() As Integer
    Get
      RequiredColCount = mintRequiredColCount
    End Get

    Set(ByVal Value As Integer)
      mintRequiredColCount = Value
    End Set
  End Property

  Public Property SrcIndex() As Integer
    Get
      SrcIndex = mintSrcIndex
    End Get

    Set(ByVal Value As Integer)
      mintSrcIndex = Value
    End Set
  End Property


  ''' <summary>
  ''' Read-only with no setter, which is why Copy cannot carry the table reference across.
  ''' </summary>
  Public ReadOnly Property Table() As mshtml.IHTMLTable
    Get
      Table = mobjTable
    End Get
  End Property

  Public Property TotalColCount() As Integer
    Get
      TotalColCount = mintTotalColCount
    End Get

    Set(ByVal Value As Integer)
      mintTotalColCount = Value
    End Set
  End Property

  Public Property TotalRowCount() As Integer
    Get
      TotalRowCount = mintTotalRowCount
    End Get

    Set(ByVal Value As Integer)
      mintTotalRowCount = Value
    End Set
  End Property

  Public Property UseAllCols() As Boolean
    Get
      UseAllCols = mblnUseAllCols
    End Get

    Set(ByVal Value As Boolean)
      mblnUseAllCols = Value
    End Set
  End Property


  ''' <summary>
  ''' Defaults are empty caption and specifier strings, zero counts and indexes, RequireColMatch and
  ''' UseAllCols True, and IgnoreColCount and AlwaysUsePosIndex False; ParentLevel and the screen
  ''' fields keep the language default of zero.
  ''' </summary>
  Public Sub New()
    Try
      mstrColCaptions = ""
      mintTotalColCount = 0
      mintTotalRowCount = 0
      mblnRequireColMatch = True
      mblnUseAllCols = True
      mstrColSpecifier = ""
      mintRequiredColCount = 0
      mintPositionIndex = 0
      mintSrcIndex = 0
      mblnIgnoreColCount = False
      mblnAlwaysUsePosIndex = False
    Catch ex As Exception
    End Try
  End Sub
#End Region

#Region " EXPOSED METHODS "

  ''' <summary>
  ''' Returns True only when a source was given and every assignment ran; a Nothing source returns
  ''' False and leaves this instance untouched.
  ''' </summary>
  Public Function Copy(ByRef objSourceTable As CAction_BrowserTable) As Boolean
    ' If a getter or setter raises, control jumps to PROC_ERR with Copy still False, and
    ' properties assigned before the failure keep their new values.
    On Error GoTo PROC_ERR

    Copy = False
    Dim objThisTable As CAction_BrowserTable

    If Not objSourceTable Is Nothing Then
      ' Reads go through the source's public properties and writes through this instance's
      ' setters, so any logic added to those accessors also runs here.
      objThisTable = objSourceTable
      ColCaptions = objThisTable.ColCaptions
      TotalColCount = objThisTable.TotalColCount
      TotalRowCount = objThisTable.TotalRowCount

      ChildTableColPos = objThisTable.ChildTableColPos
      ChildTableRowPos = objThisTable.ChildTableRowPos
      RequireColMatch = objThisTable.RequireColMatch
      UseAllCols = objThisTable.UseAllCols
      ColSpecifier = objThisTable.ColSpecifier
      RequiredColCount = objThisTable.RequiredColCount
      IgnoreColCount = objThisTable.IgnoreColCount
      AlwaysUsePosIndex = objThisTable.AlwaysUsePosIndex
      PositionIndex = objThisTable.PositionIndex
      SrcIndex = objThisTable.SrcIndex

      ClientHeight = objThisTable.ClientHeight
      ClientLeft = objThisTable.ClientLeft
      ClientTop = objThisTable.ClientTop
      ClientWidth = objThisTable.ClientWidth

      OffsetHeight = objThisTable.OffsetHeight
      OffsetLeft = objThisTable.OffsetLeft
      OffsetTop = objThisTable.OffsetTop
      OffsetWidth = objThisTable.OffsetWidth

      ' Clears only the local variable; the caller's object passed in objSourceTable is not
      ' affected.
      objThisTable = Nothing
      Copy = True
    End If


PROC_ERR:

  End Function

  ''' <summary>
  ''' Stops at the first differing property and returns False; True needs every property from
  ''' ColCaptions to OffsetWidth to match, and two freshly constructed instances compare equal.
  ''' </summary>
  Public Function IsEqual(ByRef objSourceTable As CAction_BrowserTable) As Boolean
    On Error GoTo PROC_ERR
    IsEqual = False

    Dim objThisTable As CAction_BrowserTable

    If objSourceTable Is Nothing Then
      ' A Nothing argument counts as not equal rather than raising.
      GoTo PROC_EXIT
    End If

    objThisTable = objSourceTable
    If ColCaptions <> objThisTable.ColCaptions Then GoTo PROC_EXIT
    If TotalColCount <> objThisTable.TotalColCount Then GoTo PROC_EXIT
    If TotalRowCount <> objThisTable.TotalRowCount Then GoTo PROC_EXIT

    If ChildTableColPos <> objThisTable.ChildTableColPos Then GoTo PROC_EXIT
    If ChildTableRowPos <> objThisTable.ChildTableRowPos Then GoTo PROC_EXIT
    If RequireColMatch <> objThisTable.RequireColMatch Then GoTo PROC_EXIT
    If UseAllCols <> objThisTable.UseAllCols Then GoTo PROC_EXIT
    If ColSpecifier <> objThisTable.ColSpecifier Then GoTo PROC_EXIT
    If RequiredColCount <> objThisTable.RequiredColCount Then GoTo PROC_EXIT
    If IgnoreColCount <> objThisTable.IgnoreColCount Then GoTo PROC_EXIT
    If AlwaysUsePosIndex <> objThisTable.AlwaysUsePosIndex Then GoTo PROC_EXIT
    If PositionIndex <> objThisTable.PositionIndex Then GoTo PROC_EXIT
    If SrcIndex <> objThisTable.SrcIndex Then GoTo PROC_EXIT

    If ClientHeight <> objThisTable.ClientHeight Then GoTo PROC_EXIT
    If ClientLeft <> objThisTable.ClientLeft Then GoTo PROC_EXIT
    If ClientTop <> objThisTable.ClientTop Then GoTo PROC_EXIT
    If ClientWidth <> objThisTable.ClientWidth Then GoTo PROC_EXIT

    If OffsetHeight <> objThisTable.OffsetHeight Then GoTo PROC_EXIT
    If OffsetLeft <> objThisTable.OffsetLeft Then GoTo PROC_EXIT
    If OffsetTop <> objThisTable.OffsetTop Then GoTo PROC_EXIT
    If OffsetWidth <> objThisTable.OffsetWidth Then GoTo PROC_EXIT

    objThisTable = Nothing

    IsEqual = True

' Both labels fall through to End Function, so an early exit and an error both return the False
' set at the start.
PROC_EXIT:
    On Error Resume Next

PROC_ERR:
  End Function

#End Region

End Class
