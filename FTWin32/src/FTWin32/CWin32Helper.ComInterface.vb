' Declares the COM-facing contract of CWin32Helper as a single dual interface whose members each
' carry a fixed DispId, with seven properties first and methods after. Late-bound clients call
' members by those DispIds, and early-bound clients call them through the interface's slot order,
' so neither the numbers nor the member order can change without breaking compiled callers. Data
' crosses as strings, integers, IntPtr handles, enums from the imported modules, and a few interop
' types. Results come back either as return values or through ByRef parameters, often beside a
' Boolean success flag.
Option Explicit On

Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports AcrobatAccessLib
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Drawing
Imports GalvoTra
Imports EvlaRo.CDiag
Imports FTTimer.CFTTimer
Imports FTWin32.modAPI_Windows
Imports FTWin32.modAPI_Windows.structProcInfo
Imports FenreBex

Namespace FTWin32

    Partial Public Class CWin32Helper

#Region "Interface Section"

        ''' <summary>
        ''' ComVisible(True) publishes this interface to COM. No InterfaceType attribute is given,
        ''' so the default dual layout applies: the order of the members below fixes the vtable
        ''' slots, and each DispId fixes the late-bound identity. New members belong at the end with
        ''' a fresh DispId. Inserting or reordering members shifts the slots of everything after
        ''' them for clients that are already compiled.
        ''' </summary>
        <ComVisible(True)>
        Public Interface _CWin32Helper


            '===================================================================================================================================================================================
            '
            ' PROPERTIES
            '
            '===================================================================================================================================================================================

            <DispId(1)> Property Diagnostics() As EvlaRo.CDiag
            ''' <summary>
            ''' From here to the end of the property block every property is ReadOnly, so COM
            ''' clients can read these values but not assign them. The Diagnostics property above is
            ''' the only one declared with both get and set.
            ''' </summary>
            <DispId(2)> ReadOnly Property GetLocalExePath() As String
            ''' <summary>
            ''' The version appears twice: once as a single string here, and once as four separate
            ''' integers in the four properties that follow. Clients can read whichever form suits
            ''' them.
            ''' </summary>
            <DispId(3)> ReadOnly Property ProductVersion As String
            ''' <summary>
            ''' The DispIds run 1 to 7 for properties and pick up again at 9 for methods. COM does
            ''' not require contiguous numbers, and an existing number must never be reassigned to a
            ''' different member.
            ''' </summary>
            <DispId(4)> ReadOnly Property VersionMajor() As Integer
            ''' <summary>
            ''' Like its neighbours, this property returns a plain Integer, so COM clients receive a
            ''' 32-bit value with no enum or structure wrapping.
            ''' </summary>
            <DispId(5)> ReadOnly Property VersionMinor() As Integer
            ''' <summary>
            ''' One of the four integer version properties. Its DispId must stay as declared,
            ''' because late-bound clients bind to the number rather than to the name.
            ''' </summary>
            <DispId(6)> ReadOnly Property VersionRevision() As Integer
            ''' <summary>
            ''' Last of the properties. The method block that follows starts at DispId 9.
            ''' </summary>
            <DispId(7)> ReadOnly Property VersionPrivate() As Integer


            '===================================================================================================================================================================================
            '
            ' METHODS
            '
            '===================================================================================================================================================================================

            <DispId(9)> Sub ActivateWindow(ByVal hwndTarget As IntPtr)
            ''' <summary>
            ''' Both thread identifiers are UInteger, an unsigned 32-bit type, and the Boolean
            ''' selects the direction of the operation. The Boolean return is the only success
            ''' signal available to the caller.
            ''' </summary>
            <DispId(10)> Function AttachThreadInput(ByVal uintThreadIDToAttach As UInteger, ByVal uintThreadIDToAttachTo As UInteger, ByVal blnAttached As Boolean) As Boolean
            ''' <summary>
            ''' Only the target handle and the window to reactivate are required. A caller that
            ''' omits the rest gets topmost True, a delay of 50, exact op mode, no forced refresh,
            ''' and a refresh wait of 500 milliseconds. With VB optional parameters these defaults
            ''' are compiled into .NET call sites, so changing a default here does not alter callers
            ''' already built against the old value.
            ''' </summary>
            <DispId(11)> Sub BringWindowTopMost(ByVal hwndTarget As IntPtr, ByVal hwndWindowToReactivate As IntPtr, Optional ByVal blnTopMost As Boolean = True, Optional ByVal intTimeDelay As Integer = 50, Optional ByVal venmOpMode As genmOpMode = GalvoTra.genmOpMode.ceExact, Optional ByVal blnForceWindowRefresh As Boolean = False, Optional ByVal intRefreshWaitInMilliseconds As Integer = 500)
            ''' <summary>
            ''' The four centering methods all take the form to move as an IntPtr, but differ in
            ''' what supplies the reference: a CScreenInfo object, another window handle, a parent
            ''' form handle, or a CRect.
            ''' </summary>
            <DispId(12)> Sub CenterFormByMonitorFromScreenInfo(ByVal hwndFormToCenter As IntPtr, ByVal objScreenInfo As CScreenInfo)
            <DispId(13)> Sub CenterFormByMonitorFromWindow(ByVal hwndFormToCenter As IntPtr, ByVal hwndSourceForm As IntPtr)
            <DispId(14)> Sub CenterFormOnParentFormScreen(ByVal hwndFormToCenter As IntPtr, ByVal hwndParentForm As IntPtr)
            <DispId(15)> Sub CenterFormOnScreenContainingRect(ByVal hwndFormToCenter As IntPtr, ByVal objParentFormRect As CRect)
            ''' <summary>
            ''' The Boolean result is the only outcome the caller sees; blnForceClose is required,
            ''' so every caller must choose a mode explicitly.
            ''' </summary>
            <DispId(16)> Function CloseFoxtrot64Exe(ByVal blnForceClose As Boolean) As Boolean
            <DispId(17)> Function ContainsValidPathChars(ByVal strPath As String) As Boolean
            ''' <summary>
            ''' X and Y are ByRef, so the converted coordinates replace the caller's variables in
            ''' place. Width and height are read-only inputs, and the anchor is a plain Integer
            ''' rather than an enum, so any integer value can be passed through COM.
            ''' </summary>
            <DispId(18)> Sub ConvertCoordsFromAnchorToTopLeftCoords(ByVal venmAnchor As Integer, ByRef lngX As Integer, ByRef lngY As Integer, ByVal lngWidth As Integer, ByVal lngHeight As Integer)
            ''' <summary>
            ''' A Sub with a ByRef string, so the converted text is handed back by overwriting the
            ''' caller's variable rather than through a return value.
            ''' </summary>
            <DispId(19)> Sub ConvertNumericToUSFormat(ByRef strNumericVal As String)
            ''' <summary>
            ''' Takes a System.Drawing.Bitmap and returns a System.Drawing.Icon. Both are managed
            ''' objects that are disposable, so the caller decides the lifetime of the returned
            ''' icon.
            ''' </summary>
            <DispId(20)> Function ConvertPngToIcon(objPng As System.Drawing.Bitmap) As System.Drawing.Icon
            <DispId(21)> Function ConvertToBW(ByVal lngColor As Integer, ByVal lngSliderValue As Integer) As Integer
            ''' <summary>
            ''' The bitmap is passed ByRef, so the method can replace the caller's bitmap reference
            ''' as well as change its pixels. Failure is reported by the Boolean result, and the
            ''' text goes to the optional ByRef error string.
            ''' </summary>
            <DispId(22)> Function ConvertToGrayscale(ByRef bmImageToGrayscale As Bitmap, Optional ByRef strReturnErr As String = "") As Boolean
            ''' <summary>
            ''' Has the same parameter shape as ConvertCoordsFromAnchorToTopLeftCoords: X and Y are
            ''' in/out, and anchor, width and height are inputs.
            ''' </summary>
            <DispId(23)> Sub ConvertTopLeftCoordsToAnchorCoords(ByVal venmAnchor As Integer, ByRef lngX As Integer, ByRef lngY As Integer, ByVal lngWidth As Integer, ByVal lngHeight As Integer)
            ''' <summary>
            ''' Separate X and Y variants exist, so horizontal and vertical values each go through
            ''' their own method.
            ''' </summary>
            <DispId(24)> Function ConvertTwipsToPixelsX(ByVal intTwipsX As Integer) As Integer
            <DispId(25)> Function ConvertTwipsToPixelsY(ByVal intTwipsY As Integer) As Integer
            ''' <summary>
            ''' Both flags default to False, so a caller passing only the search string gets neither
            ''' partial matching nor wildcard handling. The result is a pattern string, ready for
            ''' callers such as RegExpIsMatch below.
            ''' </summary>
            <DispId(26)> Function ConvertWildcardStringToRegExpPattern(ByVal strSearchString As String, Optional ByVal blnPartialMatch As Boolean = False, Optional ByVal blnAllowWildcards As Boolean = False) As String
            ''' <summary>
            ''' blnOverWrite defaults to False, so a caller must opt in explicitly before an
            ''' existing destination can be replaced.
            ''' </summary>
            <DispId(27)> Function CopyFile(ByVal strSourcePath As String, ByVal strDestPath As String, Optional ByVal blnOverWrite As Boolean = False) As Boolean
            ''' <summary>
            ''' Returns a Microsoft.Win32.RegistryKey, which is IDisposable, so the caller owns the
            ''' returned key and should close it. The parameter named RemoteBaseKey is typed as
            ''' RegistryHive and defaults to LocalMachine, so omitting it targets that hive.
            ''' </summary>
            <DispId(28)> Function Create64BitSubKey(ByVal strKey As String, Optional ByVal RemoteBaseKey As RegistryHive = RegistryHive.LocalMachine) As RegistryKey
            ''' <summary>
            ''' GDI handles cross this interface as raw IntPtr values, which carry no ownership.
            ''' Nothing in the interface releases them, and their lifetime is left to the caller's
            ''' pairing with DeleteDC and DeleteObject.
            ''' </summary>
            <DispId(29)> Function CreateCompatibleDC(hDC As IntPtr) As IntPtr
            ''' <summary>
            ''' Returns a Boolean, and the error text comes back through the optional ByRef
            ''' strError, so callers that want the reason must pass a variable.
            ''' </summary>
            <DispId(30)> Function CreateFolderPath(ByVal strPath As String, Optional ByRef strError As String = "") As Boolean
            ''' <summary>
            ''' Same shape and same LocalMachine default as Create64BitSubKey. The caller again owns
            ''' the returned RegistryKey.
            ''' </summary>
            <DispId(31)> Function CreateRegistrySubKey(ByVal strKey As String, Optional ByVal RemoteBaseKey As RegistryHive = RegistryHive.LocalMachine) As RegistryKey
            ''' <summary>
            ''' The input is declared ByRef as well as the result being returned, so the caller's
            ''' variable can be changed by the call.
            ''' </summary>
            <DispId(32)> Function DecryptText(ByRef strText As String) As String
            ''' <summary>
            ''' Mirrors Create64BitSubKey but reports only a Boolean. The hive again defaults to
            ''' LocalMachine when omitted.
            ''' </summary>
            <DispId(33)> Function Delete64BitSubKey(ByVal strKey As String, Optional ByVal RemoteBaseKey As RegistryHive = RegistryHive.LocalMachine) As Boolean
            <DispId(34)> Function DeleteFile(ByVal strFullPath As String) As Boolean
            <DispId(35)> Function DeleteFolder(ByVal strFolderPath As String) As Boolean
            <DispId(36)> Function DeleteDC(hDC As IntPtr) As Boolean
            <DispId(37)> Function DeleteObject(hObject As IntPtr) As Boolean
            <DispId(38)> Function DeleteRegistrySubKey(ByVal strKey As String, Optional ByVal RemoteBaseKey As RegistryHive = RegistryHive.LocalMachine) As Boolean
            <DispId(39)> Function DirectoryExists(ByVal strDirectory As String) As Boolean
            ''' <summary>
            ''' The bitmap is ByRef, so the drawn result reaches the caller through their own
            ''' variable. When the optional font arguments are omitted, the defaults are Verdana at
            ''' size 8 with bold, italic, underline and strikeout all False.
            ''' </summary>
            <DispId(40)> Function DrawLabel(ByRef objBitmap As System.Drawing.Bitmap, ByVal strLabel As String, Optional ByRef strReturnErr As String = "", Optional ByVal intFontSize As Integer = 8, Optional ByVal strFontName As String = "Verdana", Optional ByVal blnIsBold As Boolean = False, Optional ByVal blnIsItalic As Boolean = False, Optional ByVal blnUnderline As Boolean = False, Optional ByVal blnIsStrikeOut As Boolean = False) As Boolean
            <DispId(41)> Function DropAcceleratorAmpersands(ByVal strStringToClean As String) As String
            ''' <summary>
            ''' blnAlwaysUse32BitMethod defaults to True, so a caller gets that path unless it
            ''' passes False explicitly.
            ''' </summary>
            <DispId(42)> Function FileExists(ByVal strFullPath As String, Optional ByVal blnAlwaysUse32BitMethod As Boolean = True, Optional ByVal blnForceDiagnostics As Boolean = False) As Boolean
            <DispId(43)> Function FinishPath(ByVal strPath As String, ByVal strFileName As String) As String
            <DispId(44)> Function FormatForSQL(ByVal strStringToConvert As String) As String
            ''' <summary>
            ''' Both adjustment arguments are Optional and ByRef even though they are enum settings.
            ''' Their defaults, ceNone and ceNoCaseAdjustment, apply whenever a caller leaves them
            ''' out.
            ''' </summary>
            <DispId(45)> Function FormatText(ByRef strText As String, Optional ByRef intTrim As genmTrim = genmTrim.ceNone, Optional ByRef intCase As genmCaseAdjustment = genmCaseAdjustment.ceNoCaseAdjustment) As String

            ''' <summary>
            ''' DispIds keep counting from the block above (45 then 46) even though the source
            ''' groups change here. Numbering follows the declaration order, not alphabetical order.
            ''' </summary>
            <DispId(46)> Function EnableCloseButton(ByVal hwind As System.IntPtr, ByVal blnEnable As Boolean) As Boolean
            ''' <summary>
            ''' strSQLError is a required ByRef, so every caller must supply a variable to receive
            ''' the error text alongside the Boolean result.
            ''' </summary>
            <DispId(47)> Function ExecuteSQLStatement(ByVal strDSN As String, ByVal strSQL As String, ByRef strSQLError As String) As Boolean
            ''' <summary>
            ''' Both formatting flags are optional: mask characters are included by default and
            ''' brackets are not excluded by default.
            ''' </summary>
            <DispId(48)> Function GenerateGUID(Optional ByVal blnIncludeMaskCharacters As Boolean = True, Optional ByVal blnExcludeMaskBrackets As Boolean = False) As String
            <DispId(49)> Function GenerateKey(ByVal strName As String) As String
            ''' <summary>
            ''' Returns an AcrobatAccessLib interface type, so callers need that interop library
            ''' referenced to use the result.
            ''' </summary>
            <DispId(50)> Function GetIPDDomDocFromHwnd(ByVal hwndAVPageView As System.IntPtr) As AcrobatAccessLib.IPDDomDocument
            ''' <summary>
            ''' The node is returned through a required ByRef, and its bounds through four optional
            ''' ByRef integers that default to 0. Callers that skip the bounds simply receive
            ''' nothing for them.
            ''' </summary>
            <DispId(51)> Function GetIPDDomNodeFromScreenPoint(ByVal hwndAVPageView As System.IntPtr, ByVal intScreenX As Integer, ByVal intScreenY As Integer, ByRef objIPDDomNode As AcrobatAccessLib.IPDDomNode, Optional ByRef intNodeLeft As Integer = 0, Optional ByRef intNodeTop As Integer = 0, Optional ByRef intNodeWidth As Integer = 0, Optional ByRef intNodeHeight As Integer = 0) As Boolean
            <DispId(52)> Function GetComputerName() As String
            <DispId(53)> Function GetCursorPos(ByRef intMouseX As Integer, ByRef intMouseY As Integer) As Boolean
            <DispId(54)> Function GetDC(ByVal hWnd As IntPtr) As IntPtr
            ''' <summary>
            ''' Both parameters are optional ByRef, including the Boolean, so the Boolean can carry
            ''' a value back to a caller that passes a variable.
            ''' </summary>
            <DispId(55)> Function GetDefaultPrefsPath(Optional ByRef strError As String = "", Optional ByRef blnCreateSystemFolder As Boolean = False) As String
            <DispId(56)> Function GetDesktopTheme() As genmWindowsTheme
            <DispId(57)> Function GetDesktopWindowHandle() As IntPtr
            <DispId(58)> Function GetDomainKeywordFromURL(ByVal strURL As String, ByRef strKeyword As String) As Boolean
            ''' <summary>
            ''' Accepts any Object, so the enum argument is boxed on its way in.
            ''' </summary>
            <DispId(59)> Function GetEnumName(ByVal objEnum As Object) As String
            <DispId(60)> Function GetFocus() As IntPtr
            <DispId(61)> Function GetForegroundWindow() As IntPtr
            <DispId(62)> Function GetFoxtrotProgramDataFolder() As String
            <DispId(63)> Function GetFTSessionControlPath() As String
            <DispId(64)> Function GetIEVersion() As Integer
            ''' <summary>
            ''' Takes a window handle as Integer and returns it as IntPtr, bridging callers that
            ''' hold 32-bit handle values to the IntPtr-based members of this interface.
            ''' </summary>
            <DispId(65)> Function GetIntPtr(ByVal intWindowHandle As Integer) As IntPtr
            <DispId(66)> Function GetMonitorCount() As Integer
            <DispId(67)> Function GetPixel(hDC As IntPtr, nXPos As Integer, nYPos As Integer) As UInteger
            ''' <summary>
            ''' strDefault is required, so the caller always states what to get back when the key is
            ''' absent. WritePrivateProfileString further down takes the same section, key and file
            ''' arguments.
            ''' </summary>
            <DispId(68)> Function GetPrivateProfileString(ByVal strSection As String, ByVal strKey As String, ByVal strDefault As String, ByVal strFullIniFilePath As String) As String
            ''' <summary>
            ''' structProcInfo comes from modAPI_Windows and is passed ByRef, so the caller's
            ''' structure is filled in place; the Boolean reports success.
            ''' </summary>
            <DispId(69)> Function GetProcessInfo(ByVal intProcessID As Integer, ByRef vstructProcInfo As structProcInfo) As Boolean
            ''' <summary>
            ''' Results arrive only through ByRef parameters: directory and file name are required,
            ''' while description, version and exception text are optional. blnForceDiagnostics
            ''' defaults to False.
            ''' </summary>
            <DispId(70)> Function GetExeInfoFromHwnd(ByVal hwndRootOwnerWindow As IntPtr, ByRef strExeDirectory As String, ByRef strExeFileName As String, Optional ByRef strFileDescription As String = "", Optional ByRef strFileVersion As String = "", Optional ByRef strExceptionError As String = "", Optional ByVal blnForceDiagnostics As Boolean = False) As Boolean
            ''' <summary>
            ''' Returns Excel.Window, the Microsoft.Office.Interop.Excel type aliased in the
            ''' imports, so callers need that interop assembly.
            ''' </summary>
            <DispId(71)> Function GetExcelWindowFromHandle(ByVal intExcelWindowHandle As System.IntPtr) As Excel.Window
            <DispId(72)> Function GetLocalExeVirtualDirectory() As String
            ''' <summary>
            ''' The address family is chosen by genmIPAddressTypes and defaults to ceIPv4.
            ''' </summary>
            <DispId(73)> Function GetLocalIPAddress(Optional ByVal venmIPAddressType As genmIPAddressTypes = genmIPAddressTypes.ceIPv4) As String
            ''' <summary>
            ''' Returns the folder through the ByRef string and success as a Boolean, unlike the
            ''' special-folder methods below, which return the path string directly.
            ''' </summary>
            <DispId(74)> Function GetKnownFolder(ByVal venmKnownFolder As genmKnownFolder, ByRef strKnownFolder As String) As Boolean
            <DispId(75)> Function GetObjectValue(ByVal objValue As Object) As Object
            <DispId(76)> Function GetODBCTableNames(ByVal strDSN As String) As String
            <DispId(77)> Function GetOperatingSystem() As genmOperatingSystem
            <DispId(78)> Function GetOperatingSystemBitness() As genmOperatingSystemBitness
            ''' <summary>
            ''' A Sub that returns everything through ByRef parameters. Only the directory is
            ''' required; file name, extension, table name and the ends-with-file flag are optional
            ''' outputs.
            ''' </summary>
            <DispId(79)> Sub GetPathElements(ByVal strFullPath As String, ByRef strDirectory As String, Optional ByRef strFileName As String = "", Optional ByRef strFileExt As String = "", Optional ByRef strTableName As String = "", Optional ByRef blnPathEndsWithFile As Boolean = False)
            <DispId(80)> Function GetReadWritePermissons(ByVal strFullFilePath As String) As Boolean 'A BOOLEAN FUNCTION THAT RETURNS TRUE IF READ/WRITE ACCESS IS AVAILABLE.
            <DispId(81)> Function GetRegionalSetting_DecimalChar(ByVal blnUseVBNetAPI As Boolean) As String
            <DispId(82)> Function GetTaskbarButtonCaption(ByVal hwndTaskbarHandle As IntPtr, ByVal intMouseXCoord As Integer, ByVal intMouseYCoord As Integer) As String
            ''' <summary>
            ''' Returns RECT from modAPI_Windows by value, so the caller receives a copy of the
            ''' structure.
            ''' </summary>
            <DispId(83)> Function GetTaskbarButtonLocation(ByVal hwndTaskbarHandle As IntPtr, ByVal intMouseX As Integer, ByVal intMouseY As Integer) As RECT
            <DispId(84)> Function GetTaskbarButtonIndex(ByVal hwndTaskbarHandle As IntPtr, ByVal intMouseXCoord As Integer, ByVal intMouseYCoord As Integer) As Integer
            <DispId(85)> Function GetTotalRunningFoxtrotExes() As Integer
            <DispId(86)> Function GetSpecialFolderPath_DotNet(ByVal venmSpecialFolderPath As genmSpecialFolderPath) As String
            ''' <summary>
            ''' hOwnerWnd is an Integer with a default of 100, unlike the IntPtr handles used by the
            ''' window members of this interface.
            ''' </summary>
            <DispId(87)> Function GetSpecialFolderPath_WinAPI(ByVal intCSIDL As genmCSIDL, Optional ByVal hOwnerWnd As Integer = 100) As String
            <DispId(88)> Function GetSystemManagementInfo(ByRef strSystemInfo As String, ByVal venmSystemManagementInfo As genmSystemManagementInfo) As Boolean
            <DispId(89)> Function GetTempPath() As String
            <DispId(90)> Function GetTopAppWindow(ByVal hwndTarget As IntPtr) As IntPtr
            <DispId(91)> Function GetTopParentWindow(ByVal hwndTarget As IntPtr) As IntPtr
            <DispId(92)> Function GetUNCPath(ByVal strDrive As String, Optional ByRef strMachineName As String = "") As String
            ''' <summary>
            ''' The rectangle is filled through the ByRef RECT, and the Boolean reports success.
            ''' </summary>
            <DispId(93)> Function GetWindowScreenRect(ByVal hwndTarget As IntPtr, ByRef rectWindow As RECT) As Boolean
            ''' <summary>
            ''' Three ByRef strings receive the folder paths, and the Boolean reports success.
            ''' </summary>
            <DispId(94)> Function GetWindowsRestrictedFolder(ByRef strWindows As String, ByRef strProgramFiles As String, ByRef strProgramFilesX86 As String) As Boolean
            <DispId(95)> Function GetWindowsDirectory() As String
            <DispId(96)> Function GetWindowsStartupPath() As String
            ''' <summary>
            ''' Returns an Integer and also passes back a process ID through the ByRef intProcessID,
            ''' so the call yields two separate results.
            ''' </summary>
            <DispId(97)> Function GetWindowThreadProcessId(ByVal hwndTargetWindow As IntPtr, ByRef intProcessID As Integer) As Integer
            <DispId(98)> Function GetWindowsUserName() As String
            ''' <summary>
            ''' Defaults to ceWindowText as the retrieval method and to False for password
            ''' sensitivity when these are omitted.
            ''' </summary>
            <DispId(99)> Function GetWndCaption(ByVal hwndTarget As IntPtr, Optional ByVal blnPasswordSensitive As Boolean = False, Optional ByVal venmGetWindowCaptionMethod As genmGetWindowCaptionMethod = genmGetWindowCaptionMethod.ceWindowText) As String
            <DispId(100)> Function GetWndClassName(ByVal hwnd As System.IntPtr) As String
            <DispId(101)> Function GetWritableOutputPath() As String
            <DispId(102)> Function GetVirtualDirectory() As String
            ''' <summary>
            ''' The relationship enum is qualified with FenreBex, the same namespace used by
            ''' SetWindowPos further down.
            ''' </summary>
            <DispId(103)> Function GetWindow(ByVal hwndTarget As IntPtr, ByVal venmGetWindowRelationship As FenreBex.genmGetWindowRelationship) As IntPtr
            <DispId(104)> Function HexStrToInt(ByVal strHex As String) As Integer
            <DispId(105)> Function InvalidateRgn(hwndTarget As IntPtr, hRgn As IntPtr, blnErase As Boolean) As Boolean
            ''' <summary>
            ''' The optional ByRef status defaults to ceStatusUnknown, and a caller that passes a
            ''' variable can read it back after the call.
            ''' </summary>
            <DispId(106)> Function IsLocalAdmin(Optional ByRef venmUserStatus As genmUserStatus = genmUserStatus.ceStatusUnknown) As Boolean
            <DispId(107)> Function IsAlpha(ByVal strPath As String) As Boolean
            <DispId(108)> Function IsChildOf(ByVal hwndTarget As IntPtr, ByVal hParentWnd As IntPtr) As Boolean
            <DispId(109)> Function IsCurrency(ByRef strSource As String) As Boolean
            <DispId(110)> Function IsEqualValue(ByVal objValue1 As Object, ByVal objValue2 As Object, ByVal blnIgnoreDataType As Boolean) As Boolean
            <DispId(111)> Function IsFoxtrot64ExeRunning() As Boolean
            <DispId(112)> Function IsFoxtrotCredentialProviderInstalled() As Boolean
            <DispId(113)> Function IsFoxtrotCredentialProviderRegistered() As Boolean
            <DispId(114)> Function IsFoxtrotExeRunning() As Boolean
            <DispId(115)> Function IsFoxtrotXExeRunning() As Boolean
            <DispId(116)> Function IsFTP(ByVal strURL As String) As Boolean
            <DispId(117)> Function IsFTSessionControlCfgReady() As Boolean
            <DispId(118)> Function IsFunction(ByVal strFunction As String) As Boolean
            <DispId(119)> Function IsIconic(ByVal hwndTarget As IntPtr) As Boolean
            <DispId(120)> Function IsInteger(ByRef strSource As String) As Boolean
            <DispId(121)> Function IsIntranet(ByVal strURL As String, Optional ByRef strIntranetKeyword As String = "") As Boolean
            <DispId(122)> Function IsInWindowsRestrictedFolder(ByVal strPath As String) As Boolean
            ''' <summary>
            ''' Besides the Boolean result, three optional ByRef flags report which kind of path it
            ''' is: local fixed drive, mapped drive, or UNC.
            ''' </summary>
            <DispId(123)> Function IsLocalPath(ByVal strPath As String, Optional ByRef blnIsLocalFixedDrive As Boolean = False, Optional ByRef blnIsMappedDrive As Boolean = False, Optional ByRef blnIsUNCPath As Boolean = False) As Boolean
            <DispId(124)> Function IsNewFoxtrotSuiteInstallation() As Boolean
            <DispId(125)> Function IsOwnerOf(ByVal hwndTarget As IntPtr, ByVal hwndOwnerToMatch As IntPtr) As Boolean
            <DispId(126)> Function IsPercentage(ByRef strSource As String) As Boolean
            <DispId(127)> Function IsPhoneNumber(ByRef strSource As String) As Boolean
            <DispId(128)> Function IsPointOnAnyScreen(ByVal lngX As Integer, ByVal lngY As Integer) As Boolean
            <DispId(129)> Function IsRestrictedFolderOperatingSystem() As Boolean
            ''' <summary>
            ''' All four Booleans are required, so every caller must state how to treat spaces,
            ''' case, partial matches and wildcards.
            ''' </summary>
            <DispId(130)> Function IsStringMatch(ByVal strTarget As String, ByVal strMatch As String, ByVal blnIgnoreBegAndEndSpaces As Boolean, ByVal blnIgnoreCase As Boolean, ByVal blnAllowPartialMatch As Boolean, ByVal blnAllowWildcards As Boolean) As Boolean
            <DispId(131)> Function IsSubDirectory(ByVal strRoot As String, ByVal strPath As String) As Boolean
            <DispId(132)> Function IsTopParentWindow(ByVal hwndTarget As IntPtr) As Boolean
            <DispId(133)> Function IsUnlockWorkstationRunnable() As Boolean
            <DispId(134)> Function IsValidFileName(ByVal strFileName As String) As Boolean
            <DispId(135)> Function IsValidFullPath(ByVal strPath As String) As Boolean
            ''' <summary>
            ''' The root, computer name and UNC flag are optional ByRef outputs that accompany the
            ''' Boolean result.
            ''' </summary>
            <DispId(136)> Function IsValidPath(ByVal strPath As String, Optional ByRef strRoot As String = "", Optional ByRef strComputerName As String = "", Optional ByRef blnIsUNC As Boolean = False) As Boolean
            <DispId(137)> Function IsWorkstationUnlocked() As Boolean
            <DispId(138)> Function IsWindow(ByVal hwndTarget As IntPtr) As Boolean
            <DispId(139)> Function IsWindowVisible(hwndTarget As IntPtr) As Boolean
            <DispId(140)> Function IsWindowWithTitleBar(ByVal hwndTarget As IntPtr) As Boolean
            <DispId(141)> Function IsXPTheme() As Boolean
            <DispId(142)> Function KillProcess(ByVal strProcessName As String) As Boolean
            <DispId(143)> Function LaunchApp(ByVal strFullExePath As String, Optional ByVal strArguments As String = "") As Boolean
            <DispId(144)> Function LegalizeFieldName(ByVal strName As String) As String
            <DispId(145)> Function LegalizeFileName(ByVal strRawName As String) As String
            <DispId(146)> Function LegalizeFileName2(ByVal strRawName As String) As String
            <DispId(147)> Function LegalizeName(ByVal strRawName As String) As String
            ''' <summary>
            ''' hwndTarget is ByRef here, while the neighbouring window members take handles ByVal,
            ''' so callers must pass an assignable variable.
            ''' </summary>
            <DispId(148)> Function MoveWindow(ByRef hwndTarget As IntPtr, ByVal intX As Integer, ByVal intY As Integer, ByVal intWidth As Integer, ByVal intHeight As Integer, ByVal blnRepaint As Boolean) As Boolean
            <DispId(149)> Function MyGetParent(ByVal hwndTarget As IntPtr) As IntPtr
            ''' <summary>
            ''' wParam and lParam are IntPtr, so the same declaration carries pointer-sized values
            ''' on both 32-bit and 64-bit processes.
            ''' </summary>
            <DispId(150)> Function PostMessage(ByVal hwndTarget As IntPtr, ByVal venmWndMsg As genmWndMsg, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Boolean
            ''' <summary>
            ''' The owner handle is an Integer, as in the two file dialog methods below. The chosen
            ''' folder returns through the ByRef string, and the Boolean is the result.
            ''' </summary>
            <DispId(151)> Function PromptForFolderPath(ByVal intOwnerHandle As Integer, ByVal strStartingFolderPath As String, ByVal strInstruction As String, ByRef strSelectedFolderPath As String) As Boolean
            <DispId(152)> Function PromptForHexWindowHandle() As IntPtr
            ''' <summary>
            ''' Two filter indexes coexist: intPrefsFilterIndex is a ByVal input, and
            ''' intFileFilterIndex is an optional ByRef that can return a value. Both default to 1.
            ''' The default file name is ByRef as well.
            ''' </summary>
            <DispId(153)> Function PromptForOpenFileName(ByVal intOwnerHandle As Integer, ByVal strDlgBoxTitle As String, ByVal strInitialDirectory As String, ByVal strFileFilter As String, ByRef strReturnedFullPath As String, Optional ByVal strGuaranteedFileExt As String = "", Optional ByVal blnCheckFileExists As Boolean = True, Optional ByVal blnCheckPathExists As Boolean = True, Optional ByVal intPrefsFilterIndex As Integer = 1, Optional ByRef intFileFilterIndex As Integer = 1, Optional ByRef strDefaultFileName As String = "") As Boolean
            ''' <summary>
            ''' Unlike the open dialog above, blnCheckFileExists defaults to False here, and the
            ''' initial file name is a ByVal input rather than ByRef.
            ''' </summary>
            <DispId(154)> Function PromptForSaveFileName(ByVal intOwnerHandle As Integer, ByVal strDlgBoxTitle As String, ByVal strInitialDirectory As String, ByVal strFileFilter As String, ByRef strReturnedFileName As String, Optional ByVal strGuaranteedFileExt As String = "", Optional ByVal blnCheckFileExists As Boolean = False, Optional ByVal blnCheckPathExists As Boolean = True, Optional ByVal strInitialFileName As String = "") As Boolean
            <DispId(155)> Function QuoteWrap(ByVal strIn As String, Optional ByVal blnForceWrap As Boolean = True) As String
            <DispId(156)> Function RegExpIsMatch(ByVal strPattern As String, ByVal strTestString As String, Optional blnIgnoreCase As Boolean = False) As Boolean
            <DispId(157)> Function RegExpReplace(ByVal strPattern As String, ByVal strSourceString As String, ByVal strReplacementString As String) As String
            <DispId(158)> Function RegisterWndMsg(ByVal strCustomMessage As String) As UInteger
            <DispId(159)> Function RemoveChar(ByVal strSource As String, ByVal strRemove As String) As String
            <DispId(160)> Function RemoveSpaces(ByVal strSource As String) As String
            <DispId(161)> Function RenameFile(ByVal strFilePath As String, ByVal strNewFileName As String) As Boolean
            <DispId(162)> Function RenameVirtualDirectoryFile(ByVal strFileToRename As String, Optional VirtualDirectoryExists As Boolean = False) As Boolean
            <DispId(163)> Function RoundUp(ByVal dblValue As Double, ByVal dblRoundIncrement As Double) As Double
            <DispId(164)> Function SelectObject(ByVal hDC As System.IntPtr, ByVal hgdiobj As IntPtr) As IntPtr
            <DispId(165)> Function SetCursorPos(ByVal intScreenX As Integer, ByVal intScreenY As Integer) As Boolean
            <DispId(166)> Function SetFocus(ByVal hwndTarget As IntPtr) As IntPtr
            <DispId(167)> Function SetForegroundWindow(ByVal hwndTarget As IntPtr) As Boolean
            <DispId(168)> Function SetWindowPos(ByVal hwndTarget As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal intLeft As Integer, ByVal intTop As Integer, ByVal intWidth As Integer, ByVal intHeight As Integer, venmSetWindowPos As FenreBex.genmSetWindowPos) As Boolean
            <DispId(169)> Function ShowWindow(ByVal hwndTarget As IntPtr, ByVal venmShowWindow As genmShowWindow) As Boolean
            <DispId(170)> Function ShowWindowAsync(ByVal hwndTarget As IntPtr, ByVal venmShowWindow As genmShowWindow) As Boolean
            <DispId(171)> Function StartFoxtrot64Exe(Optional ByVal strDirectory As String = "", Optional ByVal strArguments As String = "") As Boolean
            ''' <summary>
            ''' shrtReturnCode is a ByRef Short, so a code returns to the caller alongside the
            ''' Boolean.
            ''' </summary>
            <DispId(172)> Function StartMsgHook_64Bit(ByVal blnStartMsgHook As Boolean, ByRef shrtReturnCode As Short) As Boolean 'THIS FUNCTION SHOULD ALWAYS BE CALLED IN A NONBLOCKING MANNER SO THE MAIN PROGRAM EXECUTION IS NOT INTERPERTED.
            <DispId(173)> Function StartProcess(ByVal strProcessName As String) As Boolean
            <DispId(174)> Function strBool(ByVal strNBool As String) As Boolean
            <DispId(175)> Function StripNulls(ByVal strStringToStrip As String) As String
            <DispId(176)> Function StrToHexStr(ByVal strInt As String) As String
            ''' <summary>
            ''' Three SaveScreenshot overloads share this name, one per capture target: a window
            ''' handle here, raw x/y/width/height next, and a RECT last. They take identical
            ''' optional tails with identical defaults. Type library export gives overloads
            ''' decorated names, so late-bound COM clients reach each one by its own DispId (177,
            ''' 178, 179) rather than by overload resolution.
            ''' </summary>
            <DispId(177)> Function SaveScreenshot(ByVal hwndTarget As IntPtr, ByVal strFullFilePath As String, ByVal venmImageFormat As genmScreenshotFileFormat, Optional ByVal blnAddNoteSection As Boolean = False, Optional strNotes As String = "", Optional intResizeScale As Integer = 100, Optional ByVal blnAddWatermark As Boolean = False, Optional ByVal strWatermarkText As String = "", Optional ByVal venmWatermarkFontColor As genmScreenshotWatermarkFontColor = genmScreenshotWatermarkFontColor.cRed, Optional ByVal strWatermarkFontName As String = "Verdana", Optional ByVal intWatermarkFontSize As Integer = 26, Optional ByVal intWatermarkVisibility As Integer = 18, Optional ByVal intWatermarkRotation As Integer = -7, Optional ByVal blnConvertToGrayscale As Boolean = False, Optional ByVal intDelayMilliseconds As Integer = 0, Optional ByVal blnOpenInImageViewer As Boolean = False, Optional ByRef objImageVeiwerBitmap As Bitmap = Nothing) As Boolean
            ''' <summary>
            ''' The optional tail matches the first overload, except that its last parameter is
            ''' spelled objImageViewerBitmap. Named-argument callers must use each overload's own
            ''' parameter names.
            ''' </summary>
            <DispId(178)> Function SaveScreenshot(ByVal intScreenX As Integer, ByVal intScreenY As Integer, ByVal intWidth As Integer, ByVal intHeight As Integer, ByVal strFullFilePath As String, ByVal venmImageFormat As genmScreenshotFileFormat, Optional ByVal blnAddNoteSection As Boolean = False, Optional strNotes As String = "", Optional intResizeScale As Integer = 100, Optional ByVal blnAddWatermark As Boolean = False, Optional ByVal strWatermarkText As String = "", Optional ByVal venmWatermarkFontColor As genmScreenshotWatermarkFontColor = genmScreenshotWatermarkFontColor.cRed, Optional ByVal strWatermarkFontName As String = "Verdana", Optional ByVal intWatermarkFontSize As Integer = 26, Optional ByVal intWatermarkVisibility As Integer = 18, Optional ByVal intWatermarkRotation As Integer = -7, Optional ByVal blnConvertToGrayscale As Boolean = False, Optional ByVal intDelayMilliseconds As Integer = 0, Optional ByVal blnOpenInImageViewer As Boolean = False, Optional ByRef objImageViewerBitmap As Bitmap = Nothing) As Boolean
            ''' <summary>
            ''' The target is a modAPI_Windows.RECT passed ByVal. The defaults match the other two
            ''' overloads: scale 100, font size 26, visibility 18, rotation -7, delay 0, and
            ''' watermark color cRed.
            ''' </summary>
            <DispId(179)> Function SaveScreenshot(objTargetScreenRect As modAPI_Windows.RECT, ByVal strFullFilePath As String, ByVal venmImageFormat As genmScreenshotFileFormat, Optional ByVal blnAddNoteSection As Boolean = False, Optional strNotes As String = "", Optional intResizeScale As Integer = 100, Optional ByVal blnAddWatermark As Boolean = False, Optional ByVal strWatermarkText As String = "", Optional ByVal venmWatermarkFontColor As genmScreenshotWatermarkFontColor = genmScreenshotWatermarkFontColor.cRed, Optional ByVal strWatermarkFontName As String = "Verdana", Optional ByVal intWatermarkFontSize As Integer = 26, Optional ByVal intWatermarkVisibility As Integer = 18, Optional ByVal intWatermarkRotation As Integer = -7, Optional ByVal blnConvertToGrayscale As Boolean = False, Optional ByVal intDelayMilliseconds As Integer = 0, Optional ByVal blnOpenInImageViewer As Boolean = False, Optional ByRef objImageViewerBitmap As Bitmap = Nothing) As Boolean
            <DispId(180)> Function SecureLogonIsEnabled() As Boolean
            <DispId(181)> Function SubKeyExists(ByVal strKey As String, Optional ByVal RemoteBaseKey As RegistryHive = RegistryHive.LocalMachine) As Boolean
            <DispId(182)> Function TaskbarButtonDoDefaultAction(ByVal hwndTaskbarHandle As IntPtr, ByVal intMouseXCoord As Integer, ByVal intMouseYCoord As Integer) As Boolean
            <DispId(183)> Function ToggleCredentialProvider(ByVal blnDisabled As Boolean) As Boolean
            <DispId(184)> Function ToggleSecureLogon(ByVal blnEnable As Boolean) As Boolean
            ''' <summary>
            ''' Returns an Integer rather than a Boolean. The duplicates mode is required here,
            ''' whereas ZipFile and ZipDirectory default theirs.
            ''' </summary>
            <DispId(185)> Function UnzipAllFiles(ByVal strZipFile As String, ByVal strExportPath As String, ByVal enmDuplicates As genmZipDuplicatesMode) As Integer
            ''' <summary>
            ''' The optional ByRef strSQLError returns the failure text, which callers can read only
            ''' if they pass a variable.
            ''' </summary>
            <DispId(186)> Function ValidateDSN(ByVal strDSN As String, Optional ByRef strSQLError As String = "") As Boolean
            ''' <summary>
            ''' Returns the resulting path as a String, and blnPathChanged is a required ByRef that
            ''' tells the caller whether that path differs from the input. strSelectedItem defaults
            ''' to the label "Script Project path".
            ''' </summary>
            <DispId(187)> Function ValidateFilePath(ByVal strPath As String, ByRef blnPathChanged As Boolean, Optional ByVal strSelectedItem As String = "Script Project path", Optional ByVal blnPromptForOverwrite As Boolean = True, Optional ByVal strError As String = "") As String
            <DispId(188)> Function WritePrivateProfileString(ByVal strSection As String, ByVal strKey As String, ByVal strValue As String, ByVal strFullIniFilePath As String) As Boolean
            ''' <summary>
            ''' The two required Booleans are separate settings: one chooses append versus
            ''' overwrite, the other whether a newline goes first when appending.
            ''' </summary>
            <DispId(189)> Function WriteStringToTextFile(ByVal strFullPathToTextFile As String, ByVal strOutput As String, ByVal blnAppend As Boolean, ByVal blnWriteNewLineBeforeAppend As Boolean) As Boolean
            ''' <summary>
            ''' ZipFile and ZipDirectory share defaults: no overwrite, and duplicates handled with
            ''' ceOverwriteOlderZipItem. Both return an Integer.
            ''' </summary>
            <DispId(190)> Function ZipFile(ByVal strZipFilepath As String, ByVal strFilepath As String, Optional ByVal blnOverwrite As Boolean = False, Optional ByVal venmDuplicates As genmZipDuplicatesMode = genmZipDuplicatesMode.ceOverwriteOlderZipItem) As Integer
            <DispId(191)> Function ZipDirectory(ByVal strZipFilepath As String, ByVal strDirectory As String, Optional ByVal blnOverwrite As Boolean = False, Optional ByVal venmDuplicates As genmZipDuplicatesMode = genmZipDuplicatesMode.ceOverwriteOlderZipItem) As Integer
            ''' <summary>
            ''' blnEncloseInDoubleQuotes is required, so callers always decide whether the returned
            ''' path comes wrapped in quotes.
            ''' </summary>
            <DispId(192)> Function GetExistingFilePath(ByVal strFileName As String, ByVal strStartingSearchDirectory As String, ByVal blnEncloseInDoubleQuotes As Boolean) As String
        End Interface

#End Region


#Region "Constructor/Destructor Section."

#End Region

    End Class

End Namespace
