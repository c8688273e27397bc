' Holds the settings of one package button: its identity, text, style, size, anchoring, margins,
' snapping, custom pictures with their handles, and three child objects for the menu items, the
' package actions and the target application. The constructor builds the child objects and fills
' in starting values, after which each property reads or writes a single field. Diagnostics and
' Dirty are assigned here and pushed down to each child, so they should be set again after
' TargetAppInfo is replaced. Copy pulls every stored value from another button into this one and
' has each child copy itself, keeping this button's own GUID unless told otherwise.
Option Explicit On
Option Strict On

Imports JalriRel
Imports EvlaRo
Imports GalvoTra
Imports FTWin32

''' <summary>
''' The ComClass attribute exposes the public members to COM callers, and COM creation relies on the
''' public parameterless constructor below.
''' </summary>
<ComClass()> _
Public Class CPackage_Button

#Region "  Constructor"

    ''' <summary>
    ''' The three child objects are created first because the With block at the end, and later the
    ''' Diagnostics and Dirty setters, reach into them; every other field then gets a fixed starting
    ''' value.
    ''' </summary>
    Sub New()
        ' Any exception here is caught and dropped, so fields after the failing statement keep the
        ' language defaults (Nothing, 0, False) instead of the values below.
        Try

            'k Create this object and assign 
            'k an initial GUID to this button
            mobjTargetAppInfo = New CAction
            mobjPackageActions = New CPackage_Actions
            mobjMenuItems = New CPackage_MenuItems

            'k These variables are not streamed to/from disk
            mpicButtonCustomIcon = Nothing
            mpicButtonCustomUpImage = Nothing
            mpicButtonCustomDownImage = Nothing
            mpicButtonCustomHoverImage = Nothing
            mpicScreenshot = Nothing

            ' Each new button gets its own random GUID as uppercase text in the hyphenated
            ' 36-character form; Copy keeps it unless the caller asks for the source's.
            mstrGUID = System.Guid.NewGuid().ToString().ToUpper
            ' Empty strings rather than Nothing, so callers can compare or join these texts
            ' without a null check.
            mstrButtonName = ""
            mstrButtonDescription = ""
            mstrButtonText = ""
            ' The zero-valued member of each enum is the starting style and preset icon, whatever
            ' name it carries.
            mudtButtonStyle = CType(0, genmPackageButtonStyle)
            mudtButtonPresetIcon = CType(0, genmPackagePresetIcons)

            ' Fixed starting size; nothing in this class checks or converts the units.
            mintButtonHeight = 1095
            mintButtonWidth = 375

            ' A new button starts anchored to the top and left edges only, with all four margins
            ' at zero below.
            mblnAnchorTop = True
            mblnAnchorLeft = True
            mblnAnchorRight = False
            mblnAnchorBottom = False

            mintTopMargin = 0
            mintLeftMargin = 0
            mintRightMargin = 0
            mintBottomMargin = 0

            mudtButtonType = CType(0, genmPackageButtonType)

            'k Do not set to 'Not Specified'.  Rather, it will
            'k be set to MS Office by default
            With mobjTargetAppInfo
                ' The casts accept any integer, so these two values are not checked against the
                ' named members of genmAction and genmTechnology.
                .ActionType = CType(-1, genmAction)
                .TargetTechnology = CType(2, genmTechnology)
            End With

        Catch excep As Exception

        End Try
    End Sub
#End Region

#Region "Private Member Variables"
    ''' <summary>
    ''' Shared change tracker; the Dirty setter hands this same object to every child, so all of
    ''' them refer to one CDirty.
    ''' </summary>
    Private mobjDirty As CDirty
    ''' <summary>
    ''' Both child collections are created once in the constructor and exposed through read-only
    ''' properties, so callers can change their contents but not replace them.
    ''' </summary>
    Private mobjPackageActions As CPackage_Actions
    Private mobjMenuItems As CPackage_MenuItems

    'k When a button is pressed, the target application information
    'k is what is used to launch/activate existing instances
    Private mobjTargetAppInfo As CAction
    ''' <summary>
    ''' Optional tracing object; it stays Nothing until Diagnostics is set, and Copy only logs a
    ''' failure when it is present and tracing is on.
    ''' </summary>
    Private mobjDiagnostics As CDiag

    'k Package Buttons can be adorned with an icon or custom images.
    'k These values are not streamed; rather,
    'k they are re-retrieved from disk
    Private mpicButtonCustomIcon As stdole.StdPicture
    Private mpicButtonCustomUpImage As stdole.StdPicture
    Private mpicButtonCustomDownImage As stdole.StdPicture
    Private mpicButtonCustomHoverImage As stdole.StdPicture
    Private mpicScreenshot As stdole.StdPicture
    ''' <summary>
    ''' The value CPackage_Buttons compares when it looks a button up by GUID.
    ''' </summary>
    Private mstrGUID As String

    Private mudtButtonType As genmPackageButtonType
    Private mudtButtonStyle As genmPackageButtonStyle
    Private mudtButtonPresetIcon As genmPackagePresetIcons

    Private mstrButtonName As String
    Private mstrButtonDescription As String
    Private mstrButtonText As String

    Private mintButtonHeight As Integer
    Private mintButtonWidth As Integer


    'k Anchor and margin specified variables
    Private mblnAnchorTop As Boolean
    Private mblnAnchorLeft As Boolean
    Private mblnAnchorRight As Boolean
    Private mblnAnchorBottom As Boolean

    Private mintTopMargin As Integer
    Private mintLeftMargin As Integer
    Private mintRightMargin As Integer
    Private mintBottomMargin As Integer

    'k While a button is stored on disk as a bitmap,
    'k this value represents the memory handle to the
    'k presentation GDI object
    Private mintButtonCustomIconHandle As Integer
    Private mintButtonCustomUpImageHandle As Integer
    Private mintButtonCustomDownImageHandle As Integer
    Private mintButtonCustomHoverImageHandle As Integer
    Private mintScreenshotHandle As Integer

    'k Is the target application cascade (false) or MDI (true)
    Private mblnAmIMDIWindow As Boolean

    ''' <summary>
    ''' Not set by the constructor, so a new button starts at the enum's zero value.
    ''' </summary>
    Private mudtButtonLocation As genmPackageButtonLocation

    'k Parameter used to puppet Windows XP Themes
    Private mblnIsXPTheme As Boolean

    'k Whenever a toolbar package is being displayed,
    'k this culumation of buttons is snapped to.
    Private mintButtonSnapTop As Integer
    ''' <summary>
    ''' Like the snap top above, these start at 0 and are only read and written through their
    ''' properties.
    ''' </summary>
    Private mintButtonSnapRight As Integer
    Private mintButtonSnapHeight As Integer
#End Region

#Region "Public Properties"
    ''' <summary>
    ''' The properties below map one-to-one onto the private fields with no validation, so any
    ''' value, including a negative size or margin, is stored as given.
    ''' </summary>
    Public Property AnchorLeft() As Boolean
        Get
            AnchorLeft = mblnAnchorLeft
        End Get

        Set(ByVal Value As Boolean)
            mblnAnchorLeft = value
        End Set
    End Property

    Public Property AnchorRight() As Boolean

        Get
            AnchorRight = mblnAnchorRight
        End Get

        Set(ByVal Value As Boolean)
            mblnAnchorRight = value
        End Set
    End Property

    Public Property AnchorTop() As Boolean

        Get
            AnchorTop = mblnAnchorTop
        End Get

        Set(ByVal Value As Boolean)
            mblnAnchorTop = value
        End Set
    End Property

    Public Property AmIMDIWindow() As Boolean
        Get
            AmIMDIWindow = mblnAmIMDIWindow
        End Get

        Set(ByVal Value As Boolean)
            mblnAmIMDIWindow = value
        End Set
    End Property

    Public Property AnchorBottom() As Boolean

        Get
            AnchorBottom = mblnAnchorBottom
        End Get

        Set(ByVal Value As Boolean)
            mblnAnchorBottom = value
        End Set
    End Property

    Public Property BottomMargin() As Integer

        Get
            BottomMargin = mintBottomMargin
        End Get

        Set(ByVal Value As Integer)
            mintBottomMargin = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the reference as given; a button filled by Copy holds the very same picture objects
    ''' as its source.
    ''' </summary>
    Public Property ButtonCustomIcon() As stdole.StdPicture

        Get
            ButtonCustomIcon = mpicButtonCustomIcon
        End Get

        Set(ByVal Value As stdole.StdPicture)
            mpicButtonCustomIcon = value
        End Set
    End Property

    ''' <summary>
    ''' Kept apart from the picture itself, so setting ButtonCustomIcon does not change this value;
    ''' the two have to be kept in step by the caller.
    ''' </summary>
    Public Property ButtonCustomIconHandle() As Integer

        Get
            ButtonCustomIconHandle = mintButtonCustomIconHandle
        End Get

        Set(ByVal Value As Integer)
            mintButtonCustomIconHandle = value
        End Set
    End Property

    Public Property ButtonCustomDownImage() As stdole.StdPicture

        Get
            ButtonCustomDownImage = mpicButtonCustomDownImage
        End Get

        Set(ByVal Value As stdole.StdPicture)
            mpicButtonCustomDownImage = value
        End Set
    End Property

    Public Property ButtonCustomDownImageHandle() As Integer

        Get
            ButtonCustomDownImageHandle = mintButtonCustomDownImageHandle
        End Get

        Set(ByVal Value As Integer)
            mintButtonCustomDownImageHandle = value
        End Set
    End Property

    Public Property ButtonCustomUpImage() As stdole.StdPicture

        Get
            ButtonCustomUpImage = mpicButtonCustomUpImage
        End Get

        Set(ByVal Value As stdole.StdPicture)
            mpicButtonCustomUpImage = value
        End Set
    End Property

    Public Property ButtonCustomUpImageHandle() As Integer

        Get
            ButtonCustomUpImageHandle = mintButtonCustomUpImageHandle
        End Get

        Set(ByVal Value As Integer)
            mintButtonCustomUpImageHandle = value
        End Set
    End Property

    Public Property ButtonCustomHoverImage() As stdole.StdPicture

        Get
            ButtonCustomHoverImage = mpicButtonCustomHoverImage
        End Get

        Set(ByVal Value As stdole.StdPicture)
            mpicButtonCustomHoverImage = value
        End Set
    End Property

    Public Property ButtonCustomHoverImageHandle() As Integer

        Get
            ButtonCustomHoverImageHandle = mintButtonCustomHoverImageHandle
        End Get

        Set(ByVal Value As Integer)
            mintButtonCustomHoverImageHandle = value
        End Set
    End Property

    Public Property ButtonDescription() As String

        Get
            ButtonDescription = mstrButtonDescription
        End Get

        Set(ByVal Value As String)
            mstrButtonDescription = value
        End Set
    End Property

    Public Property ButtonHeight() As Integer
        Get
            ButtonHeight = mintButtonHeight
        End Get

        Set(ByVal Value As Integer)
            mintButtonHeight = value
        End Set
    End Property

    Public Property ButtonLocation() As genmPackageButtonLocation

        Get
            ButtonLocation = mudtButtonLocation
        End Get

        Set(ByVal Value As genmPackageButtonLocation)
            mudtButtonLocation = value
        End Set
    End Property

    Public Property ButtonName() As String
        Get
            ButtonName = mstrButtonName
        End Get

        Set(ByVal Value As String)
            mstrButtonName = value
        End Set
    End Property

    Public Property ButtonPresetIcon() As genmPackagePresetIcons
        Get
            ButtonPresetIcon = mudtButtonPresetIcon
        End Get

        Set(ByVal Value As genmPackagePresetIcons)
            mudtButtonPresetIcon = value
        End Set
    End Property

    Public Property ButtonSnapTop() As Integer

        Get
            ButtonSnapTop = mintButtonSnapTop
        End Get

        Set(ByVal Value As Integer)
            mintButtonSnapTop = value
        End Set
    End Property

    Public Property ButtonSnapRight() As Integer

        Get
            ButtonSnapRight = mintButtonSnapRight
        End Get

        Set(ByVal Value As Integer)
            mintButtonSnapRight = value
        End Set
    End Property

    Public Property ButtonSnapHeight() As Integer

        Get
            ButtonSnapHeight = mintButtonSnapHeight
        End Get

        Set(ByVal Value As Integer)
            mintButtonSnapHeight = value
        End Set
    End Property

    Public Property ButtonStyle() As genmPackageButtonStyle
        Get
            ButtonStyle = mudtButtonStyle
        End Get

        Set(ByVal Value As genmPackageButtonStyle)
            mudtButtonStyle = value
        End Set
    End Property

    Public Property ButtonText() As String
        Get
            ButtonText = mstrButtonText
        End Get

        Set(ByVal Value As String)
            mstrButtonText = value
        End Set
    End Property

    Public Property ButtonType() As genmPackageButtonType
        Get
            ButtonType = mudtButtonType
        End Get

        Set(ByVal Value As genmPackageButtonType)
            mudtButtonType = value
        End Set
    End Property

    Public Property ButtonWidth() As Integer
        Get
            ButtonWidth = mintButtonWidth
        End Get

        Set(ByVal Value As Integer)
            mintButtonWidth = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this passes the same object to the actions, menu items and target application, so
    ''' tracing for the whole button changes with one assignment.
    ''' </summary>
    Property Diagnostics() As CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get

        Set(ByVal Value As CDiag)
            mobjDiagnostics = Value
            mobjPackageActions.Diagnostics = Value
            mobjMenuItems.Diagnostics = Value
            mobjTargetAppInfo.Diagnostics = Value
        End Set
    End Property

    ''' <summary>
    ''' Pushes one tracker into all three children; Copy never calls this setter, so a copied button
    ''' keeps its own tracker.
    ''' </summary>
    Property Dirty() As CDirty
        Get
            Dirty = mobjDirty
        End Get

        Set(ByVal Value As CDirty)
            mobjDirty = Value
            mobjTargetAppInfo.Dirty = Value
            mobjPackageActions.Dirty = Value
            mobjMenuItems.Dirty = Value
        End Set
    End Property

    ''' <summary>
    ''' No format check is made; CPackage_Buttons finds buttons by comparing this string, so two
    ''' buttons given the same value make its lookup return whichever is enumerated first.
    ''' </summary>
    Public Property GUID() As String
        Get
            GUID = mstrGUID
        End Get

        Set(ByVal Value As String)
            mstrGUID = value
        End Set
    End Property

    Public Property IsXPTheme() As Boolean
        Get
            IsXPTheme = mblnIsXPTheme
        End Get

        Set(ByVal Value As Boolean)
            mblnIsXPTheme = value
        End Set
    End Property

    Public Property LeftMargin() As Integer
        Get
            LeftMargin = mintLeftMargin
        End Get

        Set(ByVal Value As Integer)
            mintLeftMargin = value
        End Set
    End Property

    Public ReadOnly Property MenuItems() As CPackage_MenuItems
        Get
            MenuItems = mobjMenuItems
        End Get
    End Property

    Public ReadOnly Property PackageActions() As CPackage_Actions
        Get
            PackageActions = mobjPackageActions
        End Get
    End Property

    Public Property RightMargin() As Integer

        Get
            RightMargin = mintRightMargin
        End Get

        Set(ByVal Value As Integer)
            mintRightMargin = value
        End Set
    End Property

    Public Property Screenshot() As stdole.StdPicture

        Get
            Screenshot = mpicScreenshot
        End Get

        Set(ByVal Value As stdole.StdPicture)
            mpicScreenshot = value
        End Set
    End Property

    Public Property ScreenshotHandle() As Integer

        Get
            ScreenshotHandle = mintScreenshotHandle
        End Get

        Set(ByVal Value As Integer)
            mintScreenshotHandle = value
        End Set
    End Property

    ''' <summary>
    ''' A CAction assigned here keeps whatever Diagnostics and Dirty it already has; assign those
    ''' two properties again afterwards so the new object shares them with the rest of the button.
    ''' </summary>
    Public Property TargetAppInfo() As CAction
        Get
            TargetAppInfo = mobjTargetAppInfo
        End Get

        Set(ByVal Value As CAction)
            mobjTargetAppInfo = value
        End Set
    End Property

    Public Property TopMargin() As Integer

        Get
            TopMargin = mintTopMargin
        End Get

        Set(ByVal Value As Integer)
            mintTopMargin = value
        End Set
    End Property

#End Region

#Region "Public Member Functions"
    ''' <summary>
    ''' Copies every stored value of the source through the public properties, then has the three
    ''' children copy themselves. Diagnostics and Dirty are not copied, so this button keeps its own
    ''' tracing and change tracker.
    ''' </summary>
    Sub Copy(ByRef objSourcePkgBtn As CPackage_Button,
             Optional blnCopyGUID As Boolean = False)
        'Performs a "deep" copy from the source
        'k to the target
        On Error GoTo Failed

        ' By default the target keeps the GUID it was given at construction, so a copy placed in a
        ' collection can be told apart from its source; True makes both buttons carry the same
        ' GUID.
        If blnCopyGUID = True Then
            GUID = objSourcePkgBtn.GUID
        End If

        AmIMDIWindow = objSourcePkgBtn.AmIMDIWindow
        AnchorBottom = objSourcePkgBtn.AnchorBottom
        AnchorLeft = objSourcePkgBtn.AnchorLeft
        AnchorRight = objSourcePkgBtn.AnchorRight
        AnchorTop = objSourcePkgBtn.AnchorTop
        BottomMargin = objSourcePkgBtn.BottomMargin

        ' These assign references, so source and target end up holding the same picture objects,
        ' and a change made to one picture object shows through both buttons.
        ButtonCustomDownImage = objSourcePkgBtn.ButtonCustomDownImage
        ButtonCustomHoverImage = objSourcePkgBtn.ButtonCustomHoverImage
        ButtonCustomIcon = objSourcePkgBtn.ButtonCustomIcon
        ButtonCustomUpImage = objSourcePkgBtn.ButtonCustomUpImage
        Screenshot = objSourcePkgBtn.Screenshot

        ' Handles are copied as plain numbers, so both buttons then name the same underlying
        ' objects.
        ButtonCustomDownImageHandle = objSourcePkgBtn.ButtonCustomDownImageHandle
        ButtonCustomHoverImageHandle = objSourcePkgBtn.ButtonCustomHoverImageHandle
        ButtonCustomIconHandle = objSourcePkgBtn.ButtonCustomIconHandle
        ButtonCustomUpImageHandle = objSourcePkgBtn.ButtonCustomUpImageHandle
        ScreenshotHandle = objSourcePkgBtn.ScreenshotHandle

        ButtonDescription = objSourcePkgBtn.ButtonDescription
        ButtonHeight = objSourcePkgBtn.ButtonHeight
        ButtonName = objSourcePkgBtn.ButtonName
        ButtonPresetIcon = objSourcePkgBtn.ButtonPresetIcon
        ButtonStyle = objSourcePkgBtn.ButtonStyle
        ButtonText = objSourcePkgBtn.ButtonText
        ButtonType = objSourcePkgBtn.ButtonType
        ButtonWidth = objSourcePkgBtn.ButtonWidth

        LeftMargin = objSourcePkgBtn.LeftMargin
        RightMargin = objSourcePkgBtn.RightMargin
        TopMargin = objSourcePkgBtn.TopMargin

        ButtonSnapHeight = objSourcePkgBtn.ButtonSnapHeight
        ButtonSnapRight = objSourcePkgBtn.ButtonSnapRight
        ButtonSnapTop = objSourcePkgBtn.ButtonSnapTop

        ButtonLocation = objSourcePkgBtn.ButtonLocation

        ' blnCopyGUID is forwarded, so the children's GUIDs follow the same rule as this button's.
        MenuItems.Copy(objSourcePkgBtn.MenuItems, blnCopyGUID)
        PackageActions.Copy(objSourcePkgBtn.PackageActions, blnCopyGUID)
        TargetAppInfo.Copy(objSourcePkgBtn.TargetAppInfo, blnCopyGUID, True, False)

        Exit Sub

' A failure is traced when tracing is on, and Resume Next carries on with the statement after the
' one that failed, so one bad value does not stop the rest of the copy.
Failed:
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                    "Error = '" & Err.Number.ToString() & ": " & Err.Description & "'", 0, 0, False, CType(0, genmTraceLineColor), True, False)
            End If
        End If

        Resume Next

    End Sub
#End Region

End Class
