Option Explicit On

Imports MailKit
Imports MailKit.Net.Imap

Namespace Global.FOXTechEmail

    ''' <summary>
    ''' One email account of a botflow: the letter actions name it by (A, B, ...), its display name
    ''' and address, and the folders its sent and deleted messages go to. It sends through its SMTP
    ''' server (the Email action whose sender is its address) and reads its inbox on its IMAP server.
    ''' </summary>
    Public Class CEmailAccount

        ''' <summary>The keyword a disabled message carries on the server (the botflow passes it over).</summary>
        Public Const DISABLED_KEYWORD As String = "$Disabled"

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
        Public Property SmtpServer As String = String.Empty
        Public Property SmtpPort As Integer = 25
        Public Property ImapServer As String = String.Empty
        Public Property ImapPort As Integer = 143
        ''' <summary>The user name and password both servers take.</summary>
        Public Property UserName As String = String.Empty
        Public Property Password As String = String.Empty

        Public Overrides Function ToString() As String
            Return Letter & ": " & If(DisplayName <> "", DisplayName, EmailAddress)
        End Function

        ''' <summary>A copy of the account under an AccountGUID of its own (and the same letter until the caller gives it another).</summary>
        Public Function Clone() As CEmailAccount
            Dim objCopy As CEmailAccount = DirectCast(MemberwiseClone(), CEmailAccount)
            objCopy.AccountGUID = System.Guid.NewGuid().ToString("B").ToUpper()
            Return objCopy
        End Function

        ''' <summary>Runs fnWork on the inbox, opened on the account's IMAP server (read-write when blnWrite).</summary>
        Private Function WithInbox(Of T)(ByVal blnWrite As Boolean, ByVal fnWork As Func(Of IMailFolder, T)) As T
            Using objClient As New ImapClient
                objClient.Connect(ImapServer, ImapPort, Security.SecureSocketOptions.Auto)
                objClient.Authenticate(UserName, Password)
                objClient.Inbox.Open(If(blnWrite, FolderAccess.ReadWrite, FolderAccess.ReadOnly))
                Dim objResult As T = fnWork(objClient.Inbox)
                objClient.Disconnect(True)
                Return objResult
            End Using
        End Function

        ''' <summary>The messages of the account's inbox, in the server's order.</summary>
        Public Function InboxMessages() As List(Of clsEmailMessage)
            Return WithInbox(False, Function(objInbox) objInbox.Fetch(0, -1, MessageSummaryItems.UniqueId Or MessageSummaryItems.Envelope Or MessageSummaryItems.Flags).
                                 Select(Function(objSummary) New clsEmailMessage(objSummary)).ToList())
        End Function

        ''' <summary>A message of the inbox in full (headers and text), by its unique ID.</summary>
        Public Function GetMessage(ByVal intUid As UInteger) As MimeKit.MimeMessage
            Return WithInbox(False, Function(objInbox) objInbox.GetMessage(New UniqueId(intUid)))
        End Function

        ''' <summary>
        ''' Sets (blnSet) or clears a flag on the inbox's messages with these unique IDs: \Seen,
        ''' \Deleted, or a keyword such as DISABLED_KEYWORD. blnExpunge then removes the deleted ones for good.
        ''' </summary>
        Public Sub SetMessageFlag(ByVal lstUids As IEnumerable(Of UInteger), ByVal strFlag As String, ByVal blnSet As Boolean, Optional ByVal blnExpunge As Boolean = False)
            Dim lstIds As List(Of UniqueId) = lstUids.Select(Function(intUid) New UniqueId(intUid)).ToList()
            If lstIds.Count = 0 Then Exit Sub
            WithInbox(True, Function(objInbox)
                                Dim objRequest As StoreFlagsRequest
                                Select Case strFlag
                                    Case "\Seen" : objRequest = New StoreFlagsRequest(If(blnSet, StoreAction.Add, StoreAction.Remove), MessageFlags.Seen)
                                    Case "\Deleted" : objRequest = New StoreFlagsRequest(If(blnSet, StoreAction.Add, StoreAction.Remove), MessageFlags.Deleted)
                                    Case Else : objRequest = New StoreFlagsRequest(If(blnSet, StoreAction.Add, StoreAction.Remove), {strFlag})
                                End Select
                                objRequest.Silent = True
                                objInbox.Store(lstIds, objRequest)
                                If blnExpunge Then objInbox.Expunge(lstIds)
                                Return True
                            End Function)
        End Sub

    End Class

    ''' <summary>A message of an account's inbox as the items view lists it (its unique ID, sender, subject, date and flags).</summary>
    Public Class clsEmailMessage
        Public ReadOnly UniqueId As UInteger
        Public ReadOnly From As String
        Public ReadOnly Subject As String
        Public ReadOnly DateSent As Date
        Public ReadOnly IsRead As Boolean
        Public ReadOnly IsDeleted As Boolean
        Public ReadOnly IsDisabled As Boolean

        Friend Sub New(ByVal objSummary As IMessageSummary)
            UniqueId = objSummary.UniqueId.Id
            From = If(objSummary.Envelope.From?.ToString(), String.Empty)
            Subject = If(objSummary.Envelope.Subject, String.Empty)
            DateSent = If(objSummary.Envelope.Date, Date.MinValue).LocalDateTime
            IsRead = objSummary.Flags.Value.HasFlag(MessageFlags.Seen)
            IsDeleted = objSummary.Flags.Value.HasFlag(MessageFlags.Deleted)
            IsDisabled = objSummary.Keywords.Contains(CEmailAccount.DISABLED_KEYWORD)
        End Sub

        ''' <summary>What the message is: read or unread, deleted, disabled.</summary>
        Public ReadOnly Property Status As String
            Get
                Return If(IsRead, "Read", "Unread") & If(IsDeleted, ", deleted", "") & If(IsDisabled, ", disabled", "")
            End Get
        End Property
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

        ''' <summary>The account with this letter, or (strAddress) whose address this is; Nothing when there is none.</summary>
        Public Function ItemByLetter(ByVal strLetter As String, Optional ByVal strAddress As String = "") As CEmailAccount
            For Each objAccount As CEmailAccount In Me
                If String.Equals(objAccount.Letter, strLetter, StringComparison.OrdinalIgnoreCase) OrElse
                   (strAddress.Trim <> "" AndAlso String.Equals(objAccount.EmailAddress, strAddress.Trim, StringComparison.OrdinalIgnoreCase)) Then Return objAccount
            Next
            Return Nothing
        End Function

    End Class

End Namespace
