' Holds the edition's feature flags next to an optional diagnostics object that is used only for
' tracing. Each flag is a plain property with no checks, so whoever applies the licence must set
' them one by one. Copy instead overwrites all nine flags and the Diagnostics reference with the
' values of another instance. Copy and ShowBlockedFeatureMsg trace only when Diagnostics is set
' and tracing is on, so both still work when no diagnostics object has been given.
Option Strict On
Option Explicit On

Imports System.Reflection

''' <summary>
''' What the licensed edition allows. Every Allow flag starts False: a feature is open only after
''' the licence sets its flag. ShowBlockedFeatureMsg tells the user that a feature is not part of
''' the edition.
''' </summary>
<ComClass()>
Public Class CEditionInfo

    ''' <summary>
    ''' Optional; every trace call checks it for Nothing first, so leaving it unset only turns
    ''' tracing off.
    ''' </summary>
    Private mobjDiagnostics As EvlaRo.CDiag

    ''' <summary>
    ''' Nine flags, all False until set; Copy is the only member here that sets them all at once.
    ''' </summary>
    Private mblnAllowActiveDirectoryAuth As Boolean
    Private mblnAllowBrowserTargeting As Boolean
    Private mblnAllowEmulatorTargeting As Boolean
    Private mblnAllowExcelTargeting As Boolean
    Private mblnAllowFileFolderActions As Boolean
    Private mblnAllowFtpActions As Boolean
    Private mblnAllowPdfTargeting As Boolean
    Private mblnAllowProgrammingTools As Boolean
    Private mblnAllowWindowsTargeting As Boolean

    Public Sub New()
    End Sub

#Region "Properties"
    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Return mobjDiagnostics
        End Get
        Set(ByVal Value As EvlaRo.CDiag)
            mobjDiagnostics = Value
        End Set
    End Property

    Public Property AllowActiveDirectoryAuth() As Boolean
        Get
            Return mblnAllowActiveDirectoryAuth
        End Get
        Set(ByVal Value As Boolean)
            mblnAllowActiveDirectoryAuth = Value
        End Set
    End Property

    Public Property AllowBrowserTargeting() As Boolean
        Get
            Return mblnAllowBrowserTargeting
        End Get
        Set(ByVal Value As Boolean)
            mblnAllowBrowserTargeting = Value
        End Set
    End Property

    Public Property AllowEmulatorTargeting() As Boolean
        Get
            Return mblnAllowEmulatorTargeting
        End Get
        Set(ByVal Value As Boolean)
            mblnAllowEmulatorTargeting = Value
        End Set
    End Property

    Public Property AllowExcelTargeting() As Boolean
        Get
            Return mblnAllowExcelTargeting
        End Get
        Set(ByVal Value As Boolean)
            mblnAllowExcelTargeting = Value
        End Set
    End Property

    Public Property AllowFileFolderActions() As Boolean
        Get
            Return mblnAllowFileFolderActions
        End Get
        Set(ByVal Value As Boolean)
            mblnAllowFileFolderActions = Value
        End Set
    End Property

    Public Property AllowFtpActions() As Boolean
        Get
            Return mblnAllowFtpActions
        End Get
        Set(ByVal Value As Boolean)
            mblnAllowFtpActions = Value
        End Set
    End Property

    Public Property AllowPdfTargeting() As Boolean
        Get
            Return mblnAllowPdfTargeting
        End Get
        Set(ByVal Value As Boolean)
            mblnAllowPdfTargeting = Value
        End Set
    End Property

    Public Property AllowProgrammingTools() As Boolean
        Get
            Return mblnAllowProgrammingTools
        End Get
        Set(ByVal Value As Boolean)
            mblnAllowProgrammingTools = Value
        End Set
    End Property

    Public Property AllowWindowsTargeting() As Boolean
        Get
            Return mblnAllowWindowsTargeting
        End Get
        Set(ByVal Value As Boolean)
            mblnAllowWindowsTargeting = Value
        End Set
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' A Nothing source leaves every flag as it was and only traces; otherwise all nine flags and
    ''' Diagnostics take the source's values.
    ''' </summary>
    Public Sub Copy(ByVal objSource As CEditionInfo)
        If objSource Is Nothing Then
            ' This traces through this instance's own diagnostics, because a Nothing source has
            ' none to read.
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Incoming objSource (CEditionInfo) is NOTHING -> Exit Sub")
            End If
            Exit Sub
        End If

        ' A source whose Diagnostics is Nothing also turns tracing off for this instance.
        Me.Diagnostics = objSource.Diagnostics
        Me.AllowActiveDirectoryAuth = objSource.AllowActiveDirectoryAuth
        Me.AllowBrowserTargeting = objSource.AllowBrowserTargeting
        Me.AllowEmulatorTargeting = objSource.AllowEmulatorTargeting
        Me.AllowExcelTargeting = objSource.AllowExcelTargeting
        Me.AllowFileFolderActions = objSource.AllowFileFolderActions
        Me.AllowFtpActions = objSource.AllowFtpActions
        Me.AllowPdfTargeting = objSource.AllowPdfTargeting
        Me.AllowProgrammingTools = objSource.AllowProgrammingTools
        Me.AllowWindowsTargeting = objSource.AllowWindowsTargeting
    End Sub

    ''' <summary>
    ''' Tells the user that the feature is not available in this edition. strAdditionalInfo, when
    ''' given, is shown on a line of its own below.
    ''' </summary>
    Public Sub ShowBlockedFeatureMsg(ByVal venmBlockedFeature As GalvoTra.genmBlockableFeatures, Optional ByVal strAdditionalInfo As String = "")
        ' The feature name comes from the enum's ToString, so a value with no member shows as its
        ' number, for example 'The feature '99' is not available'.
        Dim strMessage As String = "The feature '" & venmBlockedFeature.ToString() & "' is not available in this edition."
        ' The two line breaks leave a blank line between the notice and the extra text; an empty
        ' string or Nothing compares equal to "" in VB and adds nothing.
        If strAdditionalInfo <> "" Then strMessage &= vbCrLf & vbCrLf & strAdditionalInfo

        ' The message is traced before the box appears, because MsgBox blocks until the user
        ' closes it.
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, strMessage)
        End If

        ' The box is OK-only with the exclamation icon, so the user has no choice to make and the
        ' method returns once it is closed.
        MsgBox(strMessage, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Feature Not Available")
    End Sub
#End Region

End Class
