' Pairs a parent window class name with the rule for matching it, as a COM-visible holder whose
' constructor defaults the rule to Matches and the name to an empty string.
Imports GalvoTra

''' <summary>
''' A parent window class name together with the rule used to match it.
''' </summary>
<Microsoft.VisualBasic.ComClass()> _
Public Class CEmulatorDisplayParent

#Region " Local Variables "

    ''' <summary>
    ''' Backing store for MatchType; defaults to Matches.
    ''' </summary>
    Private mvenmMatchType As GalvoTra.genmClassNameMatchType

    ''' <summary>
    ''' Backing store for ParentClassName; starts as an empty string, not Nothing.
    ''' </summary>
    Private mstrParentClassName As String

#End Region

#Region " Public API Methods and Properties "

#Region " Public Properties "

    Public Property ParentClassName() As String    ' DISPID = 1 (0x1)

        Get
            Return mstrParentClassName
        End Get
        Set(Value As String)
            ' Stored exactly as given, with no checks or trimming.
            mstrParentClassName = Value
        End Set
    End Property

    Public Property MatchType() As GalvoTra.genmClassNameMatchType   ' DISPID = 2 (0x2)

        Get
            Return mvenmMatchType
        End Get
        Set(Value As GalvoTra.genmClassNameMatchType)
            mvenmMatchType = Value
        End Set
    End Property

#End Region

#Region " Public Sub Methods "

    Sub New()

        MyBase.new()

        Try

            ' init the properties

            Me.mvenmMatchType = genmClassNameMatchType.Matches
            Me.mstrParentClassName = ""

        Catch ex As Exception

        End Try
    End Sub


#End Region

#End Region

End Class
