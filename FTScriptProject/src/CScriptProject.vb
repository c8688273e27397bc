Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.IO
Imports System.Runtime.InteropServices
Imports JalriRel
Imports EvlaRo
Imports FTEncryption
Imports GalvoTra
Imports ZenveRel
Imports ZenviZa
Imports LansaVik
Imports ZallaVel
Imports FTWin32
Imports MiraRex

<ComClass()>
Partial Public Class CScriptProject

#Region "Declarations"
    ' User Defined Events
    ' *** If you update this list be sure and update it in CEngine_ScriptProject 
    Public Event FTError As FTErrorEventHandler
    ''' <summary>
    ''' Because the class carries ComClass, these events also form its COM event interface, so
    ''' adding, removing or reordering one changes what COM clients can bind to.
    ''' </summary>
    Public Event EditSequenceEvent As EditSequenceEventEventHandler
    Public Event ReassignEmulatorConnectionEvent As ReassignEmulatorConnectionEventEventHandler
    Public Event ReassignFtpConnectionEvent As ReassignFtpConnectionEventEventHandler
    Public Event ReassignPdfConnectionEvent As ReassignPdfConnectionEventEventHandler
    Public Event ReassignWorkbookConnectionEvent As ReassignWorkbookConnectionEventEventHandler
    Public Event LogHistory As LogHistoryEventHandler
    Public Event StopTaskEditorRedrawEvent As StopTaskEditorRedrawEventEventHandler
    Public Event StartTaskEditorRedrawEvent As StartTaskEditorRedrawEventEventHandler
    Public Event SetActionSelectionEvent As SetActionSelectionEventEventHandler

    ' Session Settings Object
    ' UPGRADE_NOTE: Object mobjSessionSettings may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
    Private mobjSessionSettings As CSessionSettings
    Private mobjRunSettings As CRunSettings
    ''' <summary>
    ''' WithEvents hooks this class's Handles methods to whatever object is assigned here, and
    ''' assigning a new object unhooks the old one.
    ''' </summary>
    Private WithEvents mobjIntegrationPkg As CPackage_IntegrationPackage

    ' Documentation Properties Object
    Private mobjProjectProperties As CProperties

    ' Script Project Working Data flags
    Private WithEvents mobjDirty As CDirty
    ' Task Groups object
    Private WithEvents mobjTaskGroups As CTaskGroups
    Private mobjDiagnostics As CDiag
    Private mobjFTWin32 As CWin32Helper
    Private mobjAccessDatabaseHelper As CGeneric_AccessDatabase
    Private mobjCurrentUser As CUser
    Private mobjEmulatorConnections As CEmulatorConnections
    ''' <summary>
    ''' The clipboard is held as a script project of this same class, apart from the one kept
    ''' for moving actions.
    ''' </summary>
    Private mobjClipboard As CScriptProject
    Private mobjClipboard_MoveActions As CScriptProject
    Private mobjStack As CStack
    Private mobjTestStack As CStack
    Private mobjLiveStack As CStack
    Private mobjLoopTrackers As CLoopTrackers
    ' Variables object
    Private WithEvents mobjVariables As CVariables
    ' Lookup Lists object
    Private WithEvents mobjLookupLists As CLookupLists
    ' Excel Connections object
    Private WithEvents mobjExcelConnections As CExcelConnections
    ' The File Templates object
    Private mobjFileTemplates As CFileTemplates
    ' The Engine_Database object
    Private mobjEngine_Database As CEngine_Database
    Private mobjTargetHllapi As CTarget_Hllapi
    ' The FtpConnections object
    Private mobjFtpConnections As CFtpConnections
    ' The Edition Information object
    Private mobjEditionInfo As CEditionInfo
    ' Connections object
    Private WithEvents mobjPdfConnections As CPdfConnections

    ' global unique ID
    Private mstrGUID As String
    ' The Script Project path and file name
    Private mstrFullScriptProjectPath As String
    Private mstrScriptProjectName As String
    ''' <summary>
    ''' Starts False until assigned.
    ''' </summary>
    Private mblnScriptProjectRequireLicense As Boolean

    ' Script Project Working Data flags
    Private mblnReady As Boolean
    Private mblnHasClipboard As Boolean

    ' Set to True when the StartupTaskName is set to TempStartupTaskName
    Private mblnTempStartupTask As Boolean
    ' Holds the startup task name before it gets set to the temp startup task name
    Private mstrOrigStartupTaskName As String

    ' Do we keep track of where the mouse sequence came from?
    Private mstrMouseSequenceParentTaskName As String
    ''' <summary>
    ''' Pairs with the task name above; it stays 0 until assigned, as Integer fields start at
    ''' zero.
    ''' </summary>
    Private mintMouseSequenceParentStepNumber As Integer

    Private mblnWritingScriptProject As Boolean
    ''' <summary>
    ''' These keep the privacy settings as last seen, and both start False until assigned.
    ''' </summary>
    Private mblnLastPrivacySetting_DoNotSaveVars As Boolean
    Private mblnLastPrivacySetting_ClearClipboard As Boolean

#End Region

End Class
