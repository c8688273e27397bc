Imports GalvoTra
Imports JalriRel
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' The unlock token goes to the registry encrypted, and the credential provider's answer comes
''' back the same way (Mono's registry stands in for Windows').
''' </summary>
Public Class UnlockWorkstationTests

    Private Const strKEY As String = "SOFTWARE\Valrelix\Foxtrot"

    <Fact>
    Public Sub UnlockToken_IsStoredEncrypted_AndTheResponseIsReadBack()
        Dim objUnlock As New CUnlockWorkstation
        Assert.True(objUnlock.UnlockWorkstation("CORP", "bob", "pa|ss", 0, 30000))

        Dim objEncryption As New FTEncryption.CEncryption
        Using objKey As RegistryKey = Registry.LocalMachine.OpenSubKey(strKEY, True)
            Dim strStored As String = CStr(objKey.GetValue("UnlockToken"))
            Assert.DoesNotContain("bob", strStored)
            Dim strToken As String = objEncryption.Decrypt(strStored)
            Assert.StartsWith("@<token>|@", strToken)
            Assert.EndsWith("|@30000|@CORP|@bob|@pa|ss|@</token>", strToken)

            ' The provider's answer: -2 asks for a reboot; text it cannot read is no answer.
            objKey.SetValue("UnlockResponse", objEncryption.Encrypt("<token>-2</token>"))
            Assert.Equal(genmResponseCodes.rcRequiresReboot, objUnlock.ReadResponseString())
        End Using
        ' ReadResponseString closes its own handle to the key, and under Mono that ends every
        ' other handle to the same key too, so it is opened again.
        Using objKey As RegistryKey = Registry.LocalMachine.OpenSubKey(strKEY, True)
            objKey.SetValue("UnlockResponse", "not encrypted")
            Assert.Equal(genmResponseCodes.rcBlank, objUnlock.ReadResponseString())
        End Using

        Assert.True(objUnlock.ClearUnlockValues())
    End Sub

    <Fact>
    Public Sub UnlockToken_WithNoPassword_MarksThePasswordEmpty()
        Dim objUnlock As New CUnlockWorkstation
        Assert.True(objUnlock.UnlockWorkstation("CORP", "bob", Nothing, 0, 30000))

        Using objKey As RegistryKey = Registry.LocalMachine.OpenSubKey(strKEY, False)
            Dim strToken As String = New FTEncryption.CEncryption().Decrypt(CStr(objKey.GetValue("UnlockToken")))
            Assert.EndsWith("|@30000|@CORP|@bob|!|@</token>", strToken)
        End Using

        Assert.True(objUnlock.ClearUnlockValues())
    End Sub

End Class
