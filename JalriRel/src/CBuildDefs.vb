Option Explicit On

Imports GalvoTra

''' <summary>
''' FOXCore.CBuildDef: what a build type of the main program turns on (pre-release notice, hard
''' expiration date, logins, automated tests). No build type skips the licence check:
''' IgnoreLicensing is False for every one.
''' </summary>
Public Class CBuildDef

    Public Sub New(ByVal venmBuildType As genmFoxtrotBuildType)
        BuildType = venmBuildType
    End Sub

    Public ReadOnly Property BuildType As genmFoxtrotBuildType
    Public ReadOnly Property IgnoreLicensing As Boolean = False
    Public Property ApplyHardExpirationDate As Boolean
    Public Property HardExpirationDate As Date = Date.MaxValue
    Public Property IgnoreLogins As Boolean
    Public Property PreRelease As Boolean
    Public Property ShowPreReleaseMsg As Boolean
    Public Property RunAutomatedTests As Boolean

    Public Overrides Function ToString() As String
        Return "BuildType=" & BuildType.ToString() & ", IgnoreLicensing=" & IgnoreLicensing & ", ApplyHardExpirationDate=" & ApplyHardExpirationDate &
               If(ApplyHardExpirationDate, " (" & HardExpirationDate.ToString("yyyy-MM-dd") & ")", String.Empty) &
               ", IgnoreLogins=" & IgnoreLogins & ", PreRelease=" & PreRelease & ", RunAutomatedTests=" & RunAutomatedTests
    End Function

End Class

''' <summary>FOXCore.CBuildDefs: the definition of each build type (an unknown type reads as the default one).</summary>
Public Class CBuildDefs

    Private ReadOnly mobjDefs As New Dictionary(Of genmFoxtrotBuildType, CBuildDef)

    Public Sub New()
        For Each venmType As genmFoxtrotBuildType In [Enum].GetValues(GetType(genmFoxtrotBuildType))
            If Not mobjDefs.ContainsKey(venmType) Then mobjDefs.Add(venmType, New CBuildDef(venmType))
        Next
    End Sub

    Default Public ReadOnly Property Item(ByVal venmBuildType As genmFoxtrotBuildType) As CBuildDef
        Get
            Dim objDef As CBuildDef = Nothing
            If mobjDefs.TryGetValue(venmBuildType, objDef) Then Return objDef
            Return mobjDefs(genmFoxtrotBuildType.menmInvalid)
        End Get
    End Property

End Class
