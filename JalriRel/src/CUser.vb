' Holds one user's account fields and owns up to five CPrefs preference sets, one per product
' family, which InitializePrefs builds for the product passed to it. The per-product Pref, PrefVal
' and Write members go straight to the matching CPrefs field, which stays Nothing until
' InitializePrefs has built it. The config file path and profile ID are kept here and pushed down
' into every built set. That happens both when their setters run and at the end of
' InitializePrefs, so callers may set them before or after initializing. ReadAllPrefs and the
' Write methods hand their work to the sets, and the FTO set's RefreshRecentDocs event is raised
' again from this object for its listeners.
Imports GalvoTra

''' <summary>
''' ComClass exposes the class to COM, which can only create it through the public parameterless
''' constructor below.
''' </summary>
<ComClass()>
Public Class CUser

    Private mobjFTACPrefs As CPrefs
    Private mobjFTATPrefs As CPrefs
    ''' <summary>
    ''' Only this set is declared WithEvents, so the FTO set's RefreshRecentDocs is the only
    ''' preference event this class passes on; the other four sets raise nothing that is handled
    ''' here.
    ''' </summary>
    Private WithEvents mobjFTOPrefs As CPrefs
    Private mobjFTXPrefs As CPrefs
    Private mobjLEPrefs As CPrefs
    ''' <summary>
    ''' Only InitializePrefs assigns this, and ReadAllPrefs uses it to choose which sets to read.
    ''' </summary>
    Private mvenmCurrentProduct As genmProduct
    Private mintProfileID As Integer
    Private mvenmUserAccessLevel As genmUserAccessLevel
    Private mstrUserName As String
    Private mstrFTConfigFile_FullPath As String
    Private mvenmProfileType As genmProfileType
    Private mstrPassword As String
    Private mblnDisabled As Boolean
    Private mblnLocked As Boolean
    Private mstrUserGUID As String
    Private mstrRecentDocPathsGUID As String
    Private mblnSystemAccount As Boolean
    Private mblnMustChangePasswordAtNextLogin As Boolean
    Private mblnCannotChangePassword As Boolean

    ''' <summary>
    ''' Raised only from mobjFTOPrefs_RefreshRecentDocs, when the FTO set raises its own event of
    ''' the same name.
    ''' </summary>
    Public Event RefreshRecentDocs()


    ''' <summary>
    ''' Sets the profile to 0, the name and config path to empty strings, and the access level to
    ''' None; the remaining flags and strings keep their type defaults until callers set them.
    ''' </summary>
    Public Sub New()
        Try
            mintProfileID = 0
            mstrUserName = ""
            mvenmUserAccessLevel = genmUserAccessLevel.None
            mstrFTConfigFile_FullPath = ""
        Catch ex As Exception
            'Nothing
        End Try
    End Sub

    Public Property CannotChangePassword() As Boolean
        Get
            CannotChangePassword = mblnCannotChangePassword
        End Get
        Set
            mblnCannotChangePassword = Value
        End Set
    End Property


    Public ReadOnly Property CurrentProduct() As genmProduct
        Get
            CurrentProduct = mvenmCurrentProduct
        End Get
    End Property

    Public Property Disabled() As Boolean
        Get
            Disabled = mblnDisabled
        End Get
        Set
            mblnDisabled = Value
        End Set
    End Property

    ''' <summary>
    ''' This getter has no error handler, so if the FTAT set was never built (only FTAT or FTBase
    ''' build it), the NullReferenceException reaches the caller.
    ''' </summary>
    Public ReadOnly Property FTATPref(ByVal venmFTATPref As genmFTAT) As CPref
        Get
            FTATPref = mobjFTATPrefs.PrefByType(venmFTATPref)
        End Get
    End Property

    Public ReadOnly Property FTATPrefs() As CPrefs
        Get
            FTATPrefs = mobjFTATPrefs
        End Get
    End Property

    ''' <summary>
    ''' There is no As clause, so the result is an Object holding whatever Value the CPref carries.
    ''' </summary>
    Public ReadOnly Property FTATPrefVal(ByVal venmFTATPref As genmFTAT)
        Get
            FTATPrefVal = mobjFTATPrefs.PrefByType(venmFTATPref).Value
        End Get
    End Property

    Public Property FTConfigFile_FullPath() As String
        Get
            FTConfigFile_FullPath = mstrFTConfigFile_FullPath
        End Get
        Set
            mstrFTConfigFile_FullPath = Value

            ' Each set that has been built gets the new path, and sets still Nothing are skipped.
            ' Sets created later receive the path when InitializePrefs reassigns this property.
            If mobjFTOPrefs IsNot Nothing Then mobjFTOPrefs.FTConfigFile_FullPath = mstrFTConfigFile_FullPath
            If mobjLEPrefs IsNot Nothing Then mobjLEPrefs.FTConfigFile_FullPath = mstrFTConfigFile_FullPath
            If mobjFTXPrefs IsNot Nothing Then mobjFTXPrefs.FTConfigFile_FullPath = mstrFTConfigFile_FullPath
            If mobjFTATPrefs IsNot Nothing Then mobjFTATPrefs.FTConfigFile_FullPath = mstrFTConfigFile_FullPath
            If mobjFTACPrefs IsNot Nothing Then mobjFTACPrefs.FTConfigFile_FullPath = mstrFTConfigFile_FullPath

        End Set
    End Property

    ''' <summary>
    ''' The FTO set exists after InitializePrefs for FTO, FTX or FTBase. For any other product this
    ''' lookup fails on Nothing.
    ''' </summary>
    Public ReadOnly Property FTOPref(ByVal venmFTOPref As genmFTO) As CPref
        Get
            FTOPref = mobjFTOPrefs.PrefByType(venmFTOPref)
        End Get
    End Property

    Public ReadOnly Property FTOPrefs() As CPrefs
        Get
            FTOPrefs = mobjFTOPrefs
        End Get
    End Property

    Public ReadOnly Property FTOPrefVal(ByVal venmFTOPref As genmFTO)
        Get
            FTOPrefVal = mobjFTOPrefs.PrefByType(venmFTOPref).Value
        End Get
    End Property

    ''' <summary>
    ''' The FTX set is built only for FTX or FTBase.
    ''' </summary>
    Public ReadOnly Property FTXPref(ByVal venmFTXPref As genmFTX) As CPref
        Get
            FTXPref = mobjFTXPrefs.PrefByType(venmFTXPref)
        End Get
    End Property

    Public ReadOnly Property FTXPrefs() As CPrefs
        Get
            FTXPrefs = mobjFTXPrefs
        End Get
    End Property

    Public ReadOnly Property FTXPrefVal(ByVal venmFTXPref As genmFTX)
        Get
            FTXPrefVal = mobjFTXPrefs.PrefByType(venmFTXPref).Value
        End Get
    End Property

    ''' <summary>
    ''' The LE set is built only for FTLE or FTBase.
    ''' </summary>
    Public ReadOnly Property LEPref(ByVal venmLEPref As genmLE) As CPref
        Get
            LEPref = mobjLEPrefs.PrefByType(venmLEPref)
        End Get
    End Property

    Public ReadOnly Property LEPrefVal(ByVal venmLEPref As genmLE)
        Get
            LEPrefVal = mobjLEPrefs.PrefByType(venmLEPref).Value
        End Get
    End Property

    ''' <summary>
    ''' Unlike LEPref, this returns Nothing instead of failing when the LE set was never built.
    ''' </summary>
    Public ReadOnly Property LEPrefs() As CPrefs
        Get
            LEPrefs = mobjLEPrefs
        End Get
    End Property

    Public Property Locked() As Boolean
        Get
            Locked = mblnLocked
        End Get
        Set
            mblnLocked = Value
        End Set
    End Property

    Public Property MustChangePasswordAtNextLogin() As Boolean
        Get
            MustChangePasswordAtNextLogin = mblnMustChangePasswordAtNextLogin
        End Get
        Set
            mblnMustChangePasswordAtNextLogin = Value
        End Set
    End Property

    Public Property Password() As String
        Get
            Password = mstrPassword
        End Get
        Set
            mstrPassword = Value
        End Set
    End Property

    Public Property ProfileID() As Integer
        Get
            ProfileID = mintProfileID
        End Get
        Set
            mintProfileID = Value
            ' This pushes the ID down into the built sets in the same way the config path setter
            ' does.
            If mobjFTOPrefs IsNot Nothing Then mobjFTOPrefs.ProfileID = mintProfileID
            If mobjLEPrefs IsNot Nothing Then mobjLEPrefs.ProfileID = mintProfileID
            If mobjFTXPrefs IsNot Nothing Then mobjFTXPrefs.ProfileID = mintProfileID
            If mobjFTATPrefs IsNot Nothing Then mobjFTATPrefs.ProfileID = mintProfileID
            If mobjFTACPrefs IsNot Nothing Then mobjFTACPrefs.ProfileID = mintProfileID
        End Set
    End Property

    Public Property ProfileType() As genmProfileType
        Get
            ProfileType = mvenmProfileType
        End Get
        Set
            mvenmProfileType = Value
        End Set
    End Property

    Public Property RecentDocPathsGUID() As String
        Get
            RecentDocPathsGUID = mstrRecentDocPathsGUID
        End Get
        Set
            mstrRecentDocPathsGUID = Value
        End Set
    End Property


    Public Property SystemAccount() As Boolean
        Get
            SystemAccount = mblnSystemAccount
        End Get
        Set
            mblnSystemAccount = Value
        End Set
    End Property

    Public Property UserName() As String
        Get
            UserName = mstrUserName
        End Get
        Set
            mstrUserName = Value
        End Set
    End Property

    Public Property UserAccessLevel() As genmUserAccessLevel
        Get
            UserAccessLevel = mvenmUserAccessLevel
        End Get
        Set
            mvenmUserAccessLevel = Value
        End Set
    End Property

    Public Property UserGUID() As String
        Get
            UserGUID = mstrUserGUID
        End Get
        Set
            mstrUserGUID = Value
        End Set
    End Property

    Public Sub InitializePrefs(ByVal venmProduct As genmProduct)
        On Error GoTo L0
        mvenmCurrentProduct = venmProduct

        'LE prefs
        If (venmProduct = genmProduct.FTLE) Or (venmProduct = genmProduct.FTBase) Then
            ' FTBase builds every set: LE, FTO, FTX, FTAT and FTAC. Each other product builds only
            ' its own set, except that FTX also builds an FTO set.
            mobjLEPrefs = New CPrefs
            mobjLEPrefs.CurrentProduct = genmProduct.FTLE
            Call mobjLEPrefs.SetupLEPrefs()
        End If

        'FTO prefs
        If (venmProduct = genmProduct.FTO) Or (venmProduct = genmProduct.FTBase) Then
            mobjFTOPrefs = New CPrefs
            mobjFTOPrefs.CurrentProduct = genmProduct.FTO

            Call mobjFTOPrefs.SetupFTOPrefs()

        End If

        'FTX prefs
        If (venmProduct = genmProduct.FTX) Or (venmProduct = genmProduct.FTBase) Then
            mobjFTXPrefs = New CPrefs
            mobjFTXPrefs.CurrentProduct = genmProduct.FTX

            Call mobjFTXPrefs.SetupFTXPrefs()

            'we need a FTO pref in the CUser -- so we have to look up a few things in FTO to make FTX work
            If venmProduct = genmProduct.FTX Then
                ' For FTX alone, the FTO block above did not run, so without this the FTO field
                ' would stay Nothing and FTOPref would fail.
                mobjFTOPrefs = New CPrefs
                ' Assigning mobjFTOPrefs rebinds its WithEvents handler, so RefreshRecentDocs comes
                ' from this instance. For FTBase the FTO set built above is kept.
                mobjFTOPrefs.CurrentProduct = genmProduct.FTO
                mobjFTOPrefs.SetupFTOPrefs()
            End If
        End If

        'FTAT prefs
        If (venmProduct = genmProduct.FTAT) Or (venmProduct = genmProduct.FTBase) Then
            mobjFTATPrefs = New CPrefs
            mobjFTATPrefs.CurrentProduct = genmProduct.FTAT

            Call mobjFTATPrefs.SetupFTATPrefs()
        End If

        'FTAC prefs
        If (venmProduct = genmProduct.FTBase) Then
            ' The FTAC set is built only for FTBase and is tagged with FTBase as its product, not
            ' a product of its own.
            mobjFTACPrefs = New CPrefs
            mobjFTACPrefs.CurrentProduct = genmProduct.FTBase
            Call mobjFTACPrefs.SetupFTACPrefs()
        End If

        ' Assigning the fields back to their own properties runs the setters, which copy the path
        ' and profile ID into the sets just created. Without this step those sets would keep their
        ' defaults.
        FTConfigFile_FullPath = mstrFTConfigFile_FullPath
        ProfileID = mintProfileID

        Exit Sub
L0:
        ' Resume Next moves on to the statement after the one that failed. As a result, a failing
        ' Setup call still lets the later sets be built and the values be pushed down.
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)

        Resume Next
    End Sub

    ''' <summary>
    ''' Returns the sum of the ReadAllPrefs results of the sets for the current product. For FTX or
    ''' FTAT no case matches and the result is 0.
    ''' </summary>
    Public Function ReadAllPrefs() As Integer
        On Error GoTo L0

        Dim intReturn As Integer = 0


        Select Case mvenmCurrentProduct
            Case Is = genmProduct.FTLE
                intReturn = mobjLEPrefs.ReadAllPrefs()
            Case Is = genmProduct.FTO
                intReturn = mobjFTOPrefs.ReadAllPrefs()
            Case Is = genmProduct.FTBase
                intReturn = mobjLEPrefs.ReadAllPrefs()
                ' For FTBase, only the LE and FTO sets are read. For example, 3 from LE plus 4
                ' from FTO returns 7. If the LE read raises an error, that statement is skipped
                ' and the result is just the FTO count.
                intReturn = intReturn + mobjFTOPrefs.ReadAllPrefs()
        End Select

        ReadAllPrefs = intReturn

        Exit Function
L0:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)

        Resume Next
    End Function

    Public Function ReadUser(ByVal lngProfileID As Long, ByVal strFTConfigFile_FullPath As String) As Boolean
        On Error GoTo L0

        MsgBox("To Do -> Implement this Function -> CUser.ReadUser(lngProfileID)!")

        ' The field is assigned directly rather than through the property, so sets that are
        ' already built keep their old path until the property or InitializePrefs is run again.
        mstrFTConfigFile_FullPath = strFTConfigFile_FullPath

        ReadUser = True

        Exit Function
L0:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)

        Resume Next
    End Function

    Public Function ReadUser(ByVal strUserName As String) As Boolean
        On Error GoTo L0

        MsgBox("To Do -> Implement this Function -> CUser.ReadUser(strUserName)!")

        ReadUser = True

        Exit Function
L0:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)

        Resume Next
    End Function

    Public Function WriteFTOPrefValue(ByVal venmFTOPref As genmFTO, Optional ByVal intPrefIndex As Integer = 0) As Boolean
        On Error GoTo L0


        ' The index defaults to 0 and is passed through unchanged. If WritePrefValue raises an
        ' error, the assignment is skipped, Resume Next reaches Exit Function, and the result is
        ' False.
        WriteFTOPrefValue = mobjFTOPrefs.WritePrefValue(venmFTOPref, intPrefIndex)

        Exit Function
L0:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next
    End Function

    Public Function WriteFTXPrefValue(ByVal venmFTXPref As genmFTX, Optional ByVal intPrefIndex As Integer = 0) As Boolean
        On Error GoTo L0


        ' This works like the FTO write but on the FTX set, which exists only after
        ' InitializePrefs for FTX or FTBase.
        WriteFTXPrefValue = mobjFTXPrefs.WritePrefValue(venmFTXPref, intPrefIndex)

        Exit Function
L0:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next
    End Function

    Public Function WriteLEPrefValue(ByVal venmLEPref As genmLE, Optional ByVal intPrefIndex As Integer = 0) As Boolean
        On Error GoTo L0


        ' This works like the FTO write but on the LE set, which exists only after InitializePrefs
        ' for FTLE or FTBase.
        WriteLEPrefValue = mobjLEPrefs.WritePrefValue(venmLEPref, intPrefIndex)

        Exit Function
L0:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next
    End Function

    Private Sub mobjFTOPrefs_RefreshRecentDocs() Handles mobjFTOPrefs.RefreshRecentDocs
        On Error GoTo L0


        ' Because of WithEvents, this handler follows whichever CPrefs instance is currently
        ' assigned to mobjFTOPrefs.
        RaiseEvent RefreshRecentDocs()
        Exit Sub
L0:
        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next
    End Sub
End Class
