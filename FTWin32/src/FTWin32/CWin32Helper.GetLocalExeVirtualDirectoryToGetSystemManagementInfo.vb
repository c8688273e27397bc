Imports FenreBex
Imports GalvoTra
Imports System.Drawing
Namespace FTWin32
Partial Public Class CWin32Helper
#Region "Methods"

    ''**************************************************************************************************
    '' Internal declarations and constants
    ''**************************************************************************************************

#Region "Constants"

#End Region 'Constants

#Region "*** API Wrappers Region ***"

#Region "GetLocalExeVirtualDirectory"
    ''' <summary>
    ''' Returns "" on every failure path, including errors, which are traced but not raised.
    ''' </summary>
    Public Function GetLocalExeVirtualDirectory() As String

        '************************************************************************************************
        'Purpose:   Returns the Virtual Directory for the executed file under IIS.  This must be used
        '           only from the ActiveX dll because of the localhost ASP.NET mapping.
        'Inputs:    None
        'Outputs:   The Virtual Directory
        '************************************************************************************************
        Dim strExePath As String
        Dim strCurDrive As String
        Dim strHimselfPath As String

        Dim lngPos As Integer

        '- Clear the local variables
        strExePath = String.Empty
        strCurDrive = String.Empty
        strHimselfPath = String.Empty
        lngPos = 0

        On Error GoTo GetLocalExeVirtualDirectoryErr
        GetLocalExeVirtualDirectory = ""

        '- Get the local exe path
        strExePath = Me.GetLocalExePath

        ' A virtual directory is resolved only when the exe is in a Windows restricted folder. For
        ' any other location the result stays "".
        If Me.IsInWindowsRestrictedFolder(strExePath) Then

            '- If the code is executing in web context, Application will return the mapping
            '- to the virtual directory <> $appdata$\<App.EXEName>.
            strCurDrive = GetVirtualDirectory()

            ' Chop off the existing drive specifier - ie: "c:\"
            lngPos = InStr(strExePath, ":\")
            strExePath = Right$(strExePath, Len(strExePath) - (lngPos + 1))
            strHimselfPath = strCurDrive & strExePath

            ' The combined path is returned only if it validates. Otherwise the caller gets "".
            If IsValidPath(strHimselfPath, "", "", False) Then
                GetLocalExeVirtualDirectory = strHimselfPath
            End If

        End If

GetLocalExeVirtualDirectoryExit:
        On Error Resume Next
        Exit Function

GetLocalExeVirtualDirectoryErr:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
        End If
        GoTo GetLocalExeVirtualDirectoryExit

    End Function

#End Region

#Region "GetLocalIPAddress"
    Public Function GetLocalIPAddress(Optional ByVal venmIPAddressType As genmIPAddressTypes = genmIPAddressTypes.IPV4) As String

        '************************************************************************************************
        'Purpose:   Return the IPV4/IPV6 address for the custom collected data to be send to the
        '           DataBase for reporting.  When setting venmIPAddressType to genmIPAddressTypes.IPV4
        '           an IPV4 will be returned while setting to genmIPAddressTypes.IPV6 returns the IPV6
        '           of the running machine
        'Inputs:    The IP address wanted as IPV4 or IPV6
        'Outputs:   The corresponding IP address
        '************************************************************************************************
        Dim objIPHostEntry As System.Net.IPHostEntry
        Dim strTempValue As String = String.Empty
        Dim intIndex As Integer
        Dim lngErrorNo As Integer
        Dim strErrorDesc As String

        On Error GoTo GetLocalIPAddressErr

        '- get the specified IP Address - default to IPV4
        objIPHostEntry = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName)
        ' The first address of the requested family wins, in the order DNS returns them. A host
        ' with several adapters may yield a different address than expected.
        For intIndex = 0 To objIPHostEntry.AddressList.GetUpperBound(0)
            Select Case venmIPAddressType
                Case genmIPAddressTypes.IPV4
                    If objIPHostEntry.AddressList(intIndex).AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then
                        strTempValue = objIPHostEntry.AddressList.GetValue(intIndex).ToString
                        Exit For
                    End If
                Case genmIPAddressTypes.IPV6
                    If objIPHostEntry.AddressList(intIndex).AddressFamily = System.Net.Sockets.AddressFamily.InterNetworkV6 Then
                        strTempValue = objIPHostEntry.AddressList.GetValue(intIndex).ToString
                        Exit For
                    End If
                ' Any enum value other than IPV6 is treated like IPV4.
                Case Else
                    If objIPHostEntry.AddressList(intIndex).AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then
                        strTempValue = objIPHostEntry.AddressList.GetValue(intIndex).ToString
                        Exit For
                    End If
            End Select
        Next

GetLocalIPAddressExit:
        On Error Resume Next
        ' If no address of the requested family exists, the result is "".
        GetLocalIPAddress = strTempValue
        Exit Function

' Errors here are captured but not traced, and execution resumes with the following statement.
GetLocalIPAddressErr:
        lngErrorNo = Err.Number
        strErrorDesc = Err.Description

        Resume Next

    End Function

#End Region

#Region "GetKnownFolder"
    ''' <summary>
    ''' strKnownFolder is cleared first, so on failure the caller never sees a stale path.
    ''' </summary>
    Public Function GetKnownFolder(ByVal venmKnownFolder As genmKnownFolder _
                                   , ByRef strKnownFolder As String) As Boolean

        '************************************************************************************************
        '** METHOD  : Public GetKnownFolder(venmKnownFolder  As GalvoTra.genmKnownFolder, _
        '                                   ByRef strKnownFolder As String) As Boolean
        ''************************************************************************************************
        ''** PURPOSE : Provides access to the full path locations of several well-known folders, such as
        ''**           the My Documents, Desktop, and Favorites folders, installed by the operating
        ''**           system or by individual software applications. The GetFolderPath method provides
        ''**           a way of returning only those locations given in the Environment.SpecialFolder
        ''**           enumeration.
        ''************************************************************************************************
        ''** INPUTS  : venmKnownFolder As GalvoTra.genmKnownFolder
        ''**              - The known folder to be retrieved
        ''**
        ''** OUTPUTS : strKnownFolder As String
        ''**              - The requested known folder
        ''**
        ''**           GetKnownFolder As Boolean
        ''**              - True if successful, False otherwise
        ''************************************************************************************************

        On Error GoTo GetKnownFolderErr
        strKnownFolder = ""
        GetKnownFolder = False

        ' Only Vista through 8.1 query the known folder. On any other result of GetOperatingSystem
        ' the function still returns True with strKnownFolder set to "".
        Select Case Me.GetOperatingSystem
            Case genmOperatingSystem.Win8_1 _
                    , genmOperatingSystem.WinVista _
                    , genmOperatingSystem.Win7 _
                    , genmOperatingSystem.Win8
                strKnownFolder = mobjFenreBex.GetKnownFolder(venmKnownFolder)
        End Select

        '- Successful - set the return value to 'True'
        GetKnownFolder = True

GetKnownFolderExit:
        On Error Resume Next
        Exit Function

GetKnownFolderErr:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
        End If
        ' An error jumps straight to the exit, so the return value stays False in that case.
        GoTo GetKnownFolderExit

    End Function
#End Region

#Region "GetObjectValue"
    ''' <summary>
    ''' Returns the value unboxed to its own type, so late-bound COM callers receive a typed value
    ''' instead of an Object.
    ''' </summary>
    Public Function GetObjectValue(ByVal objValue As Object) As Object

        '**********************************************************************************************
        'Purpose:  This function is used manly for Microsoft Access - The Be.Net component uses
        '          an Object as an input/output parameter in method arguments.
        '          This gives flexibility for input/output values and provides a robust and general
        '          method to retrieve values.
        '          This function provides a way to get the output value as needed so late-binding
        '          can be used for dotNet methods.
        'Inputs:   Value to be checked and returned to VB6 with the right type
        'Outputs:  The input value as its real type, if Object method does not worket , a String is returned
        '*************************************************************************************************
        Dim lngErrorNo As Integer
        Dim strErrorDesc As String

        On Error GoTo GetObjectValueGenErr


        ' The type is matched on its full name as text. Types not listed fall to Case Else and
        ' come back as their ToString text.
        Select Case objValue.GetType.FullName
            Case "System.Boolean"
                GetObjectValue = CType(objValue, Boolean)
            Case "System.String"
                GetObjectValue = objValue.ToString
            Case "System.Int16"
                GetObjectValue = CType(objValue, Short)
            Case "System.Int32"
                GetObjectValue = CType(objValue, Integer)
            Case "System.Int64"
                GetObjectValue = CType(objValue, Long)
            Case "System.Double"
                GetObjectValue = CType(objValue, Double)
            Case "System.DateTime"
                GetObjectValue = CType(objValue, Date)
            Case "System.Single"
                GetObjectValue = CType(objValue, Single)
            Case "System.Byte"
                GetObjectValue = CType(objValue, Byte)
            Case Else
                GetObjectValue = objValue.ToString
        End Select
        Exit Function

GetObjectValueGenErr:
        lngErrorNo = Err.Number
        strErrorDesc = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrorNo, strErrorDesc, 0, genmTraceLineColor.Red)
        End If

        ' Errors are traced and execution resumes with the following statement. The return value
        ' may then be Nothing.
        Resume Next

    End Function

#End Region

#Region "GetODBCTableNames"
    Public Function GetODBCTableNames(ByVal strDSN As String) As String

        '************************************************************************************************
        'Purpose:   Returns a comma-delimited string containing the valid ODBC table names
        '           for a given DSN.
        'Inputs:    The DSN of the ODBC driver.
        'Outputs:   The list of ODBC table names.
        '************************************************************************************************
        'dims
        Dim strTempValue As String = String.Empty
        Dim aryTableNames() As String = New String() {}
        Dim strField As String = String.Empty
        Dim strTempField As String = String.Empty

        On Error GoTo GetODBCTableNamesErr
        GetODBCTableNames = ""

        ' If the API call reports failure, nothing is appended and the function returns "".
        If mobjFenreBex.GetODBCTableNames(strDSN, aryTableNames, strTempValue) Then

            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Call to mobjFenreBex.GetODBCTableNames('" & strDSN & "') -> SUCCEEDED!", 0, 0, False, genmTraceLineColor.Black, True, False)
            End If

            ' An empty array has an upper bound of -1, so the loop does not run and "" is
            ' returned.
            For intCounter As Integer = 0 To aryTableNames.GetUpperBound(0)
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Call to aryTableNames[" & intCounter & "] = '" & aryTableNames(intCounter) & "'", 0, 0, False, genmTraceLineColor.Black, True, False)
                End If
                ' The comma goes before every name except the first, so the list has no leading or
                ' trailing comma.
                If intCounter > 0 Then
                    strField &= ","
                End If
                ' "." and "$" are stripped from each name. For example "Sheet1$" becomes "Sheet1".
                strTempField = RemoveChar(aryTableNames(intCounter), ".")
                strTempField = RemoveChar(strTempField, "$")
                strField &= strTempField
            Next
        Else
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Call to mobjFenreBex.GetODBCTableNames('" & strDSN & "') -> FAILED!", 0, 0, False, genmTraceLineColor.Black, True, False)
            End If
        End If

        GetODBCTableNames = strField

GetODBCTableNamesExit:
        On Error Resume Next
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Returned String => '" & strField & "'", 0, 0, False, genmTraceLineColor.Black, True, False)
            End If
        End If
        Exit Function

GetODBCTableNamesErr:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
        End If

        '- Cleanup and Exit
        Resume Next

    End Function

#End Region

#Region "GetOperatingSystem"
    ''' <summary>
    ''' Errors are traced and execution resumes, so the caller receives whatever value had been set
    ''' when the error occurred.
    ''' </summary>
    Public Function GetOperatingSystem() As GalvoTra.genmOperatingSystem

        '************************************************************************************************
        'Purpose:   Gets the Operating System
        'Inputs:    None
        'Outputs:   The operating system number
        '************************************************************************************************
        Dim lngErrorNo As Integer
        Dim strErrorDesc As String

        On Error GoTo GetOperatingSystemGenErr
        GetOperatingSystem = genmOperatingSystem.UNDEFINED

        ' The result starts as UNDEFINED and keeps that value for any platform or version
        ' combination that no branch below matches, such as an NT 5.x minor above 2.
        Select Case System.Environment.OSVersion.Platform
            Case PlatformID.Win32S
                '3.1
                GetOperatingSystem = genmOperatingSystem.Win32S
            Case PlatformID.Win32Windows
                Select Case System.Environment.OSVersion.Version.Minor
                    Case 0
                        '95
                        GetOperatingSystem = genmOperatingSystem.Win95
                    Case 10
                        If System.Environment.OSVersion.Version.Revision.ToString = "2222A" Then
                            '98SE
                            GetOperatingSystem = genmOperatingSystem.Win98SE
                        Else
                            '98
                            GetOperatingSystem = genmOperatingSystem.Win98
                        End If
                    Case 90
                        'ME
                        GetOperatingSystem = genmOperatingSystem.WinME
                    Case Else
                        GetOperatingSystem = genmOperatingSystem.Win9x

                End Select
            Case PlatformID.Win32NT
                Select Case System.Environment.OSVersion.Version.Major
                    Case 3
                        'Windows NT 3.1
                        GetOperatingSystem = genmOperatingSystem.WinNT
                    Case 4
                        'Windows NT 4
                        GetOperatingSystem = genmOperatingSystem.WinNT4
                    Case 5
                        Select Case System.Environment.OSVersion.Version.Minor
                            Case 0
                                'Windows 2000
                                GetOperatingSystem = genmOperatingSystem.Win2k
                            Case 1
                                'Windows XP
                                GetOperatingSystem = genmOperatingSystem.WinXP
                            Case 2
                                'Windows Server 2003
                                GetOperatingSystem = genmOperatingSystem.Win2k3
                        End Select
                    Case 6
                        ' Any 6.x minor version above 2 is reported as Win8_1.
                        Select Case System.Environment.OSVersion.Version.Minor
                            Case 0
                                'Windows Vista
                                GetOperatingSystem = genmOperatingSystem.WinVista
                            Case 1
                                'Windows 7
                                GetOperatingSystem = genmOperatingSystem.Win7
                            Case 2
                                'Windows 8
                                GetOperatingSystem = genmOperatingSystem.Win8
                            Case Else
                                'Windows 8.1
                                GetOperatingSystem = genmOperatingSystem.Win8_1
                        End Select

                    Case Else
                        GetOperatingSystem = genmOperatingSystem.UnknownWin32NT

                End Select
            Case PlatformID.WinCE
                GetOperatingSystem = genmOperatingSystem.WinCE
            Case PlatformID.MacOSX
                'Macintosh
                GetOperatingSystem = genmOperatingSystem.Mac
            Case PlatformID.Unix
                'UNIX
                GetOperatingSystem = genmOperatingSystem.UNIX
        End Select

GetOperatingSystemExit:
        On Error Resume Next
        Exit Function

GetOperatingSystemGenErr:
        lngErrorNo = Err.Number
        strErrorDesc = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrorNo, strErrorDesc, 0, genmTraceLineColor.Red)
        End If
        Resume Next

    End Function

#End Region

#Region "GetOperatingSystemBitness"
    Public Function GetOperatingSystemBitness() As GalvoTra.genmOperatingSystemBitness

        '************************************************************************************************
        'Purpose:   Get the bitness of the operating system  either 32 or 64 bits. The user can also be
        '           in Wow6432 node (32 bits running on 64bits Windows Operating system)
        'Inputs:    None
        'Outputs:   Returns the Operating system bitness
        '************************************************************************************************
        Dim lngErrorNo As Integer
        Dim strErrorDesc As String


        On Error GoTo GetOperatingSystemBitnessGenErr
        ' The value comes straight from the API wrapper. On error the enum's zero value is
        ' returned.
        GetOperatingSystemBitness = mobjFenreBex.OperatingSystemBitness

GetOperatingSystemBitnessExit:
        On Error Resume Next
        Exit Function

GetOperatingSystemBitnessGenErr:
        lngErrorNo = Err.Number
        strErrorDesc = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrorNo, strErrorDesc, 0, genmTraceLineColor.Red)
        End If
        Resume Next

    End Function

#End Region

#Region "GetPathElements"
    ''' <summary>
    ''' Splits a path into directory, file name, extension and an optional ODBC table name that
    ''' follows a "!". All outputs are ByRef, and optional outputs the caller omits are discarded.
    ''' </summary>
    Public Sub GetPathElements(ByVal strFullPath As String _
                               , ByRef strDirectory As String _
                               , Optional ByRef strFileName As String = "" _
                               , Optional ByRef strFileExt As String = "" _
                               , Optional ByRef strTableName As String = "" _
                               , Optional ByRef blnPathEndsWithFile As Boolean = False)

        '************************************************************************************************
        'Purpose:   Returns the Directory of a given path.
        'Inputs:    The path
        'Outputs:   strDirectory  - var to hold the directory to be returned
        '           strFileName   - optional var to hold the file name to be returned
        '           strFileExt    - optional var to hold the file extension to be returned
        '           strTableName  - optional var to hold the table name to be returned
        '                               only if the passed path is an ODBC path
        '           blnPathEndsWithFile [In] Boolean  - tells the function how to treat a path
        '                                   that has no '\' at the end.  If set to True, the function
        '                                   assumes that the path ends with a file and adds that file
        '                                   to the strFileName variable.  If set to False (the default)
        '                                   the function will DO NOT assume that the path ends with a
        '                                   file and will add the file name to the strFileExt variable.
        '
        '                                   Example: 'C:\Temp' - Is the last part a Dir or a File?
        '                                   If we set the blnPathEndsWithFile to True, we're assuming
        '                                   the path ends with a File and add that File to the
        '                                   strFileName variable.  Otherwise (if we set blnPathEndsWithFile
        '                                   to False) we don't assume that the path ends with a file
        '                                   and add the File to the strDirectory variable
        '
        '                                   If NOT set to True, then the final file name in the path
        '                                   is read as the directory.
        '************************************************************************************************
        Dim lngPos As Integer
        Dim lngPeriodPos As Integer
        Dim strTempPath As String = String.Empty

        On Error GoTo GetPathElementsErr

        'Initialize the function
        strFullPath = Trim(strFullPath)
        ' A trailing NUL, as left by fixed-length API buffers, is dropped before parsing so it
        ' cannot end up in the name or extension.
        If Asc(Right(Trim(strFullPath), 1)) = 0 Then
            strFullPath = Left(strFullPath, Len(strFullPath) - 1)
        End If

        'First, get the table name and remove it from the path
        lngPos = Len(strFullPath)
        ' The scan runs from the end of the path toward the start. If a "!" is met before any "."
        ' or "\", everything after that "!" becomes the table name. Example:
        ' "C:\db\file.mdb!Orders" gives table "Orders" and leaves "C:\db\file.mdb" to be split
        ' below.
        Do While lngPos <> 0
            Select Case Mid$(strFullPath, lngPos, 1)
                Case ".", "\", System.IO.Path.DirectorySeparatorChar
                    ' A "." or "\" ends the scan. If no "!" was seen before it, the separator
                    ' position is set to one past the end, so the table name is empty and the path
                    ' is kept whole.
                    If lngPeriodPos = 0 Then
                        lngPeriodPos = Len(strFullPath) + 1
                        strTableName = ""
                        Exit Do
                    Else
                        Exit Do
                    End If
            End Select

            ' This test comes after the "." and "\" test, so only a "!" in the last segment, after
            ' any extension, counts as the table separator.
            If Mid$(strFullPath, lngPos, 1) = "!" Then lngPeriodPos = lngPos

            'try the next position
            lngPos -= 1

            'if the lngPos = 0 (gone to the end of the string) then set lngPeriodPos
            If lngPos = 0 Then
                lngPeriodPos = Len(strFullPath) + 1
                'set the strTableName to nothing
                strTableName = ""
            End If
        Loop

        'Set the table name
        strTableName = Mid$(strFullPath, lngPeriodPos + 1)

        'Remove the table name from the path
        strFullPath = Left$(strFullPath, lngPeriodPos - 1)

        'first, check for a file extension
        lngPeriodPos = InStrRev(strFullPath, ".")
        If lngPeriodPos > 0 Then
            'it appears that there is a period in the path.  We know that the first '.' was
            'the table name in the ODBC path

            'Now, lets make sure that there is not a '.' in the directory path or in the file path.
            'If there is, we assume that the period comes before the final '\'.  If this is not
            'the case, then we know that it is not a file extension

            'get the last '\' position
            lngPos = Math.Max(InStrRev(strFullPath, "\"), InStrRev(strFullPath, System.IO.Path.DirectorySeparatorChar))
            ' Example: "C:\db\file.mdb" has its last "." at 11 and its last "\" at 6. That gives
            ' extension ".mdb", file name "file" and directory "C:\db", which becomes "C:\db\" at
            ' the end.
            If lngPos < lngPeriodPos Then
                'we assume that we have a file extension and this is it.
                strFileExt = Mid$(strFullPath, lngPeriodPos)
                'remove the extension from the string (Drive\dir\file.ext ->  Drive\dir\file)
                strFullPath = Left$(strFullPath, lngPeriodPos - 1)

                'set the FileName
                strFileName = Mid$(strFullPath, lngPos + 1)

                'Set the direcotry value
                strDirectory = Left$(strFullPath, Math.Max(lngPos - 1, 0))
            Else
                'No file extension was found.  Check to see if the path ends with a file
                If blnPathEndsWithFile Then
                    'We assume that the final file is meant to be here but its simply
                    'missing the final file extension
                    strFileExt = ""

                    'set the FileName
                    strFileName = Mid$(strFullPath, lngPos + 1)

                    'Set the direcotry value
                    strDirectory = Left$(strFullPath, lngPos - 1)
                Else
                    'We assume that the final 'file' is simply a directory name
                    strFileExt = ""

                    'set the FileName
                    strFileName = ""

                    'Set the direcotry value
                    strDirectory = strFullPath
                End If
            End If
        Else
            'Check to see if the path ends with a file
            If blnPathEndsWithFile Then
                'We assume that the final 'file' should have a file extension
                'check to make sure we have a full path
                lngPos = Math.Max(InStrRev(strFullPath, "\"), InStrRev(strFullPath, System.IO.Path.DirectorySeparatorChar))
                ' Any nonzero position counts as True here, meaning a "\" was found.
                If lngPos Then
                    'set the FileName
                    strFileName = Mid$(strFullPath, lngPos + 1)
                    'Set the direcotry value
                    strDirectory = Left$(strFullPath, lngPos - 1)
                    'Set the FileExt value
                    strFileExt = ""
                Else
                    ' With no "\" at all, the whole text is returned as the directory.
                    strDirectory = strFullPath
                    strFileName = ""
                    strFileExt = ""
                End If
            Else
                'We assume that the final 'file' is simply a directory name
                strDirectory = strFullPath
                strFileName = ""
                strFileExt = ""
            End If
        End If 'Period Pos

        'tack the trailing '\' on the directory
        If Trim(strDirectory) <> "" And _
           UCase(Right(strDirectory, 1)) <> System.IO.Path.DirectorySeparatorChar Then
            strDirectory &= System.IO.Path.DirectorySeparatorChar
        End If

GetPathElementsExit:
        Exit Sub

GetPathElementsErr:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
        End If
        '- Cleanup and Exit
        Resume Next

    End Sub
#End Region

#Region "GetReadWritePermissons"
    Public Function GetReadWritePermissons(ByVal strFullFilePath As String) As Boolean

        '************************************************************************************************
        'Purpose:   Get the write permissons of the file.
        'Inputs:    Full file path
        'Outputs:   True if the file has write permissons
        '************************************************************************************************
        Dim blnWrite As Boolean = True
        Dim blnRead As Boolean = True
        Dim blnBoth As Boolean = True
        Dim lngErrorNo As Integer
        Dim strErrorDesc As String
        '-- Does the begining badness
        On Error GoTo GetReadWritePermissonsErr
        If mobjFenreBex.GetFileReadPermissions(strFullFilePath) = False Then
            blnRead = False
        End If

        If mobjFenreBex.GetFileWritePermissions(strFullFilePath) = False Then
            blnWrite = False
        End If

        ' True only when both the read check and the write check pass.
        If blnRead = True AndAlso blnWrite Then
            blnBoth = True
        Else
            blnBoth = False
        End If
        GetReadWritePermissons = blnBoth

GetReadWritePermissionsExit:
        On Error Resume Next
        Exit Function

GetReadWritePermissonsErr:
        lngErrorNo = Err.Number
        strErrorDesc = Err.Description
        ' Errors are neither traced nor raised here, and execution resumes with the following
        ' statement.
        Resume Next

    End Function

#End Region

#Region "GetRegionalSetting_DecimalChar"
    ''' <summary>
    ''' blnUseVBNetAPI selects between the .NET culture and the Win32 user-locale lookup. Both
    ''' return the separator as a string, not a single character.
    ''' </summary>
    Public Function GetRegionalSetting_DecimalChar(ByVal blnUseVBNetAPI As Boolean) As String

        '************************************************************************************************
        'Purpose:   Retrieves the "Decimal Number" value from the Regional Settings (Settings -> Control Panel
        '           -> Regional Settings -> Number tab) in the Registry and sets the default value for
        '           the decimal character.
        'Inputs:    True if you want the vbNet API to set the decimal character.  False to use the
        '              original GetUserDefaultLCID method
        'Outputs:   the decimal character
        '************************************************************************************************
        Dim lngResultLength As Integer
        'Hold the length of the returned string
        Dim intSuccess As Integer
        'Hold the return from the registry
        Dim lngUserLCID As Integer
        'Hold the current user LCID
        Dim lngErrorNo As Integer
        Dim strErrorDesc As String

        On Error GoTo GetRegionalSetting_DecimalCharErr

        If blnUseVBNetAPI Then

            ' This path uses the culture of the current thread. That culture may differ from the
            ' user locale read in the other branch if the thread culture was changed.
            GetRegionalSetting_DecimalChar = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

        Else

            'Get the current user LCID
            lngUserLCID = modAPI_Windows.GetUserDefaultLCID()
            Dim sngLocaleSep As New System.Text.StringBuilder(255)
            'Get the result length
            intSuccess = modAPI_Windows.GetLocaleInfo(lngUserLCID, &HE&, sngLocaleSep, 0)
            'Resize the string
            sngLocaleSep = New System.Text.StringBuilder(vbNullChar, intSuccess)
            'Fill the string with the current decimal separator
            modAPI_Windows.GetLocaleInfo(lngUserLCID, &HE&, sngLocaleSep, sngLocaleSep.Capacity)
            'remove the ending NULL
            lngResultLength = InStr(sngLocaleSep.ToString() & Chr(0), Chr(0))
            GetRegionalSetting_DecimalChar = Left$(sngLocaleSep.ToString(), lngResultLength - 1)

        End If

GetRegionalSetting_DecimalCharExit:
        Exit Function

GetRegionalSetting_DecimalCharErr:
        lngErrorNo = Err.Number
        strErrorDesc = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrorNo, strErrorDesc, 0, genmTraceLineColor.Red)
        End If

        '- Cleanup and Exit
        Resume Next

    End Function

#End Region

#Region "GetTaskbarButtonCaption"
    Public Function GetTaskbarButtonCaption(ByVal hwndTaskbarHandle As IntPtr, ByVal intMouseXCoord As Integer _
            , ByVal intMouseYCoord As Integer) As String

        '************************************************************************************************
        'Purpose:   Given the taskbar handle and the mouse X and Y locations, this function will return
        '           the caption of the button that resides at the mouse's current location.
        'Inputs:    hwndTaskbarHandle [I] IntPtr - the taskbar handle to examine 
        '           intMouseXCoord [I] Integer - the current mouse X location over the taskbar
        '           intMouseYCoord [I] Integer - the current mouse Y location over the taskbar
        'Outputs:   The caption of the button.  If no button resides at the X/Y location, the function
        '           returns a Zero Length String
        '************************************************************************************************
        On Error GoTo GetTaskbarButtonCaptionErr
        GetTaskbarButtonCaption = ""

        ' A zero handle returns "" without calling the API.
        If hwndTaskbarHandle = IntPtr.Zero Then
            GoTo GetTaskbarButtonCaptionExit
        End If

        'Get the button caption at the intMouseXCoord, intMouseYCoord location.  
        'See the notes at the beginning of the module for more information about the returned caption.
        GetTaskbarButtonCaption = mobjFenreBex.GetMouseoverButtonCaption(hwndTaskbarHandle, intMouseXCoord, intMouseYCoord)

GetTaskbarButtonCaptionExit:
        On Error Resume Next
        Exit Function

GetTaskbarButtonCaptionErr:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
        End If
        'Cleanup and exit
        Resume Next
    End Function

#End Region

#Region "GetTaskbarButtonLocation"
    Public Function GetTaskbarButtonLocation(ByVal hwndTaskbarHandle As IntPtr, ByVal intMouseX As Integer _
            , ByVal intMouseY As Integer) As modAPI_Windows.RECT

        '************************************************************************************************
        'Purpose:   Given a taskbar handle and the mouse X and Y location, this function will return the
        '           screen coordinates of the button under the mouse.
        'Inputs:    hwndTaskbarHandle [I] IntPtr - the taskbar handle to examine
        '           intMouseX [I] Integer - the current mouse X location over the taskbar
        '           intMouseY [I] Intege - the current mouse Y location over the taskbar
        'Outputs:   A new modAPI_Windows.RECT receiving the button's screen coordinater.
        '************************************************************************************************
        Dim rctButtonLocation As Rectangle
        On Error GoTo GetTaskbarButtonLocationErr

        ' A zero handle skips the API call, and the function returns the default value of the RECT
        ' type.
        If hwndTaskbarHandle = IntPtr.Zero Then
            GoTo GetTaskbarButtonLocationExit
        End If

        '- get the rectangle containing the taskbar button location
        rctButtonLocation = mobjFenreBex.GetMouseoverButtonLocation(hwndTaskbarHandle, intMouseX, intMouseY)

        '- return the button location 
        GetTaskbarButtonLocation = New modAPI_Windows.RECT
        GetTaskbarButtonLocation.Left = rctButtonLocation.Left
        GetTaskbarButtonLocation.Right = rctButtonLocation.Right
        GetTaskbarButtonLocation.Top = rctButtonLocation.Top
        GetTaskbarButtonLocation.Bottom = rctButtonLocation.Bottom

GetTaskbarButtonLocationExit:
        On Error Resume Next
        Exit Function

GetTaskbarButtonLocationErr:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
        End If

        'Cleanup and Exit
        Resume Next

    End Function

#End Region

#Region "GetTaskbarButtonIndex"
    Public Function GetTaskbarButtonIndex(ByVal hwndTaskbarHandle As IntPtr, ByVal intMouseXCoord As Integer _
            , ByVal intMouseYCoord As Integer) As Integer

        '************************************************************************************************
        'Purpose:   Given the taskbar handle and the mouse X and Y locations, this function will return
        '           the index of the button that resides at the mouse's current location.
        'Inputs:    hwndTaskbarHandle [I] IntPtr - the taskbar handle to examine
        '           intMouseXCoord [I] Integer - the current mouse X location over the taskbar
        '           intMouseYCoord [I] Integer - the current mouse Y location over the taskbar
        'Outputs:   The index of the button.  If no button resides at the X/Y location, the function
        '           returns 0
        '************************************************************************************************
        On Error GoTo GetTaskbarButtonIndexErr

        ' A zero handle skips the API call and returns 0, the same value reported when no button
        ' lies under the point.
        If hwndTaskbarHandle = IntPtr.Zero Then
            GoTo GetTaskbarButtonIndexExit
        End If

        'Get the button index at the intMouseXCoord, intMouseYCoord location.
        'See the notes at the beginning of the module for more information
        GetTaskbarButtonIndex = mobjFenreBex.GetMouseoverButtonIndex(hwndTaskbarHandle, intMouseXCoord, intMouseYCoord)

GetTaskbarButtonIndexExit:
        On Error Resume Next
        Exit Function

GetTaskbarButtonIndexErr:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
        End If

        'Cleanup and exit
        Resume Next

    End Function

#End Region

#Region "GetTotalRunningFoxtrotExes"
    ''' <summary>
    ''' Returns the total number of running FoxtrotWin32.exe processes
    ''' </summary>
    ''' <returns>Total number of running FoxtrotWin32.exe processes</returns>
    ''' <remarks></remarks>
    Public Function GetTotalRunningFoxtrotExes() As Integer

        '************************************************************************************************
        'Purpose:   Returns the total number of running FoxtrotWin32.exe processes
        'Inputs:    None
        'Outputs:   A count of the running FoxtrotWin32.exe processes
        '************************************************************************************************
        On Error GoTo GetTotalRunningFoxtrotExesErr

        ' The 0 argument is passed through as given to the API wrapper.
        GetTotalRunningFoxtrotExes = mobjFenreBex.GetTotalRunningFoxtrotExes(0)

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Call to mobjFenreBex.GetTotalRunningFoxtrotExes() Returned -> " & GetTotalRunningFoxtrotExes, 1, 0, False, genmTraceLineColor.Black, True, False)
        End If

GetTotalRunningFoxtrotExesExit:
        On Error Resume Next
        Exit Function

' With no Resume or GoTo, the function ends after tracing and returns 0 if the assignment above
' did not complete.
GetTotalRunningFoxtrotExesErr:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
        End If

    End Function

#End Region

#End Region 'API Wrappers Region

#Region "Wrapper functions over .net framework"

#Region "GetSpeciaFolderPath_DotNet"
    Public Function GetSpecialFolderPath_DotNet(ByVal venmSpecialFolderPath As genmSpecialFolderPath) As String

        '************************************************************************************************
        'Purpose:   Gets the path of several well-known folders, such as the
        '           My Documents, Desktop, and Favorites folders, and returns these paths in a string.
        'Inputs:    Special Folder
        'Outputs:   The path to the special folder
        '************************************************************************************************
        On Error GoTo GetSpecialFolderPath_DotNet_Err

        ' Enum values with no matching Case return "".
        GetSpecialFolderPath_DotNet = ""

        Select Case venmSpecialFolderPath
            Case genmSpecialFolderPath.ApplicationData
                GetSpecialFolderPath_DotNet = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
            Case genmSpecialFolderPath.CommonApplicationData
                GetSpecialFolderPath_DotNet = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)
            Case genmSpecialFolderPath.CommonProgramFiles
                GetSpecialFolderPath_DotNet = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonProgramFiles)
            Case genmSpecialFolderPath.Cookies
                GetSpecialFolderPath_DotNet = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Cookies)
            Case genmSpecialFolderPath.Desktop
                GetSpecialFolderPath_DotNet = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop)
            Case genmSpecialFolderPath.DesktopDirectory
                GetSpecialFolderPath_DotNet = System.Environment.GetFolderPath(System.Environment.SpecialFolder.DesktopDirectory)
            Case genmSpecialFolderPath.Favorites
                GetSpecialFolderPath_DotNet = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Favorites)
            Case genmSpecialFolderPath.History
                GetSpecialFolderPath_DotNet = System.Environment.GetFolderPath(System.Environment.SpecialFolder.History)
            Case genmSpecialFolderPath.InternetCache
                GetSpecialFolderPath_DotNet = System.Environment.GetFolderPath(System.Environment.SpecialFolder.InternetCache)
            Case genmSpecialFolderPath.LocalApplicationData
                GetSpecialFolderPath_DotNet = System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData)
            Case genmSpecialFolderPath.MyComputer
                GetSpecialFolderPath_DotNet = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyComputer)
            Case genmSpecialFolderPath.Personal
                GetSpecialFolderPath_DotNet = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)
            Case genmSpecialFolderPath.MyMusic
                GetSpecialFolderPath_DotNet = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyMusic)
            Case genmSpecialFolderPath.MyPictures
                GetSpecialFolderPath_DotNet = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyPictures)
            ' MyDocuments and Personal both resolve to SpecialFolder.Personal, so they return the
            ' same path.
            Case genmSpecialFolderPath.MyDocuments
                GetSpecialFolderPath_DotNet = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)
            Case genmSpecialFolderPath.ProgramFiles
                GetSpecialFolderPath_DotNet = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ProgramFiles)
            Case genmSpecialFolderPath.CommonPrograms
                GetSpecialFolderPath_DotNet = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonPrograms)
            Case genmSpecialFolderPath.Recent
                GetSpecialFolderPath_DotNet = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Recent)
            Case genmSpecialFolderPath.SendTo
                GetSpecialFolderPath_DotNet = System.Environment.GetFolderPath(System.Environment.SpecialFolder.SendTo)
            Case genmSpecialFolderPath.CommonStartMenu
                GetSpecialFolderPath_DotNet = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonStartMenu)
            Case genmSpecialFolderPath.CommonStartup
                GetSpecialFolderPath_DotNet = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonStartup)
            Case genmSpecialFolderPath.System
                GetSpecialFolderPath_DotNet = System.Environment.GetFolderPath(System.Environment.SpecialFolder.System)
            Case genmSpecialFolderPath.Templates
                GetSpecialFolderPath_DotNet = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Templates)
        End Select


GetSpecialFolderPath_DotNet_Exit:
        Exit Function

GetSpecialFolderPath_DotNet_Err:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
        End If

        '- Cleanup and Exit
        Resume Next
    End Function
#End Region

#Region "GetSystemManagementInfo"
    Public Function GetSystemManagementInfo(ByRef strSystemInfo As String, ByVal venmSystemManagementInfo As genmSystemManagementInfo) As Boolean

        '************************************************************************************************
        'Purpose:   Returns the System Management Information (SMBIOS)
        'Inputs:    [I] venmSystemManagementInfo : genmSystemManagementInfo
        '               - specified enumeration value of system management BIOS or DMI information
        'Outputs:   None
        '************************************************************************************************

        On Error GoTo GetSystemManagementInfoErr

        ' Enter and exit are traced as a pair. The exit trace sits after the exit label, so it is
        ' written on every return path, including after an error.
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.Black)
        End If

        'Default the return to False
        GetSystemManagementInfo = False

        '- Call the FenreBex.GetSystemManagementInfo(specified value)
        strSystemInfo = mobjFenreBex.GetSystemManagementInfo(venmSystemManagementInfo)

        '- Successful - set the return value to 'True' (FenreBex answers a single space when its query failed)
        GetSystemManagementInfo = (strSystemInfo <> " ")

GetSystemManagementInfoExit:
        On Error Resume Next
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 0, genmTraceLineColor.Black)
            End If
        End If
        Exit Function

GetSystemManagementInfoErr:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDescription, 0, genmTraceLineColor.Red)
        End If

        '- Cleanup and Exit
        Resume GetSystemManagementInfoExit

    End Function
#End Region 'GetSystemManagementInfo

#End Region 'Wrapper functions over .net framework

#End Region 'Methods

End Class
End Namespace
