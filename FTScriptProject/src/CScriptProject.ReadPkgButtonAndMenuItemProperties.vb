' These methods fill a package button object and a package menu item object with settings stored
' in a script-project DAO database. Each setting is looked up by the object's GUID through
' mobjAccessDatabaseHelper, from a main, meta or common property table, and image blobs are read
' separately so their handles can be cached beside them. Both methods share one error scheme:
' errors 3420 and 94 skip the failing statement, file and path errors end the method with False
' and no report, and any other error is traced and raised as FTError. The caller must supply an
' open database and an object whose GUID is already set.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Imports System.IO
Imports EvlaRo.CDiag
Imports FTWin32.FTWin32
Imports FTTechBrowser.CTechBrowser
Imports ZenveRel
Imports GalvoTra
Imports JalriRel.CGeneric_AccessDatabase
Imports FTCollection
Imports FTCollection.CCollection
Imports JalriRel.CTest
Imports JalriRel.CDialogs
Imports FTScriptProjectDAO
Imports FTTimer.CTimer
Imports ZenviZa
Imports JalriRel.CModuleHelper

Partial Public Class CScriptProject

#Region "Fields/Properties"

#End Region


#Region "Events"

#End Region

#Region "IScriptProjectPackage"

    ''' <summary>
    ''' Copies every stored button setting onto objPkgBtn and returns True when the whole With block
    ''' is passed. A statement skipped by the 3420/94 handler still lets the method return True, so
    ''' a True result does not prove that every property was read.
    ''' </summary>
    Private Function ReadPkgBtnProperties(ByRef objScriptProjectDB As DAO.Database, ByRef objPkgBtn As CPackage_Button) As Boolean

        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        On Error GoTo ErrorHandler

        ' False is set first so that the null-argument exit and every error path that jumps to
        ' ErrExit report failure without setting it again.
        ReadPkgBtnProperties = False

        ' Or evaluates both operands, which is harmless here because each one is only an Is
        ' Nothing test.
        If objScriptProjectDB Is Nothing Or objPkgBtn Is Nothing Then Exit Function

        With objPkgBtn

            ' Each read passes the GUID, the table to search, the stored key, a value of the
            ' target property's own kind and True. The key strings must match what was written to
            ' the database exactly, so renaming one makes existing projects lose that setting.
            .ButtonType = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, GalvoTra.genmObject_Property_Table.genmMain_Property_Table, "PKG_BTN_BUTTON_TYPE", GalvoTra.genmPackageButtonType.genmPackageButtonType_empty, True)
            .ButtonStyle = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, GalvoTra.genmObject_Property_Table.genmMain_Property_Table, "PKG_BTN_BUTTON_STYLE", GalvoTra.genmPackageButtonStyle.genmPackageButtonStyle_empty, True)
            .ButtonPresetIcon = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, GalvoTra.genmObject_Property_Table.genmMain_Property_Table, "PKG_BTN_PRESET_ICON", GalvoTra.genmPackagePresetIcons.genmPackagePresetIcons_Empty, True)

            .ButtonName = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, GalvoTra.genmObject_Property_Table.genmMeta_Property_Table, "PKG_BTN_BUTTON_NAME", "", True)
            .ButtonDescription = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, GalvoTra.genmObject_Property_Table.genmMeta_Property_Table, "PKG_BTN_BUTTON_DESC", "", True)
            .ButtonText = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, GalvoTra.genmObject_Property_Table.genmMeta_Property_Table, "PKG_BTN_BUTTON_TEXT", "", True)

            ' Height and width pass fixed nonzero numbers, while the margins and snap values below
            ' pass 0.
            .ButtonHeight = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, GalvoTra.genmObject_Property_Table.genmMain_Property_Table, "PKG_BTN_BUTTON_HEIGHT", 375, True)
            .ButtonWidth = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, GalvoTra.genmObject_Property_Table.genmMain_Property_Table, "PKG_BTN_BUTTON_WIDTH", 1095, True)

            ' The anchor flags come from the common table, not the main one. Top and left pass
            ' True, and right and bottom pass False.
            .AnchorTop = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, GalvoTra.genmObject_Property_Table.genmCommon_Property_Table, "PKG_BTN_ANCHOR_TOP", True, True)
            .AnchorLeft = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, GalvoTra.genmObject_Property_Table.genmCommon_Property_Table, "PKG_BTN_ANCHOR_LEFT", True, True)
            .AnchorRight = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, GalvoTra.genmObject_Property_Table.genmCommon_Property_Table, "PKG_BTN_ANCHOR_RIGHT", False, True)
            .AnchorBottom = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, GalvoTra.genmObject_Property_Table.genmCommon_Property_Table, "PKG_BTN_ANCHOR_BOTTOM", False, True)

            ' The top margin key ends in _APP, unlike the other three margin keys, so it cannot be
            ' built from the same pattern as its neighbours.
            .TopMargin = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, GalvoTra.genmObject_Property_Table.genmMain_Property_Table, "PKG_BTN_TOP_MARGIN_APP", 0, True)
            .LeftMargin = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, GalvoTra.genmObject_Property_Table.genmMain_Property_Table, "PKG_BTN_LEFT_MARGIN", 0, True)
            .RightMargin = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, GalvoTra.genmObject_Property_Table.genmMain_Property_Table, "PKG_BTN_RIGHT_MARGIN", 0, True)
            .BottomMargin = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, GalvoTra.genmObject_Property_Table.genmMain_Property_Table, "PKG_BTN_BOTTOM_MARGIN", 0, True)

            .ButtonSnapHeight = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, GalvoTra.genmObject_Property_Table.genmMain_Property_Table, "PKG_BTN_SNAP_HEIGHT", 0, True)
            .ButtonSnapRight = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, GalvoTra.genmObject_Property_Table.genmMain_Property_Table, "PKG_BTN_SNAP_RIGHT", 0, True)
            .ButtonSnapTop = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, GalvoTra.genmObject_Property_Table.genmMain_Property_Table, "PKG_BTN_SNAP_TOP", 0, True)

            .ButtonLocation = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, GalvoTra.genmObject_Property_Table.genmMain_Property_Table, "PKG_BTN_LOCATION", GalvoTra.genmPackageButtonLocation.genmPackageButtonLocation_empty, True)

            ' AmIMDIWindow is read from the common table with False passed.
            .AmIMDIWindow = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, GalvoTra.genmObject_Property_Table.genmCommon_Property_Table, "PKG_BTN_AmIMDIWindow", False, True)

            ' Images are read with ReadImageObjProperty, which takes no table argument. A handle
            ' is copied only when an image came back, so for a missing image the handle property
            ' keeps whatever value it held before this call.
            .ButtonCustomIcon = mobjAccessDatabaseHelper.ReadImageObjProperty(objScriptProjectDB, .GUID, "PKG_BTN_BUTTON_CUSTOM_ICON", True)
            If False = (.ButtonCustomIcon Is Nothing) Then .ButtonCustomIconHandle = .ButtonCustomIcon.Handle

            .ButtonCustomUpImage = mobjAccessDatabaseHelper.ReadImageObjProperty(objScriptProjectDB, .GUID, "PKG_BTN_BUTTON_CUSTOM_UP_IMG", True)
            If False = (.ButtonCustomUpImage Is Nothing) Then .ButtonCustomUpImageHandle = .ButtonCustomUpImage.Handle

            .ButtonCustomDownImage = mobjAccessDatabaseHelper.ReadImageObjProperty(objScriptProjectDB, .GUID, "PKG_BTN_BUTTON_CUSTOM_DOWN_IMG", True)
            If False = (.ButtonCustomDownImage Is Nothing) Then .ButtonCustomDownImageHandle = .ButtonCustomDownImage.Handle

            .ButtonCustomHoverImage = mobjAccessDatabaseHelper.ReadImageObjProperty(objScriptProjectDB, .GUID, "PKG_BTN_BUTTON_CUSTOM_HOVER_IMG", True)
            If False = (.ButtonCustomHoverImage Is Nothing) Then .ButtonCustomHoverImageHandle = .ButtonCustomHoverImage.Handle

            ' The screenshot follows the same image-then-handle step as the four button images.
            .Screenshot = mobjAccessDatabaseHelper.ReadImageObjProperty(objScriptProjectDB, .GUID, "PKG_BTN_SCREENSHOT", True)
            If False = (.Screenshot Is Nothing) Then .ScreenshotHandle = .Screenshot.Handle

        End With

        ReadPkgBtnProperties = True

' On Error Resume Next here keeps anything on the exit path from re-entering the handler.
ErrExit:
        On Error Resume Next
        Exit Function

ErrorHandler:

        ' The number and description are saved at once, because later statements in the handler
        ' can reset Err.
        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description

        Select Case lngErrorNumber


            ' Resume Next continues at the statement after the one that failed. The property being
            ' assigned stays unchanged, and the remaining reads still run.
            Case 3420, 94 'Object invalid or no longer set, Invalid use of Null
                Resume Next

            ' A missing file, a bad path or an invalid name ends the read quietly with False.
            ' Nothing is traced and no event is raised.
            Case 3024, 3044, 3078 'File not found, Bad Path, Invalid filename
                ReadPkgBtnProperties = False
                GoTo ErrExit

            ' A trace line is written only when a diagnostics object exists and tracing is on.
            ' FTError is raised in every case, and then the method returns False.
            Case Else
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrorNumber, strErrorDescription, 0, GalvoTra.genmTraceLineColor.genmTraceLineColor_Red)
                End If
                RaiseEvent FTError(Err.Description, System.Reflection.MethodBase.GetCurrentMethod.ToString, lngErrorNumber, 48)
                GoTo ErrExit

        End Select

    End Function

    ''' <summary>
    ''' Fills objPkgMenuItem the same way ReadPkgBtnProperties fills a button and returns True on
    ''' reaching the end. It has fewer settings and only one image.
    ''' </summary>
    Private Function ReadPkgMenuItemProperties(ByRef objScriptProjectDB As DAO.Database, ByRef objPkgMenuItem As CPackage_MenuItem) As Boolean

        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        On Error GoTo ErrorHandler

        ReadPkgMenuItemProperties = False

        ' Jumping to ErrExit ends the method with the False set just above, just as Exit Function
        ' does in the button reader.
        If objScriptProjectDB Is Nothing Or objPkgMenuItem Is Nothing Then GoTo ErrExit

        With objPkgMenuItem

            .MenuItemType = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, GalvoTra.genmObject_Property_Table.genmMain_Property_Table, "PKG_MENUITEM_TYPE", GalvoTra.genmPackageMenuItemType.genmPackageMenuItemType_Empty, True)

            .ItemHideable = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, GalvoTra.genmObject_Property_Table.genmCommon_Property_Table, "PKG_MENUITEM_HIDEABLE", False, True)

            ' Visible and VisibleDefault are stored under separate keys, and True is passed for
            ' both, so the current visibility and its default can differ.
            .Visible = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, GalvoTra.genmObject_Property_Table.genmCommon_Property_Table, "PKG_MENUITEM_VISIBLE", True, True)
            .VisibleDefault = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, GalvoTra.genmObject_Property_Table.genmCommon_Property_Table, "PKG_MENUITEM_VISIBLE_DEFAULT", True, True)

            ' Level and order are numbers read from the main table with 0 passed.
            .ItemLevel = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, GalvoTra.genmObject_Property_Table.genmMain_Property_Table, "PKG_MENUITEM_LEVEL", 0, True)
            .ItemOrder = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, GalvoTra.genmObject_Property_Table.genmMain_Property_Table, "PKG_MENUITEM_ORDER", 0, True)

            .ItemText = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, GalvoTra.genmObject_Property_Table.genmMeta_Property_Table, "PKG_MENUITEM_TEXT", "", True)
            .ItemPresetIcon = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, GalvoTra.genmObject_Property_Table.genmMain_Property_Table, "PKG_MENUITEM_PRESET_ICON", GalvoTra.genmPackagePresetIcons.genmPackagePresetIcons_Empty, True)
            ' The custom icon key contains BUTTON even though it belongs to a menu item, and it
            ' must be kept exactly as written to match stored data.
            .ItemCustomIcon = mobjAccessDatabaseHelper.ReadImageObjProperty(objScriptProjectDB, .GUID, "PKG_MENUITEM_BUTTON_CUSTOM_ICON", True)
            If False = (.ItemCustomIcon Is Nothing) Then .ItemCustomIconHandle = .ItemCustomIcon.Handle
        End With

        ReadPkgMenuItemProperties = True

ErrExit:
        On Error Resume Next
        Exit Function

ErrorHandler:

        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description

        Select Case lngErrorNumber


            ' As in the button reader, the failing assignment is skipped and the method can still
            ' return True.
            Case 3420, 94 'Object invalid or no longer set, Invalid use of Null
                Resume Next

            ' This path returns False without a trace or an event.
            Case 3024, 3044, 3078 'File not found, Bad Path, Invalid filename
                ReadPkgMenuItemProperties = False
                GoTo ErrExit

            ' This path traces only when tracing is on, always raises FTError, and then returns
            ' False.
            Case Else
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrorNumber, strErrorDescription, 0, GalvoTra.genmTraceLineColor.genmTraceLineColor_Red)
                End If
                RaiseEvent FTError(Err.Description, System.Reflection.MethodBase.GetCurrentMethod.ToString, lngErrorNumber, 48)
                GoTo ErrExit

        End Select

    End Function

#End Region

End Class
