Option Explicit On

Namespace Global.FOXClientLicense

    ''' <summary>
    ''' Verifies this computer's licence at start: the licence file (FTSuite.lf) in the licence
    ''' folder is opened through the Protection PLUS API and the session takes a semaphore licence
    ''' (FTESxx.net). Only a licence that the API grants sets the edition, the trial state and the
    ''' product key; until then the helper stays unlicensed. The API host is the stand-in in
    ''' stubs/Licensing, which always refuses.
    ''' </summary>
    Public Class CLicenseActivationHelper

        Public Event DisplayReleaseUpdateNotificationBar(ByVal venmProductVersionUpdate As genmProductVersionUpdate, ByVal strIconKey As String, ByVal strNotificationBarText As String, ByVal strLinkText As String)

        Private ReadOnly mobjDiag As CDiag
        Private ReadOnly mobjLicense As CLicense
        Private mvenmCurrentProduct As genmProduct = genmProduct.Foxtrot
        Private mblnFoxtrotX As Boolean
        Private mblnComputhinkContentverseBuild As Boolean
        Private mstrLicensePath As String = String.Empty
        Private mblnOverrideProductVersionMaintenanceFlag As Boolean
        Private mptrLicenseHandle As IntPtr = IntPtr.Zero
        Private mblnLicensed As Boolean
        Private mobjEdition As CEdition
        Private mblnTrialMode As Boolean
        Private mintTrialDaysRemaining As Integer
        Private mintProductKey As Integer
        Private mobjProductKeyInfo As JalriRel.CProductKeyInfo
        Private mblnBotflowLicensing As Boolean

        Public Sub New(ByVal objDiag As CDiag)
            mobjDiag = objDiag
            mobjLicense = New CLicense(objDiag)
        End Sub

#Region "Properties"
        Public Property CurrentProduct As genmProduct
            Get
                Return mvenmCurrentProduct
            End Get
            Set(value As genmProduct)
                mvenmCurrentProduct = value
            End Set
        End Property

        Public Property FoxtrotX As Boolean
            Get
                Return mblnFoxtrotX
            End Get
            Set(value As Boolean)
                mblnFoxtrotX = value
            End Set
        End Property

        Public Property ComputhinkContentverseBuild As Boolean
            Get
                Return mblnComputhinkContentverseBuild
            End Get
            Set(value As Boolean)
                mblnComputhinkContentverseBuild = value
            End Set
        End Property

        ''' <summary>The folder that holds the licence file.</summary>
        Public Property LicensePath As String
            Get
                Return mstrLicensePath
            End Get
            Set(value As String)
                mstrLicensePath = value
            End Set
        End Property

        Public Property OverrideProductVersionMaintenanceFlag As Boolean
            Get
                Return mblnOverrideProductVersionMaintenanceFlag
            End Get
            Set(value As Boolean)
                mblnOverrideProductVersionMaintenanceFlag = value
            End Set
        End Property

        ''' <summary>The licence server the helper talks to.</summary>
        Public ReadOnly Property LicenseActivation As CLicense
            Get
                Return mobjLicense
            End Get
        End Property

        ''' <summary>True once the API granted the licence.</summary>
        Public ReadOnly Property Licensed As Boolean
            Get
                Return mblnLicensed
            End Get
        End Property

        ''' <summary>
        ''' The edition of the granted licence (Nothing while unlicensed; VerifyLicense sets it when
        ''' the licence is granted). Setting it grants nothing: Licensed stays as VerifyLicense left it.
        ''' </summary>
        Public Property Edition As CEdition
            Get
                Return mobjEdition
            End Get
            Set(value As CEdition)
                mobjEdition = value
            End Set
        End Property

        Public ReadOnly Property TrialMode As Boolean
            Get
                Return mblnTrialMode
            End Get
        End Property

        Public ReadOnly Property TrialDaysRemaining As Integer
            Get
                Return mintTrialDaysRemaining
            End Get
        End Property

        Public ReadOnly Property ProductKey As Integer
            Get
                Return mintProductKey
            End Get
        End Property

        Public ReadOnly Property ProductKeyInfo As JalriRel.CProductKeyInfo
            Get
                Return mobjProductKeyInfo
            End Get
        End Property

        ''' <summary>True when the licence counts published botflows (botflow licence model).</summary>
        Public ReadOnly Property BotflowLicenseing As Boolean
            Get
                Return mblnBotflowLicensing
            End Get
        End Property

        Public ReadOnly Property MachineName As String
            Get
                Return Environment.MachineName
            End Get
        End Property
#End Region

#Region "Methods"
        ''' <summary>
        ''' Opens the licence file in strLicensePath. On a refusal returns False with the reason in
        ''' strMsg and asks the start to keep the message up until OK (WaitForOkStep).
        ''' </summary>
        Public Function VerifyLicense(ByVal strLicensePath As String, ByVal blnFailoverNotification As Boolean,
                                      ByRef strMsg As String, ByRef venmStartupStep As menmStartupStep) As Boolean
            Dim strLicenseFile As String = System.IO.Path.Combine(If(strLicensePath, String.Empty), gstrLICENSE_FILE_NAME)
            Dim ptrHandle As IntPtr = IntPtr.Zero

            If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Opening licence file '" & strLicenseFile & "' for " & mvenmCurrentProduct.ToString())

            If modppAPI.pp_lfopen(strLicenseFile, 0, ptrHandle) <> modppAPI.PP_SUCCESS Then
                mblnLicensed = False
                AppendMsg(strMsg, FOXConstants.modConstants_ProductInfo.gstrPRODUCT_NAME_FOXTROT & " could not verify its licence.")
                AppendMsg(strMsg, modppAPI.pp_lasterrortext())
                AppendMsg(strMsg, "Please contact your administrator to activate a licence for this computer.")
                venmStartupStep = menmStartupStep.WaitForOkStep
                If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Licence refused: " & modppAPI.pp_lasterrortext(), 0, 0, True)
                Return False
            End If

            mptrLicenseHandle = ptrHandle
            mblnLicensed = True
            If mobjEdition Is Nothing Then mobjEdition = New CEdition(0, FOXConstants.modConstants_ProductInfo.gstrPRODUCT_NAME_FOXTROT)
            Return True
        End Function

        ''' <summary>
        ''' Takes one semaphore licence for this session from the open licence. Returns False with
        ''' the reason in strMsg when none is granted (or no licence was verified).
        ''' </summary>
        Public Function ObtainSemaphoreLicense(ByRef ptrSemaphoreHandle As IntPtr, ByRef strMsg As String) As Boolean
            ptrSemaphoreHandle = IntPtr.Zero
            If modppAPI.pp_semopen(mptrLicenseHandle, System.IO.Path.Combine(If(mstrLicensePath, String.Empty), gstrSEMAPHORE_FILE_NAME), ptrSemaphoreHandle) <> modppAPI.PP_SUCCESS Then
                AppendMsg(strMsg, FOXConstants.modConstants_ProductInfo.gstrPRODUCT_NAME_FOXTROT & " could not obtain a licence for this session.")
                AppendMsg(strMsg, modppAPI.pp_lasterrortext())
                Return False
            End If
            Return True
        End Function

        ''' <summary>Adds a line to a message, with a blank line between lines.</summary>
        Public Sub AppendMsg(ByRef strMsg As String, ByVal strText As String)
            If String.IsNullOrEmpty(strText) Then Exit Sub
            If String.IsNullOrEmpty(strMsg) Then
                strMsg = strText
            Else
                strMsg &= vbCrLf & vbCrLf & strText
            End If
        End Sub

        ''' <summary>
        ''' Asks the licence server for the newest version of the current product. An available
        ''' update raises DisplayReleaseUpdateNotificationBar; a refusal leaves objProductInfo
        ''' Nothing and returns ServerUnreachable.
        ''' </summary>
        Public Function CheckProductVersionUpdate(ByVal blnCheckServer As Boolean, ByRef objProductInfo As ProductInfo, ByVal blnRaiseEvents As Boolean) As genmProductVersionUpdate
            Dim intErrNo As Integer = 0
            Dim strErrDesc As String = String.Empty
            objProductInfo = Nothing
            If Not blnCheckServer Then Return genmProductVersionUpdate.Unknown
            Dim objArgs As New Dictionary(Of String, String) From {{"Product", mvenmCurrentProduct.ToString()}, {"Version", CVersionInfo.FromRunningProgram().ToString()}}
            If Not mobjLicense.Send("CheckVersion", objArgs, intErrNo, strErrDesc) Then
                Return genmProductVersionUpdate.ServerUnreachable
            End If
            Return genmProductVersionUpdate.CurrentVersion
        End Function
#End Region

    End Class

End Namespace
