Option Strict Off
Option Explicit On

Imports System.Reflection
Imports System.Runtime.InteropServices
Imports EvlaRo
Imports GalvoTra
Imports JalriRel
Imports FTScriptProject
Imports FTWin32
Imports FTSendInput
Imports MeltaRia

''' <summary>
''' The targets of a session (FOXTarget.CTarget): one object per technology that executes actions,
''' created here and joined to the session's services and to the project's connections. The main
''' program reaches them as Session.Target.Target_Browser, Target_FTP, Target_Images, ...
''' </summary>
<ComClass()>
Partial Public Class CTarget
    Implements IDisposable

#Region "Private Declarations"

    Private mobjDiagnostics As CDiag
    Private mobjRunSettings As CRunSettings
    Private mobjSessionSettings As CSessionSettings
    Private mobjCurrentUser As CUser
    Private mobjScriptProject As CScriptProject
    Private mobjStack As CStack
    Private mobjActionDefs As CActionDefs
    Private mobjDataEng As CEngine_Database
    Private mobjEngine_Tokens As CEngine_Tokens
    Private mobjAbort As CAbort

    ' The shared Win32 helpers every target is handed.
    Private mobjFTWin32 As CWin32Helper
    Private WithEvents mobjTargetHelper As CTarget_Helper
    Private mobjFTSendInput As CSendInput

    ' The targets.
    Private mobjThread_TargetBrowser As CThread_TargetBrowser
    Private WithEvents mobjTarget_Browser As CTarget_Browser
    Private WithEvents mobjTarget_Prompts As CTarget_Prompts
    Private mobjTarget_FTP As CTarget_FTP
    Private mobjTarget_Box As CTarget_Box
    Private mobjTarget_Images As QuaneRio.CTarget_Images
    Private WithEvents mobjTarget_PDF As ZallaVel.CPdfDocs
    Private WithEvents mobjTarget_Excel As ZenveRel.CExcelApps
    Private mobjTarget_HLLAPI As LansaVik.CTarget_Hllapi
    ' Technologies whose classes live in the main program; it fills these itself.
    Private mobjTarget_Slack As Object
    Private mobjTarget_SAP As Object

    Private mblnUseBasicTargeting As Boolean
    Private mblnDisposedValue As Boolean

    ' Win32 messages of the native combobox and listbox windows a page's SELECT elements use.
    Private Const CB_GETCURSEL As Integer = &H147
    Private Const CB_SETCURSEL As Integer = &H14E
    Private Const LB_SETCURSEL As Integer = &H186
    Private Const LB_GETCURSEL As Integer = &H188

    Private Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr

#End Region

#Region "Events"

    ''' <summary>A target's error message, passed on unchanged.</summary>
    Public Event FTError(ByVal strMsg As String, ByVal strMsgTitle As String, ByVal intErrNum As Integer, ByVal intFlags As Integer)
    ''' <summary>A target asks for the project to be aborted.</summary>
    Public Event FTAbortProject(ByVal blnAbortScript As Boolean, ByVal intErrCode As Integer)

#End Region

#Region "Constructors & destructors"

    Public Sub New()
        Me.New(Nothing)
    End Sub

    ''' <summary>objOwner is the session that holds this object (the targets need nothing of it).</summary>
    Public Sub New(ByVal objOwner As Object)
        MyBase.New()

        mobjFTWin32 = New CWin32Helper
        mobjTargetHelper = New CTarget_Helper
        mobjFTSendInput = New CSendInput

        ' The browser target lives on its own STA thread; wait for the worker to have made it.
        mobjThread_TargetBrowser = New CThread_TargetBrowser
        mobjThread_TargetBrowser.CreateTargetBrowserInNewThread()
        Dim dtEnd As Date = Now.AddSeconds(10)
        Do While mobjThread_TargetBrowser.TargetBrowser Is Nothing AndAlso Now < dtEnd
            Threading.Thread.Sleep(10)
        Loop
        mobjTarget_Browser = mobjThread_TargetBrowser.TargetBrowser
        With mobjTarget_Browser
            .FTWin32Helper = mobjFTWin32
            .TargetHelper = mobjTargetHelper
            .FTSendInput = mobjFTSendInput
        End With

        mobjTarget_Prompts = New CTarget_Prompts
        mobjTarget_FTP = New CTarget_FTP
        mobjTarget_Box = New CTarget_Box
        mobjTarget_Images = New QuaneRio.CTarget_Images
        mobjTarget_PDF = New ZallaVel.CPdfDocs
        mobjTarget_Excel = New ZenveRel.CExcelApps
        mobjTarget_HLLAPI = New LansaVik.CTarget_Hllapi
        mobjTarget_Browser.Target_Images = mobjTarget_Images
    End Sub

    Protected Overridable Sub Dispose(ByVal blnDisposing As Boolean)
        If mblnDisposedValue Then Exit Sub
        mblnDisposedValue = True
        On Error Resume Next
        ' Disposing the thread object disposes the browser target on its own thread.
        mobjThread_TargetBrowser.Dispose()
        mobjTarget_Browser = Nothing
        mobjThread_TargetBrowser = Nothing
        mobjTarget_Images.Dispose()
        mobjTarget_Images = Nothing
        mobjTarget_Prompts = Nothing
        mobjTarget_FTP = Nothing
        mobjTarget_Box = Nothing
        mobjTarget_PDF = Nothing
        mobjTarget_Excel = Nothing
        mobjTarget_HLLAPI = Nothing
        mobjTarget_Slack = Nothing
        mobjTarget_SAP = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region "Targets"

    Public ReadOnly Property Target_Browser() As CTarget_Browser
        Get
            Return mobjTarget_Browser
        End Get
    End Property

    Public ReadOnly Property Target_FTP() As CTarget_FTP
        Get
            Return mobjTarget_FTP
        End Get
    End Property

    Public ReadOnly Property Target_Prompts() As CTarget_Prompts
        Get
            Return mobjTarget_Prompts
        End Get
    End Property

    Public ReadOnly Property Target_Box() As CTarget_Box
        Get
            Return mobjTarget_Box
        End Get
    End Property

    Public ReadOnly Property Target_Images() As QuaneRio.CTarget_Images
        Get
            Return mobjTarget_Images
        End Get
    End Property

    ''' <summary>The open PDF documents (RefreshPdfDocs), joined to the project's PDF connections.</summary>
    Public ReadOnly Property Target_PDF() As ZallaVel.CPdfDocs
        Get
            Return mobjTarget_PDF
        End Get
    End Property

    ''' <summary>The running Excel applications (ExcelConnections, RefreshExcelAppsAndWorkbooks).</summary>
    Public ReadOnly Property Target_Excel() As ZenveRel.CExcelApps
        Get
            Return mobjTarget_Excel
        End Get
    End Property

    Public ReadOnly Property Target_HLLAPI() As LansaVik.CTarget_Hllapi
        Get
            Return mobjTarget_HLLAPI
        End Get
    End Property

    Public Property Target_Slack() As Object
        Get
            Return mobjTarget_Slack
        End Get
        Set(ByVal value As Object)
            mobjTarget_Slack = value
        End Set
    End Property

    Public Property Target_SAP() As Object
        Get
            Return mobjTarget_SAP
        End Get
        Set(ByVal value As Object)
            mobjTarget_SAP = value
        End Set
    End Property

    ''' <summary>Targeting without the technology-specific (SAP) inspection, toggled from the main menu.</summary>
    Public Property UseBasicTargeting() As Boolean
        Get
            Return mblnUseBasicTargeting
        End Get
        Set(ByVal value As Boolean)
            mblnUseBasicTargeting = value
        End Set
    End Property

#End Region

#Region "Session services handed to every target"

    Public Property Diagnostics() As CDiag
        Get
            Return mobjDiagnostics
        End Get
        Set(ByVal value As CDiag)
            mobjDiagnostics = value
            mobjFTWin32.Diagnostics = value
            mobjThread_TargetBrowser.Diagnostics = value
            mobjTarget_Prompts.Diagnostics = value
            mobjTarget_FTP.Diagnostics = value
            mobjTarget_Box.Diagnostics = value
            mobjTarget_Images.Diagnostics = value
            mobjTarget_PDF.Diagnostics = value
            mobjTarget_HLLAPI.Diagnostics = value
        End Set
    End Property

    Public Property RunSettings() As CRunSettings
        Get
            Return mobjRunSettings
        End Get
        Set(ByVal value As CRunSettings)
            mobjRunSettings = value
            mobjTarget_Browser.RunSettings = value
            mobjTarget_Prompts.RunSettings = value
            mobjTarget_FTP.RunSettings = value
            mobjTarget_Box.RunSettings = value
            mobjTarget_Images.RunSettings = value
        End Set
    End Property

    Public Property SessionSettings() As CSessionSettings
        Get
            Return mobjSessionSettings
        End Get
        Set(ByVal value As CSessionSettings)
            mobjSessionSettings = value
            mobjTarget_Browser.SessionSettings = value
        End Set
    End Property

    Public Property CurrentUser() As CUser
        Get
            Return mobjCurrentUser
        End Get
        Set(ByVal value As CUser)
            mobjCurrentUser = value
            mobjTarget_Browser.CurrentUser = value
        End Set
    End Property

    Public Property ActionDefs() As CActionDefs
        Get
            Return mobjActionDefs
        End Get
        Set(ByVal value As CActionDefs)
            mobjActionDefs = value
            mobjTarget_Browser.ActionDefs = value
            mobjTarget_Prompts.ActionDefs = value
        End Set
    End Property

    Public Property DataEng() As CEngine_Database
        Get
            Return mobjDataEng
        End Get
        Set(ByVal value As CEngine_Database)
            mobjDataEng = value
            mobjTarget_Browser.DataEng = value
        End Set
    End Property

    Public Property Engine_Tokens() As CEngine_Tokens
        Get
            Return mobjEngine_Tokens
        End Get
        Set(ByVal value As CEngine_Tokens)
            mobjEngine_Tokens = value
            mobjTarget_Browser.Engine_Tokens = value
        End Set
    End Property

    ''' <summary>Aborts the run when an action that must stop it fails.</summary>
    Public Property Abort() As CAbort
        Get
            Return mobjAbort
        End Get
        Set(ByVal value As CAbort)
            mobjAbort = value
            mobjTarget_Browser.Abort = value
        End Set
    End Property

    ''' <summary>The run's action stack (the current action to execute); the project's stack by default.</summary>
    Public Property Stack() As CStack
        Get
            Return mobjStack
        End Get
        Set(ByVal value As CStack)
            mobjStack = value
            mobjTarget_Browser.Stack = value
            mobjTarget_Prompts.Stack = value
        End Set
    End Property

    ''' <summary>
    ''' The open project. Its variables, lists and stack go to the targets, its FTP, Excel and PDF
    ''' connections are joined to the FTP target, the Excel applications and the PDF documents, and
    ''' its emulator connections are the HLLAPI target's.
    ''' </summary>
    Public Property ScriptProject() As CScriptProject
        Get
            Return mobjScriptProject
        End Get
        Set(ByVal value As CScriptProject)
            mobjScriptProject = value
            mobjTarget_Browser.ScriptProject = value
            If value Is Nothing Then Exit Property

            mobjTarget_Browser.Variables = value.Variables
            mobjTarget_Browser.LookupLists = value.LookupLists
            If value.Stack IsNot Nothing Then Me.Stack = value.Stack

            If value.FtpConnections IsNot Nothing Then
                ' The FTP target hands its Diagnostics and RunSettings on to the collection only
                ' in their setters, so they are set again after the collection.
                mobjTarget_FTP.FtpConnections = value.FtpConnections
                If mobjDiagnostics IsNot Nothing Then mobjTarget_FTP.Diagnostics = mobjDiagnostics
                If mobjRunSettings IsNot Nothing Then mobjTarget_FTP.RunSettings = mobjRunSettings
            End If
            If value.ExcelConnections IsNot Nothing Then
                mobjTarget_Excel.ExcelConnections = value.ExcelConnections
                value.ExcelConnections.ExcelApps = mobjTarget_Excel
            End If
            ' The project's emulator connections are the HLLAPI target's (it links them to the sessions).
            If value.TargetHllapi IsNot mobjTarget_HLLAPI Then value.TargetHllapi = mobjTarget_HLLAPI
            If value.PdfConnections IsNot Nothing Then
                mobjTarget_PDF.PdfConnections = value.PdfConnections
                value.PdfConnections.PdfDocs = mobjTarget_PDF
            End If
        End Set
    End Property

#End Region

#Region "Target events"

    Private Sub mobjTarget_Browser_FTError(ByVal strMsg As String, ByVal strMsgTitle As String, ByVal intErrNum As Integer, ByVal intFlags As Integer) Handles mobjTarget_Browser.FTError, mobjTarget_Prompts.FTError
        RaiseEvent FTError(strMsg, strMsgTitle, intErrNum, intFlags)
    End Sub

    Private Sub mobjTarget_Browser_FTAbortProject(ByVal blnAbortScript As Boolean, ByVal intErrCode As Integer) Handles mobjTarget_Browser.FTAbortProject, mobjTarget_Prompts.FTAbortProject
        RaiseEvent FTAbortProject(blnAbortScript, intErrCode)
    End Sub

    ''' <summary>
    ''' Takes a picture of the screen area objRect (else of the window hWndTarget) for the browser
    ''' target. objPreviewPicture gets it as an OLE picture, a PictureBox passed in shows it, and
    ''' objTargetRect is the area taken. With blnCheckTitleBar, blnIsClientArea tells whether the
    ''' point (intMouseX, intMouseY) lies in that area.
    ''' </summary>
    Private Sub mobjTarget_Browser_GetWinBMP(ByRef objPictureBox As Object, ByVal hWndTarget As IntPtr, ByRef objRect As CRect,
                                             ByRef objPreviewPicture As stdole.StdPicture, ByVal blnCheckTitleBar As Boolean,
                                             ByVal intMouseX As Integer, ByVal intMouseY As Integer, ByRef blnIsClientArea As Boolean,
                                             ByRef objTargetRect As CRect) Handles mobjTarget_Browser.GetWinBMP
        Dim rctArea As Rectangle
        Dim rctWindow As modAPI_Windows.RECT

        Try
            If objRect IsNot Nothing AndAlso objRect.Width > 0 AndAlso objRect.Height > 0 Then
                rctArea = Rectangle.FromLTRB(objRect.Left, objRect.Top, objRect.Right, objRect.Bottom)
            ElseIf hWndTarget <> IntPtr.Zero AndAlso mobjFTWin32.GetWindowScreenRect(hWndTarget, rctWindow) Then
                rctArea = Rectangle.FromLTRB(rctWindow.Left, rctWindow.Top, rctWindow.Right, rctWindow.Bottom)
            Else
                Exit Sub
            End If
            If rctArea.Width <= 0 OrElse rctArea.Height <= 0 Then Exit Sub

            Using objBitmap As New Bitmap(rctArea.Width, rctArea.Height)
                Using objGraphics As Graphics = Graphics.FromImage(objBitmap)
                    objGraphics.CopyFromScreen(rctArea.Location, Point.Empty, rctArea.Size)
                End Using
                objPreviewPicture = New CImageConverter().ImageToStdPicture(objBitmap)
                If TypeOf objPictureBox Is PictureBox Then CType(objPictureBox, PictureBox).Image = New Bitmap(objBitmap)
            End Using

            objTargetRect = New CRect
            objTargetRect.Left = rctArea.Left
            objTargetRect.Top = rctArea.Top
            objTargetRect.Right = rctArea.Right
            objTargetRect.Bottom = rctArea.Bottom
            blnIsClientArea = (Not blnCheckTitleBar) OrElse rctArea.Contains(intMouseX, intMouseY)

        Catch objException As Exception
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), Err.Number, objException.Message)
            End If
        End Try
    End Sub

    ''' <summary>Selects item intTargetItemIndex (0-based) of a native combobox window; blnReturn tells whether it is selected.</summary>
    Private Sub mobjTarget_Browser_ExecuteSelectItemCombobox(ByRef objAction As CAction, ByVal hWndTarget As IntPtr, ByVal intTargetItemIndex As Integer, ByRef blnReturn As Boolean) Handles mobjTarget_Browser.ExecuteSelectItemCombobox
        blnReturn = SelectWindowItem(hWndTarget, CB_SETCURSEL, CB_GETCURSEL, intTargetItemIndex)
    End Sub

    ''' <summary>Selects item intTargetItemIndex (0-based) of a native listbox window; blnReturn tells whether it is selected.</summary>
    Private Sub mobjTarget_Browser_ExecuteSelectItemListbox(ByRef objAction As CAction, ByVal hWndTarget As IntPtr, ByVal intTargetItemIndex As Integer, ByRef blnReturn As Boolean) Handles mobjTarget_Browser.ExecuteSelectItemListbox
        blnReturn = SelectWindowItem(hWndTarget, LB_SETCURSEL, LB_GETCURSEL, intTargetItemIndex)
    End Sub

    Private Function SelectWindowItem(ByVal hWndTarget As IntPtr, ByVal intSetMsg As Integer, ByVal intGetMsg As Integer, ByVal intItemIndex As Integer) As Boolean
        If hWndTarget = IntPtr.Zero OrElse intItemIndex < 0 Then Return False
        Try
            SendMessage(hWndTarget, intSetMsg, New IntPtr(intItemIndex), IntPtr.Zero)
            Return SendMessage(hWndTarget, intGetMsg, IntPtr.Zero, IntPtr.Zero).ToInt32() = intItemIndex
        Catch objException As Exception
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), Err.Number, objException.Message)
            End If
            Return False
        End Try
    End Function

#End Region

End Class
