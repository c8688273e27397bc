' Holds one product key's licensing record and a typed collection of such records, both exposed to
' COM clients. CProductKeyInfo keeps license counts, trial and activation state, three version
' triples and broadcast-message settings in private fields behind plain get/set properties, and
' owns a CEditionInfo created in its constructor. Its Copy pulls every value from a source record,
' with the source's diagnostics object applied first so later steps trace to it. CProductKeyInfos
' wraps a generic collection with typed lookups that return Nothing on a miss. Its Copy builds a
' new CProductKeyInfo per source item. Both Copy methods trap errors, trace them when a
' diagnostics object with tracing on is attached, and carry on at the next statement.
Imports System.Reflection
Imports EvlaRo.CDiag
Imports GalvoTra.CEnumerations
Imports FTWin32.CWin32

''' <summary>
''' Each instance is a value holder. Apart from the Diagnostics setter and Copy, no member checks or
''' relates its fields, so consistency between counts, dates and flags is left to callers.
''' </summary>
<ComClass()>
Public Class CProductKeyInfo
    Inherits Object


    '***************************************************************
    '* Classname: cProductKeyInfo
    '***************************************************************


#Region " Data Descriptions "
    ''' <summary>
    ''' The tracer reference is shared, not owned. The Diagnostics setter passes it on to the
    ''' edition info, and Copy's error handler reports through it only when it is set and tracing is
    ''' on.
    ''' </summary>
    Private mobjDiagnostics As EvlaRo.CDiag
    ''' <summary>
    ''' The constructor creates this object. The Diagnostics setter and Copy both dereference it, so
    ''' it must not be Nothing when either runs.
    ''' </summary>
    Private mobjEditionInfo As CEditionInfo

    ''' <summary>
    ''' TotalLicenses and TotalUsed are stored exactly as given. Nothing here stops used from
    ''' exceeding total.
    ''' </summary>
    Private mintTotalLicenses As Integer
    Private mintProductID As Integer
    Private mstrProductKey As String
    Private mstrProductName As String
    Private mintTotalUsed As Integer
    Private mblnTrial As Boolean
    ''' <summary>
    ''' Trial length and remaining are plain stored numbers. Nothing here derives remaining from the
    ''' start date or length.
    ''' </summary>
    Private mintTrialLength As Integer
    Private mintTrialRemaining As Integer
    Private mblnDisabled As Boolean
    ''' <summary>
    ''' Date fields that are never set hold the Date type's default value, 1/1/0001. Copy carries
    ''' that default across unchanged.
    ''' </summary>
    Private mdatTrialStartDate As Date
    Private mdatMustActivateBy As Date
    Private mblnEnforceActivateBy As Boolean
    Private mblnActivated As Boolean
    Private mintClientID As Integer
    Private mintIssuerID As Integer
    Private mstrNotes As String
    Private mblnPurchasedOnline As Boolean
    ''' <summary>
    ''' The key's version, the current version and the unsupported version are each split into
    ''' major, minor and revision. They are stored only, with no comparison in this class.
    ''' </summary>
    Private mintVerMajor As Integer
    Private mintVerMinor As Integer
    Private mintVerRevision As Integer
    Private mblnVerPreRelease As Boolean
    Private mintCurVerMajor As Integer
    Private mintCurVerMinor As Integer
    Private mintCurVerRevision As Integer
    Private mintUnsupportedVerMajor As Integer
    Private mintUnsupportedVerMinor As Integer
    Private mintUnsupportedVerRevision As Integer

    ''' <summary>
    ''' Separate total and used counts plus a site-license flag for two more products. They are kept
    ''' apart from TotalLicenses and TotalUsed.
    ''' </summary>
    Private mintFoxBotTotalLicenses As Integer
    Private mintFoxBotUsedLicenses As Integer
    Private mblnFoxBotSiteLicense As Boolean

    Private mintFTXTotalLicenses As Integer
    Private mintFTXUsedLicenses As Integer
    Private mblnFTXSiteLicense As Boolean
    Private mblnTestingNewVersion As Boolean
    Private mblnDisasterRecovery As Boolean
    ''' <summary>
    ''' ShowBroadcastMsg and the four BroadcastTo flags sit beside the title, subtitle and message
    ''' text. Consumers decide how to combine them.
    ''' </summary>
    Private mblnShowBroadcastMsg As Boolean
    Private mblnBroadcastToAC As Boolean
    Private mblnBroadcastToFT As Boolean
    Private mblnBroadcastToLE As Boolean
    Private mblnBroadcastToFTX As Boolean
    Private mstrBroadcastTitle As String
    Private mstrBroadcastSubtitle As String
    Private mstrBroadcastMsg As String
    Private mdatCreatedOn As Date
    Private mdatUpdatesEndOn As Date
#End Region

#Region " Properties "
    Public Property Activated() As Boolean
        Get
            Activated = mblnActivated
        End Get
        Set(value As Boolean)
            mblnActivated = value
        End Set
    End Property

    Public Property BroadcastMsg() As String
        Get
            BroadcastMsg = mstrBroadcastMsg
        End Get
        Set(value As String)
            mstrBroadcastMsg = value
        End Set
    End Property

    Public Property BroadcastSubTitle() As String
        Get
            BroadcastSubTitle = mstrBroadcastSubtitle
        End Get
        Set(value As String)
            mstrBroadcastSubtitle = value
        End Set
    End Property

    Public Property BroadcastToAC() As Boolean
        Get
            BroadcastToAC = mblnBroadcastToAC
        End Get
        Set(value As Boolean)
            mblnBroadcastToAC = value
        End Set
    End Property

    Public Property BroadcastToFT() As Boolean
        Get
            BroadcastToFT = mblnBroadcastToFT
        End Get
        Set(value As Boolean)
            mblnBroadcastToFT = value
        End Set
    End Property

    Public Property BroadcastToFTX() As Boolean
        Get
            BroadcastToFTX = mblnBroadcastToFTX
        End Get
        Set(value As Boolean)
            mblnBroadcastToFTX = value
        End Set
    End Property

    Public Property BroadcastToLE() As Boolean
        Get
            BroadcastToLE = mblnBroadcastToLE
        End Get
        Set(value As Boolean)
            mblnBroadcastToLE = value
        End Set
    End Property

    Public Property BroadcastTitle() As String
        Get
            BroadcastTitle = mstrBroadcastTitle
        End Get
        Set(value As String)
            mstrBroadcastTitle = value
        End Set
    End Property

    Public Property ClientID() As Integer
        Get
            ClientID = mintClientID
        End Get
        Set(value As Integer)
            mintClientID = value
        End Set
    End Property

    Public Property CreatedOn() As Date
        Get
            CreatedOn = mdatCreatedOn
        End Get
        Set(value As Date)
            mdatCreatedOn = value
        End Set
    End Property

    Public Property CurVerMajor() As Integer
        Get
            CurVerMajor = mintCurVerMajor
        End Get
        Set(value As Integer)
            mintCurVerMajor = value
        End Set
    End Property

    Public Property CurVerMinor() As Integer
        Get
            CurVerMinor = mintCurVerMinor
        End Get
        Set(value As Integer)
            mintCurVerMinor = value
        End Set
    End Property

    Public Property CurVerRevision() As Integer
        Get
            CurVerRevision = mintCurVerRevision
        End Get
        Set(value As Integer)
            mintCurVerRevision = value
        End Set
    End Property

    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(value As EvlaRo.CDiag)
            ' The field is stored first and then forwarded, so this record and its edition info
            ' trace through the same object. If mobjEditionInfo is Nothing, the forwarding line
            ' throws after the field has already changed.
            mobjDiagnostics = value
            mobjEditionInfo.Diagnostics = mobjDiagnostics
        End Set
    End Property

    Public Property Disabled() As Boolean
        Get
            Disabled = mblnDisabled
        End Get
        Set(value As Boolean)
            mblnDisabled = value
        End Set
    End Property

    Public Property DisasterRecovery() As Boolean
        Get
            DisasterRecovery = mblnDisasterRecovery
        End Get
        Set(value As Boolean)
            mblnDisasterRecovery = value
        End Set
    End Property

    ''' <summary>
    ''' Replacing the edition info here bypasses the Diagnostics forwarding. Set Diagnostics again
    ''' afterwards if the new object should trace through the same tracer.
    ''' </summary>
    Public Property EditionInfo() As CEditionInfo
        Get
            EditionInfo = mobjEditionInfo
        End Get
        Set(value As CEditionInfo)
            mobjEditionInfo = value
        End Set
    End Property

    Public Property EnforceActivateBy() As Boolean
        Get
            EnforceActivateBy = mblnEnforceActivateBy
        End Get
        Set(value As Boolean)
            mblnEnforceActivateBy = value
        End Set
    End Property

    Public Property FoxBotSiteLicense() As Boolean
        Get
            FoxBotSiteLicense = mblnFoxBotSiteLicense
        End Get
        Set(value As Boolean)
            mblnFoxBotSiteLicense = value
        End Set
    End Property

    Public Property FoxBotTotalLicenses() As Integer
        Get
            FoxBotTotalLicenses = mintFoxBotTotalLicenses
        End Get
        Set(value As Integer)
            mintFoxBotTotalLicenses = value
        End Set
    End Property

    Public Property FoxBotUsedLicenses() As Integer
        Get
            FoxBotUsedLicenses = mintFoxBotUsedLicenses
        End Get
        Set(value As Integer)
            mintFoxBotUsedLicenses = value
        End Set
    End Property

    Public Property FTXSiteLicense() As Boolean
        Get
            FTXSiteLicense = mblnFTXSiteLicense
        End Get
        Set(value As Boolean)
            mblnFTXSiteLicense = value
        End Set
    End Property

    Public Property FTXTotalLicenses() As Integer
        Get
            FTXTotalLicenses = mintFTXTotalLicenses
        End Get
        Set(value As Integer)
            mintFTXTotalLicenses = value
        End Set
    End Property

    Public Property FTXUsedLicenses() As Integer
        Get
            FTXUsedLicenses = mintFTXUsedLicenses
        End Get
        Set(value As Integer)
            mintFTXUsedLicenses = value
        End Set
    End Property

    Public Property IssuerID() As Integer
        Get
            IssuerID = mintIssuerID
        End Get
        Set(value As Integer)
            mintIssuerID = value
        End Set
    End Property

    Public Property MustActivateBy() As Date
        Get
            MustActivateBy = mdatMustActivateBy
        End Get
        Set(value As Date)
            mdatMustActivateBy = value
        End Set
    End Property

    Public Property Notes() As String
        Get
            Notes = mstrNotes
        End Get
        Set(value As String)
            mstrNotes = value
        End Set
    End Property

    Public Property ProductID() As Integer
        Get
            ProductID = mintProductID
        End Get
        Set(value As Integer)
            mintProductID = value
        End Set
    End Property

    Public Property ProductKey() As String
        Get
            ProductKey = mstrProductKey
        End Get
        Set(value As String)
            mstrProductKey = value
        End Set
    End Property

    Public Property ProductName() As String
        Get
            ProductName = mstrProductName
        End Get
        Set(value As String)
            mstrProductName = value
        End Set
    End Property

    Public Property PurchasedOnline() As Boolean
        Get
            PurchasedOnline = mblnPurchasedOnline
        End Get
        Set(value As Boolean)
            mblnPurchasedOnline = value
        End Set
    End Property

    Public Property ShowBroadcastMsg() As Boolean
        Get
            ShowBroadcastMsg = mblnShowBroadcastMsg
        End Get
        Set(value As Boolean)
            mblnShowBroadcastMsg = value
        End Set
    End Property

    Public Property TestingNewVersion() As Boolean
        Get
            TestingNewVersion = mblnTestingNewVersion
        End Get
        Set(value As Boolean)
            mblnTestingNewVersion = value
        End Set
    End Property

    Public Property TotalLicenses() As Integer
        Get
            TotalLicenses = mintTotalLicenses
        End Get
        Set(value As Integer)
            mintTotalLicenses = value
        End Set
    End Property

    Public Property TotalUsed() As Integer
        Get
            TotalUsed = mintTotalUsed
        End Get
        Set(value As Integer)
            mintTotalUsed = value
        End Set
    End Property

    Public Property Trial() As Boolean
        Get
            Trial = mblnTrial
        End Get
        Set(value As Boolean)
            mblnTrial = value
        End Set
    End Property

    Public Property TrialLength() As Integer
        Get
            TrialLength = mintTrialLength
        End Get
        Set(value As Integer)
            mintTrialLength = value
        End Set
    End Property

    Public Property TrialRemaining() As Integer
        Get
            TrialRemaining = mintTrialRemaining
        End Get
        Set(value As Integer)
            mintTrialRemaining = value
        End Set
    End Property

    Public Property TrialStartDate() As Date
        Get
            TrialStartDate = mdatTrialStartDate
        End Get
        Set(value As Date)
            mdatTrialStartDate = value
        End Set
    End Property

    Public Property UnsupportedVerMajor() As Integer
        Get
            UnsupportedVerMajor = mintUnsupportedVerMajor
        End Get
        Set(value As Integer)
            mintUnsupportedVerMajor = value
        End Set
    End Property

    Public Property UnsupportedVerMinor() As Integer
        Get
            UnsupportedVerMinor = mintUnsupportedVerMinor
        End Get
        Set(value As Integer)
            mintUnsupportedVerMinor = value
        End Set
    End Property

    Public Property UnsupportedVerRevision() As Integer
        Get
            UnsupportedVerRevision = mintUnsupportedVerRevision
        End Get
        Set(value As Integer)
            mintUnsupportedVerRevision = value
        End Set
    End Property

    Public Property UpdatesEndOn() As Date
        Get
            UpdatesEndOn = mdatUpdatesEndOn
        End Get
        Set(value As Date)
            mdatUpdatesEndOn = value
        End Set
    End Property

    Public Property VerMajor() As Integer
        Get
            VerMajor = mintVerMajor
        End Get
        Set(value As Integer)
            mintVerMajor = value
        End Set
    End Property

    Public Property VerMinor() As Integer
        Get
            VerMinor = mintVerMinor
        End Get
        Set(value As Integer)
            mintVerMinor = value
        End Set
    End Property

    Public Property VerPreRelease() As Boolean
        Get
            VerPreRelease = mblnVerPreRelease
        End Get
        Set(value As Boolean)
            mblnVerPreRelease = value
        End Set
    End Property

    Public Property VerRevision() As Integer
        Get
            VerRevision = mintVerRevision
        End Get
        Set(value As Integer)
            mintVerRevision = value
        End Set
    End Property


#End Region

#Region " Constructors "
    '-----------------------------------------------------------------------
    Public Sub New()
        '***************************************************************
        '* Procedure: New
        '* Called By: N/A
        '* Parameters: None
        '* Returns: N/A
        '* Effects: Constructor - Initializes the object instance
        '***************************************************************

        Try
            ' An exception here is swallowed, which leaves mobjEditionInfo as Nothing for the rest
            ' of the object's life.
            mobjEditionInfo = New CEditionInfo
        Catch ex As Exception

        End Try
    End Sub
    '-----------------------------------------------------------------------
#End Region

#Region " Methods "
    ''' <summary>
    ''' The parameter is ByRef but is never reassigned, so the caller's reference is unchanged. The
    ''' On Error handler below traces a failing step and resumes after it, so one bad step does not
    ''' stop the remaining copies.
    ''' </summary>
    Public Sub Copy(ByRef objSource As CProductKeyInfo)
        '***************************************************************
        '* Procedure: Copy
        '* Parameters: ByRef objSource As CProductKeyInfo
        '* Returns: Nothing
        '* Effects: Copies the incoming object into current one.
        '***************************************************************
        On Error GoTo DiagError

        ' A Nothing source leaves this record untouched and writes a trace line only when tracing
        ' is available.
        If objSource Is Nothing Then
            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Incoming objSource (CProductKeyInfo) is NOTHING -> Exit Funct", 0, 0, False, GalvoTra.genmTraceLineColor.clrDefaultColor, True, False)
            End If
            Exit Sub
        End If

        ' This runs first on purpose. It replaces mobjDiagnostics, which the error handler uses,
        ' so any failure in the later lines is reported to the source's tracer. It also goes
        ' through the setter, which pushes the same tracer into this record's edition info.
        Me.Diagnostics = objSource.Diagnostics

        ' Copy is called on this record's own edition info object instead of taking the source's
        ' reference, so each record keeps its own edition info instance.
        Me.EditionInfo.Copy(objSource.EditionInfo)
        ' Every remaining field is copied through its property. A field added to the class needs a
        ' matching line here, or copies will keep its default value.
        Me.Activated = objSource.Activated
        Me.BroadcastMsg = objSource.BroadcastMsg
        Me.BroadcastSubTitle = objSource.BroadcastSubTitle
        Me.BroadcastTitle = objSource.BroadcastTitle
        Me.BroadcastToAC = objSource.BroadcastToAC
        Me.BroadcastToFT = objSource.BroadcastToFT
        Me.BroadcastToFTX = objSource.BroadcastToFTX
        Me.BroadcastToLE = objSource.BroadcastToLE
        Me.ClientID = objSource.ClientID
        Me.CurVerMajor = objSource.CurVerMajor
        Me.CurVerMinor = objSource.CurVerMinor
        Me.CurVerRevision = objSource.CurVerRevision
        Me.Disabled = objSource.Disabled
        Me.DisasterRecovery = objSource.DisasterRecovery
        Me.EnforceActivateBy = objSource.EnforceActivateBy
        Me.FoxBotSiteLicense = objSource.FoxBotSiteLicense
        Me.FoxBotTotalLicenses = objSource.FoxBotTotalLicenses
        Me.FoxBotUsedLicenses = objSource.FoxBotUsedLicenses
        Me.FTXSiteLicense = objSource.FTXSiteLicense
        Me.FTXTotalLicenses = objSource.FTXTotalLicenses
        Me.FTXUsedLicenses = objSource.FTXUsedLicenses
        Me.IssuerID = objSource.IssuerID
        Me.MustActivateBy = objSource.MustActivateBy
        Me.Notes = objSource.Notes
        Me.ProductID = objSource.ProductID
        Me.ProductKey = objSource.ProductKey
        Me.ProductName = objSource.ProductName
        Me.PurchasedOnline = objSource.PurchasedOnline
        Me.ShowBroadcastMsg = objSource.ShowBroadcastMsg
        Me.TestingNewVersion = objSource.TestingNewVersion
        Me.TotalLicenses = objSource.TotalLicenses
        Me.TotalUsed = objSource.TotalUsed
        Me.Trial = objSource.Trial
        Me.TrialLength = objSource.TrialLength
        Me.TrialRemaining = objSource.TrialRemaining
        Me.TrialStartDate = objSource.TrialStartDate
        Me.UnsupportedVerMajor = objSource.UnsupportedVerMajor
        Me.UnsupportedVerMinor = objSource.UnsupportedVerMinor
        Me.UnsupportedVerRevision = objSource.UnsupportedVerRevision
        Me.VerMajor = objSource.VerMajor
        Me.VerMinor = objSource.VerMinor
        Me.VerPreRelease = objSource.VerPreRelease
        Me.VerRevision = objSource.VerRevision
        Me.CreatedOn = objSource.CreatedOn
        Me.UpdatesEndOn = objSource.UpdatesEndOn

        On Error Resume Next
        ' Leaving here stops normal flow from falling into the DiagError block.
        Exit Sub

DiagError:
        ' Err.Number and Err.Description are captured before the tracer is called, so the values
        ' reported are those of the failing statement.
        Dim intErrNum As Integer : intErrNum = Err.Number
        Dim strErrDesc As String : strErrDesc = Err.Description

        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, intErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.clrErrColor)
        End If

        ' Execution continues with the statement after the one that failed. For example, if the
        ' edition info copy raises, Activated and every later property are still copied.
        Resume Next
    End Sub

#End Region
End Class

''' <summary>
''' A typed front end over FTCollection.CGeneric_Collection. Storage, keys, positions and
''' enumeration come from the base class.
''' </summary>
<ComClass()>
Public Class CProductKeyInfos
    Inherits FTCollection.CGeneric_Collection
#Region " Data Descriptions "
    ''' <summary>
    ''' Used only by Copy, to trace a Nothing source and trapped errors. It starts as Nothing, so
    ''' those traces stay silent until it is set.
    ''' </summary>
    Private mobjDiagnostics As EvlaRo.CDiag

    '-----------------------------------------------------------------------
    Public Overrides ReadOnly Property Count() As Integer
        Get
            Count = MyBase.Count
        End Get
    End Property

    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(value As EvlaRo.CDiag)
            mobjDiagnostics = value
        End Set
    End Property

    ''' <summary>
    ''' When ItemExists reports no item at that position, the result is Nothing and the base lookup
    ''' is never called. CType throws if the stored item is not a CProductKeyInfo.
    ''' </summary>
    Public ReadOnly Property ProductKeyInfo(intPositionIndex As Integer) As CProductKeyInfo
        Get
            Dim objProductKeyInfo As CProductKeyInfo = Nothing

            If Me.ItemExists(intPositionIndex) Then
                objProductKeyInfo = CType(Me.ItemByIndex(intPositionIndex), CProductKeyInfo)
            Else
                objProductKeyInfo = Nothing
            End If

            Return objProductKeyInfo
        End Get
    End Property

    ''' <summary>
    ''' Works the same as the positional overload but checks the string key instead. An unknown key
    ''' yields Nothing.
    ''' </summary>
    Public ReadOnly Property ProductKeyInfo(strKey As String) As CProductKeyInfo
        Get
            Dim objProductKeyInfo As CProductKeyInfo = Nothing

            If Me.ItemExists(strKey) Then
                objProductKeyInfo = CType(Me.ItemByKey(strKey), CProductKeyInfo)
            Else
                objProductKeyInfo = Nothing
            End If

            Return objProductKeyInfo
        End Get
    End Property

#End Region

#Region " Properties "
    ''' <summary>
    ''' Behaves the same as ProductKeyInfo by position. Both paths use the same ItemExists check and
    ''' cast.
    ''' </summary>
    Public ReadOnly Property Item(intPositionIndex As Integer) As CProductKeyInfo
        Get
            Dim objProductKeyInfo As CProductKeyInfo = Nothing

            If Me.ItemExists(intPositionIndex) Then
                objProductKeyInfo = CType(Me.ItemByIndex(intPositionIndex), CProductKeyInfo)
            Else
                objProductKeyInfo = Nothing
            End If

            Return objProductKeyInfo
        End Get
    End Property

    ''' <summary>
    ''' Behaves the same as ProductKeyInfo by key, under a name that avoids overload resolution for
    ''' callers that need one.
    ''' </summary>
    Public ReadOnly Property ItemByStrKey(strKey As String) As CProductKeyInfo
        Get
            Dim objProductKeyInfo As CProductKeyInfo = Nothing

            If Me.ItemExists(strKey) Then
                objProductKeyInfo = CType(Me.ItemByKey(strKey), CProductKeyInfo)
            Else
                objProductKeyInfo = Nothing
            End If

            Return objProductKeyInfo
        End Get
    End Property

    ''' <summary>
    ''' Exposes the base key check directly, so callers can test for a key without fetching and
    ''' casting the item.
    ''' </summary>
    Public ReadOnly Property ItemExistsByKey(strKey As String) As Boolean
        Get
            Return MyBase.ItemExists(strKey)
        End Get
    End Property

    Public ReadOnly Property ItemExistsByPosIndex(intPositionIndex As Integer) As Boolean
        Get
            Return MyBase.ItemExists(intPositionIndex)
        End Get
    End Property

#End Region

#Region " Constructors "
    '-----------------------------------------------------------------------   
    Public Sub New()
        '***************************************************************
        '* Procedure: New
        '* Called By: N/A
        '* Parameters: None
        '* Returns: Nothing
        '***************************************************************

    End Sub
    '-----------------------------------------------------------------------
#End Region


#Region " Methods "


    ''' <summary>
    ''' The item goes in through the base Add with no key argument. The object itself is stored, not
    ''' a copy, so later changes made through the caller's reference show up in the collection.
    ''' </summary>
    Public Function AddItemByObject(objProductKeyInfo As CProductKeyInfo) As Boolean
        '***************************************************************
        '* Procedure: AddItemByObject
        '* Parameters: ByVal objProductKeyInfo As CProductKeyInfo
        '* Returns: Boolean
        '* Effects: Adds a product key info to collection
        '* Purpose: Adds a product key info to collection
        '***************************************************************
        Dim blnRetVal As Boolean = False

        ' An error raised by Add is not traced. The handler only resumes at the next statement.
        On Error GoTo AddErr
        Add(objProductKeyInfo)
        blnRetVal = True

        On Error Resume Next
        AddItemByObject = blnRetVal
        Exit Function

AddErr:
        Resume Next
    End Function
    '-----------------------------------------------------------------------

    Public Overrides Sub Clear()
        '***************************************************************
        '* Procedure: Clear
        '* Parameters: None
        '* Returns: Nothing
        '* Effects: Clears the collection
        '***************************************************************
        Try
            ' Any exception from the base Clear is swallowed, so callers get no signal that the
            ' collection may still hold items.
            MyBase.Clear()
        Catch ex As Exception

        End Try
    End Sub
    '-----------------------------------------------------------------------

    Public Sub Copy(ByRef objSourceObjects As CProductKeyInfos,
                    ByVal blnClearDestinationBefCopy As Boolean)
        '***************************************************************
        '* Procedure: Copy
        '* Parameters: ByRef objSourceObjects As cProductKeyInfos, ByVal blnClearDestinationBefCopy As Boolean
        '* Returns:  Nothing
        '* Effects: copies the contents of incming object to current object
        '***************************************************************
        On Error GoTo DiagError
        Dim objProductKeyInfoCopy As CProductKeyInfo = Nothing

        If objSourceObjects Is Nothing Then
            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Incoming objSourceObjects (CProductKeyInfos) is NOTHING -> Exit Funct", 0, 0, False, GalvoTra.genmTraceLineColor.clrDefaultColor, True, False)
            End If
            Exit Sub
        End If

        ' Without clearing, copies are appended after the existing items. For example, 2 existing
        ' items plus 3 source items leave 5.
        If blnClearDestinationBefCopy Then Clear()

        For Each objProductKeyInfo As CProductKeyInfo In objSourceObjects
            ' A new record is made for each source item, so later changes to a destination
            ' record's fields do not alter the matching source record.
            objProductKeyInfoCopy = New CProductKeyInfo()
            ' Each copied record takes its Diagnostics from its own source item, not from this
            ' collection.
            objProductKeyInfoCopy.Copy(objProductKeyInfo)
            ' Copies are added without a key argument, the same way AddItemByObject adds items.
            Me.Add(objProductKeyInfoCopy)
        Next objProductKeyInfo

        On Error Resume Next
        ' Drops the local reference to the last copy. The collection keeps its own references to
        ' the added items.
        objProductKeyInfoCopy = Nothing
        Exit Sub

DiagError:
        Dim intErrNum As Integer : intErrNum = Err.Number
        Dim strErrDesc As String : strErrDesc = Err.Description

        ' Trapped errors are reported through this collection's tracer, which can differ from the
        ' tracers the copied records carry.
        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, intErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.clrErrColor)
        End If

        ' Execution resumes at the statement after the failing one. If the failure is inside the
        ' loop body, the loop moves on, so one failing item does not stop the remaining items from
        ' being copied.
        Resume Next
    End Sub
    '-----------------------------------------------------------------------
#End Region

End Class
