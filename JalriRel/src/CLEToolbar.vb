' Holds one toolbar's settings in five private fields exposed as plain properties, and its buttons
' as CLEToolbarBtn items of the inherited collection. AddToolbarBtn appends buttons, Copy rebuilds
' them from another toolbar, and ToolbarBtnByIndex reads them back by position.
Option Strict On
Option Explicit On

''' <summary>
''' One LE toolbar of a user's preferences: its name, state and place, and its buttons (1-based,
''' in button order). System toolbars have no buttons.
''' </summary>
<ComClass()>
Public Class CLEToolbar
    Inherits FTCollection.CGeneric_Collection

    Private mstrToolbarName As String = ""
    Private mblnSystemToolbar As Boolean
    Private mblnVisible As Boolean
    Private mintToolbarPosition As Integer
    Private mblnStartsNewToolbarRow As Boolean

    Public Sub New()
    End Sub

#Region "Properties"
    Public Property ToolbarName() As String
        Get
            Return mstrToolbarName
        End Get
        Set(ByVal Value As String)
            mstrToolbarName = Value
        End Set
    End Property

    Public Property SystemToolbar() As Boolean
        Get
            Return mblnSystemToolbar
        End Get
        Set(ByVal Value As Boolean)
            mblnSystemToolbar = Value
        End Set
    End Property

    Public Property Visible() As Boolean
        Get
            Return mblnVisible
        End Get
        Set(ByVal Value As Boolean)
            mblnVisible = Value
        End Set
    End Property

    Public Property ToolbarPosition() As Integer
        Get
            Return mintToolbarPosition
        End Get
        Set(ByVal Value As Integer)
            mintToolbarPosition = Value
        End Set
    End Property

    Public Property StartsNewToolbarRow() As Boolean
        Get
            Return mblnStartsNewToolbarRow
        End Get
        Set(ByVal Value As Boolean)
            mblnStartsNewToolbarRow = Value
        End Set
    End Property

    ''' <summary>The button at a 1-based position, or Nothing.</summary>
    Public ReadOnly Property ToolbarBtnByIndex(ByVal intPositionIndex As Integer) As CLEToolbarBtn
        Get
            ' ItemExists is checked first, so a position outside 1 to Count, including 0, returns
            ' Nothing instead of failing.
            If MyBase.ItemExists(intPositionIndex) Then Return CType(MyBase.ItemByIndex(intPositionIndex), CLEToolbarBtn)
            Return Nothing
        End Get
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' The new button always goes to the end of the collection. intButtonPosition is only stored on
    ''' the button and does not choose where it is inserted, so callers add buttons in button order.
    ''' </summary>
    Public Function AddToolbarBtn(ByVal strControlKeyName As String, ByVal intButtonPosition As Integer) As CLEToolbarBtn
        Dim objBtn As New CLEToolbarBtn
        objBtn.ControlKeyName = strControlKeyName
        objBtn.ButtonPosition = intButtonPosition
        MyBase.Add(objBtn)
        Return objBtn
    End Function

    ''' <summary>
    ''' A Nothing source leaves this toolbar as it was.
    ''' </summary>
    Public Sub Copy(ByVal objSource As CLEToolbar)
        If objSource Is Nothing Then Exit Sub

        ToolbarName = objSource.ToolbarName
        SystemToolbar = objSource.SystemToolbar
        Visible = objSource.Visible
        ToolbarPosition = objSource.ToolbarPosition
        StartsNewToolbarRow = objSource.StartsNewToolbarRow

        ' The old buttons are cleared, and each source button is copied into a new CLEToolbarBtn.
        ' The two toolbars then hold separate button objects in the same order.
        MyBase.Clear()
        For Each objSourceBtn As CLEToolbarBtn In objSource
            Dim objBtn As New CLEToolbarBtn
            objBtn.Copy(objSourceBtn)
            MyBase.Add(objBtn)
        Next
    End Sub
#End Region

End Class
