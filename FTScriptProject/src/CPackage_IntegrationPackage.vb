''' <summary>
''' Holds the settings of one integration package (its buttons, about-box text and logo, system-tray
''' icon and deployment version) and exposes them to COM clients. A new instance gets an upper-case
''' GUID and defaults. The Diagnostics setter hands the same object down to the button collection
''' and the helper, and the Dirty setter hands its object to the button collection, so the parts
''' share one tracer and one change tracker. Copy pulls another package's values into this one, and
''' FindMatchingButton asks the helper to test a window handle against each button's target
''' application. HighlightButton raises the HighlightDeploymentButton event for listeners, and
''' errors in the methods are traced only when a Diagnostics object with tracing on is attached.
''' </summary>
<ComClass()>
Public Class CPackage_IntegrationPackage
    ''' <summary>
    ''' Created in the constructor and given no setter, so Copy and FindMatchingButton always work
    ''' on this one collection instance.
    ''' </summary>
    Private mobjPackageButtons As CPackage_Buttons
    Private mpicAboutBoxLogo As stdole.StdPicture
    Private mpicSysTrayCustomIcon As stdole.StdPicture
    Private mobjDiagnostics As EvlaRo.CDiag
    Private mobjPackage_Helper As CPackage_Helper
    ''' <summary>
    ''' Used only by FindMatchingButton, to reject handles that do not name a live window before any
    ''' button is tested.
    ''' </summary>
    Private mobjFTWin32 As FTWin32.CWin32Helper
    Private mstrGUID As String
    Private mobjDirty As JalriRel.CDirty

    ''' <summary>
    ''' Not set by the constructor, so it holds the enum's default value until assigned.
    ''' </summary>
    Private mvenmSysTrayPresetIcon As GalvoTra.genmPackagePresetIcons

    Private mblnAboutBoxLogoOnly As Boolean
    Private mstrAboutBoxLogoPath As String
    Private mstrAboutBoxTitle As String
    Private mstrAboutBoxText As String
    ''' <summary>
    ''' Stored apart from the StdPicture in AboutBoxLogo; nothing here derives one from the other,
    ''' and Copy carries both across.
    ''' </summary>
    Private mintAboutBoxLogoHandle As Integer
    Private mintSysTrayCustomIconHandle As Integer

    ''' <summary>
    ''' Starts at 1 in the constructor.
    ''' </summary>
    Private mintDeploymentVersion As Integer
    Private mstrDeploymentNotes As String

    ''' <summary>
    ''' Raised only from HighlightButton, which passes its two arguments through unchanged.
    ''' </summary>
    Public Event HighlightDeploymentButton(ByVal strButtonGUID As String, ByVal strButtonText As String)

    Public Property AboutBoxLogo As stdole.StdPicture
        Get
            AboutBoxLogo = mpicAboutBoxLogo
        End Get
        Set(value As stdole.StdPicture)
            mpicAboutBoxLogo = value
        End Set
    End Property
    Public Property AboutBoxLogoOnly As Boolean
        Get
            AboutBoxLogoOnly = mblnAboutBoxLogoOnly
        End Get
        Set(value As Boolean)
            mblnAboutBoxLogoOnly = value
        End Set
    End Property
    Public Property AboutBoxLogoHandle As Integer
        Get
            AboutBoxLogoHandle = mintAboutBoxLogoHandle
        End Get
        Set(value As Integer)
            mintAboutBoxLogoHandle = value
        End Set
    End Property
    Public Property AboutBoxLogoPath As String
        Get
            AboutBoxLogoPath = mstrAboutBoxLogoPath
        End Get
        Set(value As String)
            mstrAboutBoxLogoPath = value
        End Set
    End Property
    Public Property AboutBoxTitle As String
        Get
            AboutBoxTitle = mstrAboutBoxTitle
        End Get
        Set(value As String)
            mstrAboutBoxTitle = value
        End Set
    End Property
    Public Property AboutBoxText As String
        Get
            AboutBoxText = mstrAboutBoxText
        End Get
        Set(value As String)
            mstrAboutBoxText = value
        End Set
    End Property
    Public Property DeploymentNotes As String
        Get
            DeploymentNotes = mstrDeploymentNotes
        End Get
        Set(value As String)
            mstrDeploymentNotes = value
        End Set
    End Property
    Public Property DeploymentVersion As Integer
        Get
            DeploymentVersion = mintDeploymentVersion
        End Get
        Set(value As Integer)
            mintDeploymentVersion = value
        End Set
    End Property
    Public Property Diagnostics As EvlaRo.CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(value As EvlaRo.CDiag)
            mobjDiagnostics = value
            ' Needs both children to exist: if Package_Helper has been set to Nothing this line
            ' raises. A helper assigned later through Package_Helper gets no tracer unless
            ' Diagnostics is set again.
            mobjPackageButtons.Diagnostics = value
            mobjPackage_Helper.Diagnostics = value
        End Set
    End Property
    Public Property Dirty As JalriRel.CDirty
        Get
            Dirty = mobjDirty
        End Get
        Set(value As JalriRel.CDirty)
            mobjDirty = value
            ' Dirty goes to the button collection only; the helper is not given it.
            mobjPackageButtons.Dirty = mobjDirty
        End Set
    End Property
    Public Property GUID As String
        Get
            GUID = mstrGUID
        End Get
        Set(value As String)
            mstrGUID = value
        End Set
    End Property
    Public ReadOnly Property PackageButtons As CPackage_Buttons
        Get
            PackageButtons = mobjPackageButtons
        End Get
    End Property
    Public Property Package_Helper As CPackage_Helper
        Get
            Package_Helper = mobjPackage_Helper
        End Get
        Set(value As CPackage_Helper)
            ' Replacing the helper does not pass on the current Diagnostics, so set Diagnostics
            ' afterwards to reattach tracing.
            mobjPackage_Helper = value
        End Set
    End Property
    Public Property SysTrayCustomIcon As stdole.StdPicture
        Get
            SysTrayCustomIcon = mpicSysTrayCustomIcon
        End Get
        Set(value As stdole.StdPicture)
            mpicSysTrayCustomIcon = value
        End Set
    End Property
    Public Property SysTrayCustomIconHandle As Integer
        Get
            SysTrayCustomIconHandle = mintSysTrayCustomIconHandle
        End Get
        Set(value As Integer)
            mintSysTrayCustomIconHandle = value
        End Set
    End Property
    Public Property SysTrayPresetIcon As GalvoTra.genmPackagePresetIcons
        Get
            SysTrayPresetIcon = mvenmSysTrayPresetIcon
        End Get
        Set(value As GalvoTra.genmPackagePresetIcons)
            mvenmSysTrayPresetIcon = value
        End Set
    End Property
    Public Sub New()
        ' A failure while building the children is swallowed, and fields not yet assigned keep
        ' their type defaults.
        Try
            mobjPackageButtons = New CPackage_Buttons
            mobjPackage_Helper = New CPackage_Helper
            mobjFTWin32 = New FTWin32.CWin32Helper
            ' A new GUID rendered as upper-case hyphenated text, a 36-character string of hex
            ' digits and dashes.
            mstrGUID = System.Guid.NewGuid.ToString.ToUpper
            mblnAboutBoxLogoOnly = False
            mstrAboutBoxTitle = "About"
            mstrAboutBoxText = ""
            mstrDeploymentNotes = ""
            mintDeploymentVersion = 1
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Values flow from the argument into Me, so the argument is the source. It returns True when a
    ''' real source is given. If the caller passes Nothing, a fresh default package is built and
    ''' copied in, resetting Me to constructor values (version 1, title "About", empty text and
    ''' notes, logo-only False) while Me keeps its own GUID, and False is returned.
    ''' </summary>
    Public Function Copy(ByRef objIntegrationPackageToCopy As CPackage_IntegrationPackage) As Boolean
        On Error GoTo HandleError

        Dim blnWasNothing_IntegrationPackage As Boolean = False

        Copy = False
        If objIntegrationPackageToCopy Is Nothing Then
            objIntegrationPackageToCopy = New CPackage_IntegrationPackage
            blnWasNothing_IntegrationPackage = True
        End If

        ' Hands the source's button collection to this collection's Copy; how buttons are merged
        ' or replaced is decided there.
        Me.PackageButtons.Copy(objIntegrationPackageToCopy.PackageButtons)
        Me.DeploymentNotes = objIntegrationPackageToCopy.DeploymentNotes
        Me.DeploymentVersion = objIntegrationPackageToCopy.DeploymentVersion
        Me.AboutBoxLogo = objIntegrationPackageToCopy.AboutBoxLogo
        Me.AboutBoxLogoHandle = objIntegrationPackageToCopy.AboutBoxLogoHandle
        Me.AboutBoxLogoPath = objIntegrationPackageToCopy.AboutBoxLogoPath
        Me.AboutBoxLogoOnly = objIntegrationPackageToCopy.AboutBoxLogoOnly
        Me.AboutBoxText = objIntegrationPackageToCopy.AboutBoxText
        Me.AboutBoxTitle = objIntegrationPackageToCopy.AboutBoxTitle
        Me.SysTrayCustomIcon = objIntegrationPackageToCopy.SysTrayCustomIcon
        Me.SysTrayCustomIconHandle = objIntegrationPackageToCopy.SysTrayCustomIconHandle
        Me.SysTrayPresetIcon = objIntegrationPackageToCopy.SysTrayPresetIcon

        ' A reset from a temporary source reports False so the caller can tell it apart from a
        ' real copy.
        If blnWasNothing_IntegrationPackage Then
            Copy = False
        Else
            Copy = True
        End If

Err_Init:
        On Error Resume Next

        ' Runs on both the normal and error paths. It sets the ByRef argument back to Nothing so
        ' the caller's variable is still Nothing after a reset, as it was on entry.
        If blnWasNothing_IntegrationPackage Then
            If Not objIntegrationPackageToCopy Is Nothing Then
                objIntegrationPackageToCopy = Nothing
            End If
        End If

        Exit Function
HandleError:
        If Not Me.Diagnostics Is Nothing Then
            If Me.Diagnostics.IsTraceOn Then
                Me.Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'")
            End If
        End If
        ' A failure part way through returns False, but fields assigned before the failure keep
        ' their new values.
        Copy = False
        GoTo Err_Init
    End Function
    ''' <summary>
    ''' Returns the first button, in collection order, whose target info passes both helper tests
    ''' for the handle. It returns Nothing if the handle is zero, does not name a window, or matches
    ''' no button.
    ''' </summary>
    Public Function FindMatchingButton(ByVal hwndCandidate As IntPtr) As CPackage_Button
        On Error GoTo HandleError

        Dim objPackageButton As CPackage_Button

        FindMatchingButton = Nothing

        ' Or does not short-circuit, so IsWindow is called even for a zero handle; either
        ' condition leads to the empty branch and a Nothing result, with no trace entry.
        If hwndCandidate = IntPtr.Zero Or Not mobjFTWin32.IsWindow(hwndCandidate) Then

        Else
            With Me.Diagnostics
                If Not Me.Diagnostics Is Nothing Then
                    If .IsTraceOn Then
                        .AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Enter Funct -> FindMatchingButton(" & Hex(hwndCandidate.ToInt32) & ")")
                    End If
                End If

                For Each objPackageButton In Me.PackageButtons
                    ' A button matches only if the window is its target window and the window's
                    ' executable also matches the button's target exe.
                    If Me.Package_Helper.IsTargetWindow_PackageBtn(hwndCandidate, objPackageButton.TargetAppInfo) Then
                        If Me.Package_Helper.WindowMatchesTargetExe(hwndCandidate, objPackageButton.TargetAppInfo) Then
                            If Not Me.Diagnostics Is Nothing Then
                                If .IsTraceOn Then
                                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Found Pkg Button that has Target Exe that MATCHES the Candidate Exe's App Name and Filename and Extension -> See IF the Window (" & Hex(hwndCandidate.ToInt32) & ") IS the Target Window for the Pkg Btn")
                                End If
                            End If
                            FindMatchingButton = objPackageButton
                            ' Stops at the first match, so when several buttons qualify the
                            ' earliest one in the collection wins.
                            Exit For
                        End If
                    End If
                Next
            End With
        End If

' Reached on success and after an error; the result traced here is whatever was assigned before
' any failure, Nothing if none.
Exit_Init:
        On Error Resume Next

        With Me.Diagnostics
            If Not Me.Diagnostics Is Nothing Then
                If .IsTraceOn Then
                    If Not FindMatchingButton Is Nothing Then
                        .AddTraceDivider
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "FindMatchingButton(" & Hex(hwndCandidate.ToInt32) & ") = TRUE", 1)
                        .AddTraceDivider
                    Else
                        .AddTraceDivider("-")
                        .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "FindMatchingButton(" & Hex(hwndCandidate.ToInt32) & ") = FALSE")
                        .AddTraceDivider("-")
                    End If
                    .AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
                End If
            End If
        End With
        objPackageButton = Nothing

        Exit Function
HandleError:
        If Not Me.Diagnostics Is Nothing Then
            If Me.Diagnostics.IsTraceOn Then
                Me.Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'")
            End If
        End If
        GoTo Exit_Init
    End Function
    ''' <summary>
    ''' Gives outside code a way to fire the event, since a VB event can be raised only by the class
    ''' that declares it.
    ''' </summary>
    Public Sub HighlightButton(ByVal strButtonGUID As String, ByVal strButtonText As String)
        On Error GoTo HandleError

        RaiseEvent HighlightDeploymentButton(strButtonGUID, strButtonText)

        Exit Sub
HandleError:
        If Not Me.Diagnostics Is Nothing Then
            If Me.Diagnostics.IsTraceOn Then
                Me.Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'")
            End If
        End If
        ' After tracing, execution resumes past the RaiseEvent, so an error in a handler never
        ' reaches the caller.
        Resume Next
    End Sub
End Class
