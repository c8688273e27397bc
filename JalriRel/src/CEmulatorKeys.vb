Option Strict On
Option Explicit On

''' <summary>
''' The emulator keys of a user's LE preferences, one per machine (1-based). Machine names are
''' looked up without regard to case.
''' </summary>
<ComClass()>
Public Class CEmulatorKeys
    Inherits FTCollection.CGeneric_Collection

    Public Sub New()
    End Sub

    ''' <summary>The key at a 1-based position, or Nothing.</summary>
    Public ReadOnly Property EmulKeyByIndex(ByVal intPositionIndex As Integer) As CEmulatorKey
        Get
            If MyBase.ItemExists(intPositionIndex) Then Return CType(MyBase.ItemByIndex(intPositionIndex), CEmulatorKey)
            Return Nothing
        End Get
    End Property

    ''' <summary>The key for this machine, or Nothing.</summary>
    Public ReadOnly Property EmulKeyByMachineName(ByVal strMachineName As String) As CEmulatorKey
        Get
            For Each objKey As CEmulatorKey In Me
                If String.Compare(objKey.MachineName, strMachineName, StringComparison.OrdinalIgnoreCase) = 0 Then Return objKey
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>Sets the key of a machine, adding the machine when it has none yet.</summary>
    Public Function AddEmulatorKey(ByVal strMachineName As String, ByVal strEmulatorKey As String) As CEmulatorKey
        Dim objKey As CEmulatorKey = EmulKeyByMachineName(strMachineName)
        If objKey Is Nothing Then
            objKey = New CEmulatorKey
            objKey.MachineName = strMachineName
            MyBase.Add(objKey)
        End If
        objKey.EmulatorKey = strEmulatorKey
        Return objKey
    End Function

    Public Sub Copy(ByVal objSource As CEmulatorKeys)
        If objSource Is Nothing Then Exit Sub

        MyBase.Clear()
        For Each objSourceKey As CEmulatorKey In objSource
            Dim objKey As New CEmulatorKey
            objKey.Copy(objSourceKey)
            MyBase.Add(objKey)
        Next
    End Sub

End Class
