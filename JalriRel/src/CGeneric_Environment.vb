' Reports facts about the local machine and session as strings for COM callers: uptime, user
' domain, machine name, user name, Internet Explorer version and name, and Windows name and
' version. Each function reads its own source (Environment, My.Computer.Info or the LocalMachine
' registry), shapes the text and returns it. Only GetIEName builds on another member,
' GetIEVersion. Errors are logged through PrintDebugMessage and execution carries on, so a failure
' shows up as an empty or Nothing result rather than an exception.
Option Strict On
Option Explicit On 
Option Infer Off

Imports JalriRel.Win32

<ComClass()> _
Public Class CGeneric_Environment

    Private mblnGetOSBuildNumber As Boolean
    Private mstrGetOSVersion As String

    ''' <summary>
    ''' Formats uptime as days:hours:minutes:seconds with no zero padding. Each part divides the
    ''' tick count into its unit as a Double, wraps it with Mod to that unit's range and floors it.
    ''' Because the counter is 32-bit, an uptime past about 49.7 days wraps back to small values.
    ''' </summary>
    Public Function GetComputerUpTime() As String
        On Error GoTo ErrHandler
        Dim strReturnValue As String
        Dim strTemp As String = String.Empty
        ' TickCount turns negative after 24.9 days of uptime; read as unsigned it counts on to 49.7 days.
        Dim lngTicks As Long = Environment.TickCount And &HFFFFFFFFL

        ' Example: 90061000 ticks gives 90061000/86400000 = 1.04, so 1 day. Then 25.02 Mod 24
        ' gives 1 hour, 1501.02 Mod 60 gives 1 minute and 90061 Mod 60 gives 1 second, so the text
        ' is "1:1:1:1".
        strTemp &= CStr(Math.Floor(lngTicks / 86400000)) & ":"
        strTemp &= CStr(Math.Floor((lngTicks / 3600000) Mod 24)) & ":"
        strTemp &= CStr(Math.Floor((lngTicks / 60000) Mod 60)) & ":"
        strTemp &= (Math.Floor((lngTicks / 1000) Mod 60).ToString)
        strReturnValue = strTemp

        Return strReturnValue

        Exit Function
ErrHandler:
        Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Function

    Public Function GetDomainName() As String
        On Error GoTo ErrHandler
        Dim strReturnValue As String

        strReturnValue = Environment.UserDomainName

        Return strReturnValue

        Exit Function
ErrHandler:
        ' Resume Next continues at the statement after the one that failed. In these one-step
        ' getters that statement is the Return, so a failure is logged and strReturnValue comes
        ' back as Nothing.
        Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Function

    Public Function GetLocalComputerName() As String
        On Error GoTo ErrHandler
        Dim strReturnValue As String

        strReturnValue = Environment.MachineName

        Return strReturnValue

        Exit Function
ErrHandler:
        Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Prefixes the major version, so "11" becomes "Internet Explorer 11". An empty version, which
    ''' GetIEVersion returns on any failure, stays empty rather than becoming a bare prefix.
    ''' </summary>
    Public Function GetIEName() As String
        On Error GoTo ErrHandler
        Dim strReturnValue As String
        Dim strIEVersion As String

        strIEVersion = GetIEVersion(True)

        If strIEVersion <> "" Then
            strIEVersion = "Internet Explorer " & strIEVersion
        End If
        strReturnValue = strIEVersion

        Return strReturnValue

        Exit Function
ErrHandler:
        Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Reads the HKLM Software\Microsoft\Internet Explorer key, preferring svcVersion and falling
    ''' back to Version. With blnMajorVersionOnly only the text before the first dot is kept, so
    ''' "11.0.9600" becomes "11". The result is trimmed. A missing key, a missing Version value, or
    ''' a version with no dot when only the major part is asked for all yield an empty string.
    ''' </summary>
    Public Function GetIEVersion(Optional ByVal blnMajorVersionOnly As Boolean = False) As String
        On Error GoTo ErrHandler2
        Dim strReturnValue As String
        Dim Regkey As Microsoft.Win32.RegistryKey
        Dim strNoSvcValue As String
        Dim strFindPt As Integer
        Dim blnUsingNoSvcValue As Boolean

        ' This sentinel is passed as GetValue's default, so getting it back is how the code
        ' detects that svcVersion is absent.
        strNoSvcValue = "No svcVersion"
        Regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Microsoft\Internet Explorer", False)
        strReturnValue = Regkey.GetValue("svcVersion", strNoSvcValue).ToString

        If strReturnValue = strNoSvcValue Then
            blnUsingNoSvcValue = True
            strReturnValue = Regkey.GetValue("Version").ToString
        End If

        If blnMajorVersionOnly = True Then
            strFindPt = InStr(strReturnValue, ".")
            strReturnValue = Left(strReturnValue, strFindPt - 1)
        End If

' Normal completion falls through into this label as well, so the key is closed and the text
' trimmed on both paths. On Error Resume Next stops a cleanup failure from re-entering
' ErrHandler2.
ErrHandler:
        On Error Resume Next
        If Regkey IsNot Nothing Then
            Regkey.Close()
            Regkey = Nothing
        End If

        strReturnValue = Trim(strReturnValue)
        Return strReturnValue

        Exit Function
' Clears the partial result and logs the error. Resume ErrHandler then clears the error and jumps
' to the shared cleanup above.
ErrHandler2:
        strReturnValue = ""
        Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
        Resume ErrHandler

    End Function

    ''' <summary>
    ''' Prefers OSFullName with "Microsoft" removed, so "Microsoft Windows 10 Pro" becomes "Windows
    ''' 10 Pro". Only when that name is empty or equals OSPlatform does it map the
    ''' Environment.OSVersion platform and major/minor numbers to a fixed name. A combination the
    ''' table does not list returns the trimmed OSFullName text unchanged.
    ''' </summary>
    Public Function GetOSName() As String
        On Error GoTo ErrHandler
        Dim strReturnValue As String
        Dim intMajorVersion As Integer
        Dim intMinorVersion As Integer
        Dim intRevision As Integer

        strReturnValue = Trim(My.Computer.Info.OSFullName)
        If strReturnValue <> "" Then
            If strReturnValue <> My.Computer.Info.OSPlatform Then
                strReturnValue = Trim(Replace(strReturnValue, "Microsoft", ""))
                Return strReturnValue
            End If
        End If


        Select Case Environment.OSVersion.Platform
            Case PlatformID.Win32S
                strReturnValue = "Windows 3.x"
            Case PlatformID.Win32Windows
                Select Case Environment.OSVersion.Version.Minor
                    Case 0
                        strReturnValue = "Windows 95"
                    Case 10
                        intRevision = Environment.OSVersion.Version.Revision
                        Select Case intRevision.ToString
                            Case "2222A"
                                strReturnValue = "Windows 98 Second Edition"
                            Case Else
                                strReturnValue = "Windows 98"
                        End Select
                    Case 90
                        strReturnValue = "Windows ME"
                End Select
            Case PlatformID.Win32NT
                intMajorVersion = Environment.OSVersion.Version.Major
                Select Case intMajorVersion
                    Case 3
                        strReturnValue = "Windows NT 3.x"
                    Case 4
                        strReturnValue = "Windows NT 4.0"
                    Case 5
                        intMinorVersion = Environment.OSVersion.Version.Minor
                        Select Case intMinorVersion
                            Case 0
                                strReturnValue = "Windows 2000"
                            Case 1
                                strReturnValue = "Windows XP"
                            Case 2
                                strReturnValue = "Windows 2003"
                        End Select
                    Case 6
                        intMinorVersion = Environment.OSVersion.Version.Minor
                        Select Case intMinorVersion
                            Case 0
                                strReturnValue = "Windows Vista"
                            Case 1
                                strReturnValue = "Windows Server 2008"
                            Case 2
                                strReturnValue = "Windows 7"
                        End Select
                End Select
        End Select

        Return strReturnValue

        Exit Function
ErrHandler:
        Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Function

    ''' <summary>
    ''' Returns the dotted version string from My.Computer.Info as it is, with no name mapping.
    ''' </summary>
    Public Function GetOSVersion() As String
        On Error GoTo ErrHandler
        Dim strReturnValue As String

        strReturnValue = My.Computer.Info.OSVersion

        Return strReturnValue

        Exit Function
ErrHandler:
        Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Function

    Public Function GetWindowsUsername() As String
        On Error GoTo ErrHandler
        Dim strReturnValue As String

        strReturnValue = Environment.UserName

        Return strReturnValue

        Exit Function
ErrHandler:
        Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Function


End Class
