' Stand-in for the workstation's sound device: the speakers (sounds, mute) and the text-to-speech
' voice, a device. A plain stand-in: it plays and speaks nothing; it keeps the mute state and records
' each request, in order, in Requests ("Speak: <text>", "Play: <sound>", "Mute", "Unmute").

''' <summary>The sound device of this workstation (one for the process).</summary>
Public NotInheritable Class CSoundDevice

    Private Sub New()
    End Sub

    ''' <summary>What the device was asked, oldest first.</summary>
    Public Shared ReadOnly Property Requests As New List(Of String)

    ''' <summary>True while the speakers are muted.</summary>
    Public Shared ReadOnly Property Muted As Boolean
        Get
            Return mblnMuted
        End Get
    End Property
    Private Shared mblnMuted As Boolean

    Public Shared Sub Speak(ByVal strText As String)
        Requests.Add("Speak: " & strText)
    End Sub

    Public Shared Sub PlaySound(ByVal strSoundName As String)
        Requests.Add("Play: " & strSoundName)
    End Sub

    Public Shared Sub SetMute(ByVal blnMute As Boolean)
        mblnMuted = blnMute
        Requests.Add(If(blnMute, "Mute", "Unmute"))
    End Sub

End Class
