' Stores a button's control key name and position, with Copy taking both values from another
' button.
Option Strict On
Option Explicit On

''' <summary>One button of an LE toolbar: the control key it sends and its place on the toolbar.</summary>
<ComClass()>
Public Class CLEToolbarBtn

    Private mstrControlKeyName As String = ""
    Private mintButtonPosition As Integer

    Public Sub New()
    End Sub

    Public Property ControlKeyName() As String
        Get
            Return mstrControlKeyName
        End Get
        Set(ByVal Value As String)
            mstrControlKeyName = Value
        End Set
    End Property

    Public Property ButtonPosition() As Integer
        Get
            Return mintButtonPosition
        End Get
        Set(ByVal Value As Integer)
            mintButtonPosition = Value
        End Set
    End Property

    ''' <summary>
    ''' Copies field by field into this object; a Nothing source changes nothing. CLEToolbar.Copy
    ''' uses it to give each copied button its own object.
    ''' </summary>
    Public Sub Copy(ByVal objSource As CLEToolbarBtn)
        If objSource Is Nothing Then Exit Sub
        ControlKeyName = objSource.ControlKeyName
        ButtonPosition = objSource.ButtonPosition
    End Sub

End Class
