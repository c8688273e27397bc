Option Explicit On

Namespace Global.JalriRel

    ''' <summary>
    ''' A credential the project stores (FOXCore.CCredential, an item of Project.Credentials, keyed
    ''' by its name): the items view lists it by Name and Unlocked, and the main window's credential
    ''' menu offers Lock for an unlocked one and Unlock for a locked one.
    ''' </summary>
    Public Class CCredential
        Private mstrName As String = String.Empty
        Private mblnUnlocked As Boolean

        Public Property Name As String
            Get
                Return mstrName
            End Get
            Set(value As String)
                mstrName = If(value, String.Empty)
            End Set
        End Property

        Public Property Unlocked As Boolean
            Get
                Return mblnUnlocked
            End Get
            Set(value As Boolean)
                mblnUnlocked = value
            End Set
        End Property
    End Class

End Namespace
