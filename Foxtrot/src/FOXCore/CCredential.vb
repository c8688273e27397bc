Option Explicit On

Namespace Global.JalriRel

    ''' <summary>
    ''' A credential the project stores (FOXCore.CCredential, an item of Project.Credentials, keyed
    ''' by its name): a user name and a password, the password kept only encrypted with the
    ''' program's encryption (FTEncryption.CEncryption). The items view lists it by Name and
    ''' Unlocked, and the main window's credential menu offers Lock for an unlocked one and Unlock
    ''' for a locked one; a locked credential's user name and password are not shown or changed.
    ''' </summary>
    Public Class CCredential
        Private mstrName As String = String.Empty
        Private mstrUserName As String = String.Empty
        Private mstrEncryptedPassword As String = String.Empty
        Private mblnUnlocked As Boolean

        Public Property Name As String
            Get
                Return mstrName
            End Get
            Set(value As String)
                mstrName = If(value, String.Empty)
            End Set
        End Property

        Public Property UserName As String
            Get
                Return mstrUserName
            End Get
            Set(value As String)
                mstrUserName = If(value, String.Empty)
            End Set
        End Property

        ''' <summary>The password as it is kept and saved: encrypted.</summary>
        Public Property EncryptedPassword As String
            Get
                Return mstrEncryptedPassword
            End Get
            Set(value As String)
                mstrEncryptedPassword = If(value, String.Empty)
            End Set
        End Property

        ''' <summary>The password in plain text (decrypted when read, encrypted when set).</summary>
        Public Property Password As String
            Get
                Return New FTEncryption.CEncryption().Decrypt(mstrEncryptedPassword)
            End Get
            Set(value As String)
                mstrEncryptedPassword = New FTEncryption.CEncryption().Encrypt(value)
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
