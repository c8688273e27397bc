Option Explicit On

Namespace Global.FOXClientLicense

    ''' <summary>A product version: major.minor.revision, and whether it is an official release.</summary>
    Public Class CVersionInfo

        Public Property Major As Integer
        Public Property Minor As Integer
        Public Property Revision As Integer
        Public Property Official As Boolean = True

        Public Sub New()
        End Sub

        Public Sub New(ByVal intMajor As Integer, ByVal intMinor As Integer, ByVal intRevision As Integer)
            Major = intMajor
            Minor = intMinor
            Revision = intRevision
        End Sub

        ''' <summary>The version of the running program.</summary>
        Public Shared Function FromRunningProgram() As CVersionInfo
            Dim objVersion As Version = System.Reflection.Assembly.GetEntryAssembly().GetName().Version
            Return New CVersionInfo(objVersion.Major, objVersion.Minor, objVersion.Build)
        End Function

        ''' <summary>Negative, zero or positive as this version is older, equal or newer.</summary>
        Public Function CompareTo(ByVal objOther As CVersionInfo) As Integer
            If Major <> objOther.Major Then Return Major.CompareTo(objOther.Major)
            If Minor <> objOther.Minor Then Return Minor.CompareTo(objOther.Minor)
            Return Revision.CompareTo(objOther.Revision)
        End Function

        Public Overrides Function ToString() As String
            Return Major & "." & Minor & "." & Revision
        End Function

    End Class

    ''' <summary>What the licence server says of a product: its newest version and where to get it.</summary>
    Public Class ProductInfo

        Public Property Product As genmProduct
        Public Property LatestVersion As CVersionInfo
        Public Property LastAllowedOfficialVersion As CVersionInfo
        Public Property DownloadUrl As String = String.Empty

    End Class

End Namespace
