''' <summary>
''' Stores a rectangle as four edge coordinates in the left, top, right, bottom order of the Win32
''' RECT structure. Width and Height are derived as right − left and bottom − top; edges 10, 20,
''' 110, 70 give width 100 and height 50. Conversion to and from System.Drawing.Rectangle goes
''' through FromLTRB and the Rectangle's edge properties, so the edge values carry across unchanged.
''' </summary>
Public Structure RECT
    Public Sub New(ByVal pLeft As Integer, ByVal pTop As Integer, ByVal pRight As Integer, ByVal pBottom As Integer)
        Me.Left = pLeft
        Me.Top = pTop
        Me.Right = pRight
        Me.Bottom = pBottom
    End Sub
    Public Left As Integer
    Public Top As Integer
    Public Right As Integer
    Public Bottom As Integer
    Public ReadOnly Property Height() As Integer
        Get
            Return Me.Bottom - Me.Top
        End Get
    End Property
    Public ReadOnly Property Width() As Integer
        Get
            Return Me.Right - Me.Left
        End Get
    End Property
    Public ReadOnly Property Location() As Point
        Get
            Return New Point(Me.Left, Me.Top)
        End Get
    End Property
    Public ReadOnly Property Size() As Size
        Get
            Return New Size(Me.Width, Me.Height)
        End Get
    End Property
    Public Function ToRectangle() As Rectangle
        Return Rectangle.FromLTRB(Me.Left, Me.Top, Me.Right, Me.Bottom)
    End Function
    Public Shared Function ToRectangle(sourceRect As RECT) As Rectangle
        Return Rectangle.FromLTRB(sourceRect.Left, sourceRect.Top, sourceRect.Right, sourceRect.Bottom)
    End Function
    Public Shared Function FromRectangle(r As Rectangle) As RECT
        Return New RECT(r.Left, r.Top, r.Right, r.Bottom)
    End Function
End Structure
