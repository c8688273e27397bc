Option Explicit On

Namespace Global.FOXTechEmail

    ''' <summary>
    ''' One email account of a botflow: the letter actions name it by (A, B, ...), its display name
    ''' and address, and the folders its sent and deleted messages go to.
    ''' </summary>
    Public Class CEmailAccount

        ''' <summary>The account's key in its collection (a GUID made when the account is made).</summary>
        Public Property AccountGUID As String = System.Guid.NewGuid().ToString("B").ToUpper()
        ''' <summary>The letter the botflow's actions name the account by; the accounts are ordered by it.</summary>
        Public Property Letter As String = String.Empty
        Public Property DisplayName As String = String.Empty
        Public Property EmailAddress As String = String.Empty
        ''' <summary>The mail folder sent messages are kept in.</summary>
        Public Property SentFolder As String = String.Empty
        ''' <summary>The mail folder deleted messages are moved to.</summary>
        Public Property TrashFolder As String = String.Empty

        Public Overrides Function ToString() As String
            Return Letter & ": " & If(DisplayName <> "", DisplayName, EmailAddress)
        End Function

    End Class

    ''' <summary>A botflow's email accounts, 1-based, keyed by AccountGUID (search results name them by it).</summary>
    Public Class CEmailAccounts
        Inherits FTCollection.CGeneric_Collection

        ''' <summary>Adds an account under its AccountGUID. False when that key is already there.</summary>
        Public Overloads Function Add(ByVal objAccount As CEmailAccount) As Boolean
            If objAccount Is Nothing Then Return False
            Return MyBase.Add(objAccount, objAccount.AccountGUID)
        End Function

        ''' <summary>The account at a position (1 = first).</summary>
        Default Public Shadows ReadOnly Property Item(ByVal intPositionIndex As Integer) As CEmailAccount
            Get
                Return DirectCast(MyBase.ItemByIndex(intPositionIndex), CEmailAccount)
            End Get
        End Property

        ''' <summary>The account with this key (AccountGUID); Nothing when there is none.</summary>
        Public Function ItemByStrKey(ByVal strKey As String) As CEmailAccount
            If String.IsNullOrEmpty(strKey) OrElse Not ItemExists(strKey) Then Return Nothing
            Return DirectCast(MyBase.ItemByKey(strKey), CEmailAccount)
        End Function

    End Class

End Namespace
