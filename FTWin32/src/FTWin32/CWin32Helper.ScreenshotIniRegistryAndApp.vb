Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports Microsoft.Win32
Imports FenreBex
Imports GalvoTra

Namespace FTWin32

    ''' <summary>
    ''' The members that the _CWin32Helper interface declares and that no other file implements, and
    ''' the members that the callers of CWin32Helper name.
    ''' </summary>
    Partial Public Class CWin32Helper

        ''' <summary>
        ''' The C# Windows API layer behind every *_API call of this class; created in New().
        ''' </summary>
        Private mobjFenreBex As CWin32APIHelper

        Private Const mstrCREDENTIAL_PROVIDER_KEY As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Authentication\Credential Providers\{1F78FD39-692A-46af-B6F6-162E1318A3CA}"
        Private Const mstrWINLOGON_KEY As String = "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon"

#Region "Screenshot"

        ''' <summary>
        ''' Captures the screen inside objTargetScreenRect, then applies in this order the resize,
        ''' grayscale, watermark and note section, and saves the image to strFullFilePath in the given
        ''' format. With blnOpenInImageViewer the finished bitmap is also handed back in
        ''' objImageViewerBitmap. An empty rectangle returns False.
        ''' </summary>
        Public Function SaveScreenshot(ByVal objTargetScreenRect As modAPI_Windows.RECT, ByVal strFullFilePath As String, ByVal venmImageFormat As GalvoTra.genmScreenshotFileFormat, Optional ByVal blnAddNoteSection As Boolean = False, Optional ByVal strNotes As String = "", Optional ByVal intResizeScale As Integer = 100, Optional ByVal blnAddWatermark As Boolean = False, Optional ByVal strWatermarkText As String = "", Optional ByVal venmWatermarkFontColor As GalvoTra.genmScreenshotWatermarkFontColor = mvenmDEFAULT_WATERMARK_FONT_COLOR, Optional ByVal strWatermarkFontName As String = mstrDEFAULT_WATERMARK_FONT_NAME, Optional ByVal intWatermarkFontSize As Integer = mintDEFAULT_WATERMARK_FONT_SIZE, Optional ByVal intWatermarkVisibility As Integer = mintDEFAULT_WATERMARK_VISIBILITY, Optional ByVal intWatermarkRotation As Integer = mintDEFAULT_WATERMARK_FONT_ROTATION, Optional ByVal blnConvertToGrayscale As Boolean = False, Optional ByVal intDelayMilliseconds As Integer = 0, Optional ByVal blnOpenInImageViewer As Boolean = False, Optional ByRef objImageViewerBitmap As System.Drawing.Bitmap = Nothing) As Boolean
            Dim blnResult As Boolean = False
            Dim intWidth As Integer = objTargetScreenRect.Right - objTargetScreenRect.Left
            Dim intHeight As Integer = objTargetScreenRect.Bottom - objTargetScreenRect.Top
            Dim bmpShot As Bitmap = Nothing
            Dim objFormat As ImageFormat

            On Error GoTo ErrorHandler

            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Capture (L,T,W,H) = (" & objTargetScreenRect.Left & "," & objTargetScreenRect.Top & "," & intWidth & "," & intHeight & ") -> '" & strFullFilePath & "'", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
            End If

            If intWidth <= 0 Or intHeight <= 0 Then GoTo ExitHandler

            If intDelayMilliseconds > 0 Then System.Threading.Thread.Sleep(intDelayMilliseconds)

            bmpShot = New Bitmap(intWidth, intHeight, PixelFormat.Format24bppRgb)
            Using gfxShot As Graphics = Graphics.FromImage(bmpShot)
                gfxShot.CopyFromScreen(objTargetScreenRect.Left, objTargetScreenRect.Top, 0, 0, New Size(intWidth, intHeight), CopyPixelOperation.SourceCopy)
            End Using

            ' The scale is a percentage of the captured size.
            If intResizeScale > 0 And intResizeScale <> 100 Then
                bmpShot = New Bitmap(bmpShot, Math.Max(1, intWidth * intResizeScale \ 100), Math.Max(1, intHeight * intResizeScale \ 100))
            End If

            If blnConvertToGrayscale Then Call ConvertToGrayscale(bmpShot)

            If blnAddWatermark And strWatermarkText <> "" Then
                Call DrawWatermark(bmpShot, strWatermarkText, venmWatermarkFontColor, strWatermarkFontName, intWatermarkFontSize, intWatermarkVisibility, intWatermarkRotation)
            End If

            If blnAddNoteSection Then Call DrawLabel(bmpShot, strNotes)

            If strFullFilePath <> "" Then
                Select Case venmImageFormat
                    Case GalvoTra.genmScreenshotFileFormat.BMP : objFormat = ImageFormat.Bmp
                    Case GalvoTra.genmScreenshotFileFormat.JPEG : objFormat = ImageFormat.Jpeg
                    Case GalvoTra.genmScreenshotFileFormat.GIF : objFormat = ImageFormat.Gif
                    Case GalvoTra.genmScreenshotFileFormat.TIFF : objFormat = ImageFormat.Tiff
                    Case Else : objFormat = ImageFormat.Png ' GDI+ has no WMF encoder; it writes PNG.
                End Select
                bmpShot.Save(strFullFilePath, objFormat)
            End If

            If blnOpenInImageViewer Then objImageViewerBitmap = bmpShot

            blnResult = True

ExitHandler:
            On Error Resume Next
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Returning " & blnResult.ToString(), 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
            End If
            Return blnResult

ErrorHandler:
            Dim intErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, GalvoTra.genmTraceLineColor.Red)
            End If
            blnResult = False
            Resume ExitHandler
        End Function

        ''' <summary>
        ''' Draws strText across the middle of the bitmap, turned by intRotation degrees, in the given
        ''' color with intVisibility percent opacity.
        ''' </summary>
        Private Sub DrawWatermark(ByRef bmpTarget As Bitmap, ByVal strText As String, ByVal venmFontColor As GalvoTra.genmScreenshotWatermarkFontColor, ByVal strFontName As String, ByVal intFontSize As Integer, ByVal intVisibility As Integer, ByVal intRotation As Integer)
            Dim objColor As Color

            Select Case venmFontColor
                Case GalvoTra.genmScreenshotWatermarkFontColor.White : objColor = Color.White
                Case GalvoTra.genmScreenshotWatermarkFontColor.Red : objColor = Color.Red
                Case GalvoTra.genmScreenshotWatermarkFontColor.Blue : objColor = Color.Blue
                Case GalvoTra.genmScreenshotWatermarkFontColor.Green : objColor = Color.Green
                Case GalvoTra.genmScreenshotWatermarkFontColor.Orange : objColor = Color.Orange
                Case Else : objColor = Color.Black
            End Select

            Using gfxMark As Graphics = Graphics.FromImage(bmpTarget),
                  fntMark As New Font(strFontName, intFontSize, FontStyle.Bold),
                  brsMark As New SolidBrush(Color.FromArgb(Math.Max(0, Math.Min(100, intVisibility)) * 255 \ 100, objColor))
                Dim sizText As SizeF = gfxMark.MeasureString(strText, fntMark)
                gfxMark.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                gfxMark.TranslateTransform(bmpTarget.Width / 2.0F, bmpTarget.Height / 2.0F)
                gfxMark.RotateTransform(intRotation)
                gfxMark.DrawString(strText, fntMark, brsMark, -sizText.Width / 2, -sizText.Height / 2)
            End Using
        End Sub

#End Region

#Region "INI files, zip files and paths"

        ''' <summary>
        ''' Writes strValue under [strSection] strKey of the INI file, creating the file when needed.
        ''' Returns False for an empty path, section or key, as GetPrivateProfileString does.
        ''' </summary>
        Public Overloads Function WritePrivateProfileString(ByVal strSection As String, ByVal strKey As String, ByVal strValue As String, ByVal strFullIniFilePath As String) As Boolean
            On Error GoTo ErrorHandler

            WritePrivateProfileString = False

            If strFullIniFilePath = "" Or strSection = "" Or strKey = "" Then Exit Function

            WritePrivateProfileString = mobjFenreBex.WritePrivateProfileStr(strSection, strKey, strValue, strFullIniFilePath)
            Exit Function

ErrorHandler:
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End Function

        ''' <summary>
        ''' Extracts every entry of strZipFile below strExportPath and returns FenreBex's result code
        ''' (0 on success).
        ''' </summary>
        Public Function UnzipAllFiles(ByVal strZipFile As String, ByVal strExportPath As String, ByVal enmDuplicates As genmZipDuplicatesMode) As Integer
            On Error GoTo ErrorHandler

            UnzipAllFiles = mobjFenreBex.UnzipAllFiles(strZipFile, strExportPath, enmDuplicates)
            Exit Function

ErrorHandler:
            UnzipAllFiles = -1
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End Function

        ''' <summary>
        ''' Returns strPath when it is a valid full path in an existing folder. Otherwise the user
        ''' picks the file in a save dialog: the chosen path is returned and blnPathChanged set; a
        ''' cancelled dialog returns strPath unchanged. strError, when given, heads the dialog title.
        ''' </summary>
        Public Function ValidateFilePath(ByVal strPath As String, ByRef blnPathChanged As Boolean, Optional ByVal strSelectedItem As String = "Script Project path", Optional ByVal blnPromptForOverwrite As Boolean = True, Optional ByVal strError As String = "") As String
            Dim strDirectory As String = ""
            Dim strFileName As String = ""
            Dim strFileExt As String = ""

            On Error GoTo ErrorHandler

            blnPathChanged = False
            ValidateFilePath = strPath

            If IsValidFullPath(strPath) Then Exit Function

            Call GetPathElements(strPath, strDirectory, strFileName, strFileExt, "", False)

            Using dlgSave As New SaveFileDialog
                dlgSave.Title = IIf(strError <> "", strError & " - ", "") & "Select the " & strSelectedItem
                dlgSave.FileName = strFileName & strFileExt
                dlgSave.DefaultExt = strFileExt
                dlgSave.OverwritePrompt = blnPromptForOverwrite
                If DirectoryExists(strDirectory) Then dlgSave.InitialDirectory = strDirectory
                If dlgSave.ShowDialog() = DialogResult.OK AndAlso dlgSave.FileName <> "" Then
                    ValidateFilePath = dlgSave.FileName
                    blnPathChanged = True
                End If
            End Using
            Exit Function

ErrorHandler:
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End Function

        ''' <summary>
        ''' Returns the folder that a CSIDL number names (Environment.SpecialFolder uses the same
        ''' numbers); hOwnerWnd only owned the dialogs of the shell call and is not needed here.
        ''' </summary>
        Public Function GetSpecialFolderPath_WinAPI(ByVal intCSIDL As genmCSIDL, Optional ByVal hOwnerWnd As Integer = 100) As String
            On Error GoTo ErrorHandler

            GetSpecialFolderPath_WinAPI = System.Environment.GetFolderPath(CType(intCSIDL, System.Environment.SpecialFolder))
            Exit Function

ErrorHandler:
            GetSpecialFolderPath_WinAPI = ""
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End Function

#End Region

#Region "Registry, ODBC and logon"

        ''' <summary>
        ''' True when SubKey exists under RootHive: on a 64-bit OS in the 64-bit registry view, as
        ''' Create64BitSubKey and Delete64BitSubKey work.
        ''' </summary>
        Public Function SubKeyExists(ByVal SubKey As String, Optional ByVal RootHive As RegistryHive = RegistryHive.LocalMachine) As Boolean
            Dim objKey As RegistryKey = Nothing

            On Error GoTo ErrorHandler

            SubKeyExists = False

            If GetOperatingSystemBitness() = genmOperatingSystemBitness.Bit64 Then
                SubKeyExists = mobjFenreBex.SubKeyExists64Bit(SubKey, RootHive)
            Else
                objKey = RegistryKey.OpenBaseKey(RootHive, RegistryView.Default).OpenSubKey(SubKey, False)
                SubKeyExists = objKey IsNot Nothing
                If objKey IsNot Nothing Then objKey.Close()
            End If
            Exit Function

ErrorHandler:
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End Function

        ''' <summary>
        ''' True when the ODBC data source strDSN can be opened; otherwise strSQLError tells why.
        ''' </summary>
        Public Function ValidateDSN(ByVal strDSN As String, Optional ByRef strSQLError As String = "") As Boolean
            On Error GoTo ErrorHandler

            ValidateDSN = False
            If strDSN = "" Then Exit Function

            ValidateDSN = mobjFenreBex.ValidateDSN(strDSN, strSQLError)
            Exit Function

ErrorHandler:
            strSQLError = Err.Description
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End Function

        ''' <summary>
        ''' Secure logon means Ctrl+Alt+Del is required: Winlogon's DisableCAD is 0.
        ''' </summary>
        Public Function SecureLogonIsEnabled() As Boolean
            Dim objKey As RegistryKey = Nothing

            On Error GoTo ErrorHandler

            SecureLogonIsEnabled = False
            objKey = Registry.LocalMachine.OpenSubKey(mstrWINLOGON_KEY, False)
            If objKey IsNot Nothing Then
                SecureLogonIsEnabled = (CInt(objKey.GetValue("DisableCAD", 1)) = 0)
                objKey.Close()
            End If
            Exit Function

ErrorHandler:
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End Function

        ''' <summary>
        ''' Sets Winlogon's DisableCAD to 0 (enable) or 1 (disable); True when written.
        ''' </summary>
        Public Function ToggleSecureLogon(ByVal blnEnable As Boolean) As Boolean
            Dim objKey As RegistryKey = Nothing

            On Error GoTo ErrorHandler

            ToggleSecureLogon = False
            objKey = Registry.LocalMachine.CreateSubKey(mstrWINLOGON_KEY)
            objKey.SetValue("DisableCAD", IIf(blnEnable, 0, 1), RegistryValueKind.DWord)
            objKey.Close()
            ToggleSecureLogon = True
            Exit Function

ErrorHandler:
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End Function

        ''' <summary>
        ''' Sets the Disabled value of the registered Foxtrot credential provider; False when the
        ''' provider is not registered or the value cannot be written.
        ''' </summary>
        Public Function ToggleCredentialProvider(ByVal blnDisabled As Boolean) As Boolean
            Dim objKey As RegistryKey = Nothing

            On Error GoTo ErrorHandler

            ToggleCredentialProvider = False
            objKey = Registry.LocalMachine.OpenSubKey(mstrCREDENTIAL_PROVIDER_KEY, True)
            If objKey Is Nothing Then Exit Function
            objKey.SetValue("Disabled", IIf(blnDisabled, 1, 0), RegistryValueKind.DWord)
            objKey.Close()
            ToggleCredentialProvider = True
            Exit Function

ErrorHandler:
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End Function

#End Region

#Region "Windows and the running application"

        ''' <summary>
        ''' Runs the default action (a click) of the taskbar button under the given mouse position.
        ''' </summary>
        Public Function TaskbarButtonDoDefaultAction(ByVal hwndTaskbarHandle As IntPtr, ByVal intMouseXCoord As Integer, ByVal intMouseYCoord As Integer) As Boolean
            On Error GoTo ErrorHandler

            TaskbarButtonDoDefaultAction = False
            If hwndTaskbarHandle = IntPtr.Zero Then Exit Function

            TaskbarButtonDoDefaultAction = mobjFenreBex.TaskbarButtonDoDefaultAction(hwndTaskbarHandle, intMouseXCoord, intMouseYCoord)
            Exit Function

ErrorHandler:
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End Function

        ''' <summary>
        ''' Sets the caption of the window.
        ''' </summary>
        Public Function SetWindowText(ByVal hwndTarget As IntPtr, ByVal strText As String) As Boolean
            On Error GoTo ErrorHandler

            SetWindowText = modAPI_Windows.SetWindowText(hwndTarget, strText)
            Exit Function

ErrorHandler:
            SetWindowText = False
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End Function

        ''' <summary>
        ''' Returns the id of the process that owns the window; False when there is none.
        ''' </summary>
        Public Function GetAppProcessID(ByVal hwndApp As IntPtr, ByRef uintProcessID As UInteger) As Boolean
            On Error GoTo ErrorHandler

            uintProcessID = 0
            Call mobjFenreBex.GetWindowThreadProcessId_API(hwndApp, uintProcessID)
            GetAppProcessID = (uintProcessID <> 0)
            Exit Function

ErrorHandler:
            GetAppProcessID = False
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End Function

        ''' <summary>
        ''' The product version of the running program (not of this library, see ProductVersion).
        ''' </summary>
        Public Function GetApplicationVersion() As String
            Return System.Windows.Forms.Application.ProductVersion
        End Function

        ''' <summary>
        ''' Opens strURL in the default browser; False when no browser could be started.
        ''' </summary>
        Public Function Navigate(ByVal hwndOwner As IntPtr, ByVal strURL As String) As Boolean
            On Error GoTo ErrorHandler

            Dim objStartInfo As New ProcessStartInfo(strURL)
            objStartInfo.UseShellExecute = True
            Dim objProcess As Process = Process.Start(objStartInfo)
            If objProcess IsNot Nothing Then objProcess.Dispose()
            Navigate = True
            Exit Function

ErrorHandler:
            Navigate = False
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End Function

        ''' <summary>
        ''' Puts the system double-click time back to the user's own setting (Control Panel\Mouse
        ''' DoubleClickSpeed, 500 ms when unset), undoing any change made while automating.
        ''' </summary>
        Public Function RestoreDoubleClickSpeed() As Boolean
            On Error GoTo ErrorHandler

            Dim strSpeed As String = CStr(Registry.GetValue("HKEY_CURRENT_USER\Control Panel\Mouse", "DoubleClickSpeed", "500"))
            If Not IsNumeric(strSpeed) Then strSpeed = "500"
            RestoreDoubleClickSpeed = modAPI_Windows.SetDoubleClickTime(CUInt(strSpeed))
            Exit Function

ErrorHandler:
            RestoreDoubleClickSpeed = False
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End Function

        ''' <summary>
        ''' Tells the trace that the program runs as its own EXE (not hosted by another program);
        ''' returns True when the entry assembly is an .exe.
        ''' </summary>
        Public Function RunningAsEXE() As Boolean
            Dim objEntry As System.Reflection.Assembly = System.Reflection.Assembly.GetEntryAssembly()

            RunningAsEXE = objEntry IsNot Nothing AndAlso objEntry.Location.EndsWith(".exe", StringComparison.OrdinalIgnoreCase)
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Running as EXE = " & RunningAsEXE.ToString() & IIf(objEntry IsNot Nothing, " -> " & objEntry.Location, ""), 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
            End If
        End Function

#End Region

    End Class

End Namespace
