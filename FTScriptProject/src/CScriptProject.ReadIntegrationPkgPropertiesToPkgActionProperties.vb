' Loads saved project settings from a DAO Access database into in-memory objects:
' integration-package and package-action properties, lookup lists with their columns and cell
' values, and PDF connections. Every function sets its result to False first and to True only once
' all reads are done. Each has the same error handler: some error numbers are resumed past, a
' missing file, path or table gives False quietly, and any other error is traced and raised as
' FTError. The functions depend on fields shared across the class: mobjAccessDatabaseHelper for
' property and recordset access, mobjDiagnostics for tracing, and the mobjLookupLists and
' mobjPdfConnections collections, which must exist before their loaders run.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports EvlaRo
Imports FTCollection
Imports GalvoTra
Imports JalriRel
Imports ZallaVel

Imports CyleNo
Imports LansaVik
Imports ZenviZa
Imports ZenveRel

Partial Public Class CScriptProject

#Region "Variable Insert"

#Region "Variable Insert"

    '************************************************************************************************
    '* The following code is inserted during save operations performed by FormsTalk. DO NOT REMOVE *
    '************************************************************************************************
#End Region

#End Region

#Region "Reading functions"


    ''' <summary>
    ''' Fills an existing integration package object from the property rows stored under its GUID.
    ''' The caller owns the object and the open database; nothing is created or closed here.
    ''' </summary>
    Private Function ReadIntegrationPkgProperties(ByRef objScriptProjectDB As DAO.Database, ByRef objIntegrationPkg As CPackage_IntegrationPackage) As Boolean

        On Error GoTo GenericErrorHandler

        ' Stays False on the early exit below and on the missing-file/table path, so the caller
        ' can tell a full read from a failed one.
        ReadIntegrationPkgProperties = False

        ' Both arguments are needed: the database supplies the rows and the package's GUID is the
        ' key for every property lookup.
        If objScriptProjectDB Is Nothing Or objIntegrationPkg Is Nothing Then Exit Function

        With objIntegrationPkg
            ' Each ReadObjectProperty call names the property table by type, the property key and
            ' a default value. The default applies when no stored value is found, so a new package
            ' shows "About" as its about-box title.
            .AboutBoxTitle = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, genmObject_Property_Table.genmObject_Property_Table_GenericStringProperty, "INTEGRATION_PKG_ABOUT_BOX_TITLE", "About", True)
            .AboutBoxText = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, genmObject_Property_Table.genmObject_Property_Table_GenericStringProperty, "INTEGRATION_PKG_ABOUT_BOX_TEXT", "", True)
            ' Icon settings are stored as long values. With nothing stored, the preset icon falls
            ' back to the FT logo.
            .SysTrayPresetIcon = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, genmObject_Property_Table.genmObject_Property_Table_GenericLongProperty, "INTEGRATION_PKG_SYSTRAY_PRESET_ICON", genmPackagePresetIcons.genmPackagePresetIcon_FTLogo, True)
            .AboutBoxLogoOnly = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, genmObject_Property_Table.genmObject_Property_Table_GenericBooleanProperty, "INTEGRATION_PKG_ABOUT_BOX_LOGO_ONLY", False, True)
            .AboutBoxLogoPath = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, genmObject_Property_Table.genmObject_Property_Table_GenericStringProperty, "INTEGRATION_PKG_ABOUT_BOX_LOGO_PATH", "", True)
            .DeploymentNotes = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, genmObject_Property_Table.genmObject_Property_Table_GenericStringProperty, "INTEGRATION_PKG_DEPLOYMENT_NOTES", "", True)
            ' With no stored version, the deployment version starts at 1, not 0.
            .DeploymentVersion = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, genmObject_Property_Table.genmObject_Property_Table_GenericLongProperty, "INTEGRATION_PKG_DEPLOYMENT_VERSION", 1, True)
            ' Images are read with a separate helper call. The handle is copied only when an image
            ' came back, so a package with no stored logo keeps its current AboutBoxLogoHandle.
            .AboutBoxLogo = mobjAccessDatabaseHelper.ReadImageObjProperty(objScriptProjectDB, .GUID, "INTEGRATION_PKG_ABOUT_BOX_LOGO", True)
            If Not .AboutBoxLogo Is Nothing Then
                .AboutBoxLogoHandle = .AboutBoxLogo.Handle
            End If
            ' Same pattern as the logo: the custom tray icon's handle is taken only when an image
            ' was found.
            .SysTrayCustomIcon = mobjAccessDatabaseHelper.ReadImageObjProperty(objScriptProjectDB, .GUID, "INTEGRATION_PKG_SYSTRAY_CUSTOM_ICON", True)
            If Not .SysTrayCustomIcon Is Nothing Then
                .SysTrayCustomIconHandle = .SysTrayCustomIcon.Handle
            End If
        End With

        ' Reached after resumed errors too, so True means the sequence finished, not that every
        ' property was read.
        ReadIntegrationPkgProperties = True

' Shared exit for the normal path and the handler's GoTo jumps. No local resources are held, so
' nothing needs to be released.
GenericErrorExit:

        On Error Resume Next

        Exit Function

GenericErrorHandler:
        Dim ErrNumber As Integer
        Dim ErrDescription As String
        ErrNumber = Err.Number
        ErrDescription = Err.Description

        Select Case ErrNumber

            ' Resume Next goes on with the statement after the failing one. The property being
            ' read then keeps its previous value, and the read carries on.
            Case 3420 ' Object invalid or not set 

                Resume Next

            Case 94 ' Invalid use of Null

                Resume Next

            ' These errors mean the database or table is not there. The function returns False
            ' without tracing or raising an event.
            Case 3024, 3044, 3078 ' Could not find file, Path not found, Cannot find table or query name
                ReadIntegrationPkgProperties = False
                GoTo GenericErrorExit

            Case Else

                ' Tracing happens only when diagnostics exist and tracing is on. The FTError event
                ' below is raised either way.
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), ErrNumber, ErrDescription, 0, genmTraceLineColor.genmTraceLineColor_Red)
                    End If
                End If
                ' Reports the error to subscribers with the method name, then leaves through the
                ' common exit with the result still False.
                RaiseEvent FTError(Err.Description, System.Reflection.MethodBase.GetCurrentMethod().ToString, ErrNumber, MsgBoxStyle.Exclamation)
                GoTo GenericErrorExit

        End Select

    End Function

    ''' <summary>
    ''' Builds CLookupList objects from three tables: LookupLists for the lists, LookupListCols for
    ''' each list's columns (joined on ListID) and LookupListColValues for each column's cells
    ''' (joined on ListColumnID). Each finished list is added to mobjLookupLists.
    ''' </summary>
    Private Function ReadLookupLists(ByRef objScriptProjectDB As DAO.Database) As Boolean

        Dim objRecordset As DAO.Recordset = Nothing
        Dim objLookupListsRS As DAO.Recordset = Nothing
        Dim objLookupListColValsRS As DAO.Recordset = Nothing

        Dim strSQL As String = String.Empty

        Dim objLookupList As CLookupList = Nothing
        Dim objLookupListCol As CLookupListCol = Nothing

        Dim lngListColID As Integer

        Dim intColCount As Integer
        Dim intRowCount As Integer

        Dim strColValue As String = String.Empty

        Dim lngColumn As Integer
        Dim lngRow As Integer
        ' Ensures InitializeRecordset runs at most once per list. It is reset after each list's
        ' columns are read, so the next list sizes its own storage.
        Dim blnRecordsetInitialized As Boolean = False

        On Error GoTo GenericErrorHandler

        ReadLookupLists = False

        ' Cut out the loading if the LookupLists object is missing
        If mobjLookupLists Is Nothing Then
            ' With no collection to fill, the function writes a traced notice and returns False.
            ' This return skips the exit block, so no load-complete event fires.
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.genmTraceLineColor_Black)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "mobjLookupLists Is Nothing -> Abort reading in Lookup Lists!", 0, 0, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)
                    mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.genmTraceLineColor_Black)
                End If
            End If
            Exit Function
        End If

        '  Read in the root table LookupLists into a recordset
        strSQL = "SELECT * FROM LookupLists"
        ' A dynaset is opened so the DAO record count can be read after MoveLast in the nested
        ' queries.
        objRecordset = objScriptProjectDB.OpenRecordset(strSQL, DAO.RecordsetTypeEnum.dbOpenDynaset)

        With objRecordset

            ' An empty LookupLists table leaves mobjLookupLists unchanged and still ends with
            ' True.
            If mobjAccessDatabaseHelper.IsEmptyRecordset(objRecordset) = False Then
                .MoveFirst()
                Do Until .EOF

                    objLookupList = New CLookupList

                    If IsDBNull(objRecordset.Fields("LISTNAME").Value) = False Then
                        objLookupList.Name = objRecordset.Fields("LISTNAME").Value
                    Else
                        objLookupList.Name = ""
                    End If

                    If IsDBNull(objRecordset.Fields("DESCRIPTION").Value) = False Then
                        objLookupList.Description = objRecordset.Fields("DESCRIPTION").Value
                    Else
                        objLookupList.Description = ""
                    End If

                    ' LISTGUID and LISTTYPE are copied without the null check that LISTNAME and
                    ' DESCRIPTION get.
                    objLookupList.GUID = objRecordset.Fields("LISTGUID").Value

                    objLookupList.ListType = objRecordset.Fields("LISTTYPE").Value

                    '  Now read in the columns for every lookup list
                    strSQL = "SELECT * FROM LookupListCols WHERE ListID = " & CInt(objRecordset.Fields("LISTID").Value)
                    ' One column query is run per list row. A list with no column rows is still
                    ' added to the collection, with no columns and no initialized storage.
                    objLookupListsRS = objScriptProjectDB.OpenRecordset(strSQL, DAO.RecordsetTypeEnum.dbOpenDynaset)

                    With objLookupListsRS
                        If mobjAccessDatabaseHelper.IsEmptyRecordset(objLookupListsRS) = False Then

                            ' DAO does not report a dynaset's full record count until the last
                            ' record is reached. Moving to the end and back makes intColCount the
                            ' real number of columns.
                            If .EOF = False Then
                                .MoveLast()
                            End If
                            intColCount = .RecordCount
                            If Not .BOF Then
                                .MoveFirst()
                            End If

                            Do Until .EOF
                                objLookupListCol = New CLookupListCol

                                ' ColumnName, ColumnOrder, ColumnWidthInTwips and ISHIDDEN are
                                ' converted with CStr, CInt and CBool. Only ExceptionValue has its
                                ' null mapped to an empty string.
                                objLookupListCol.ColumnName = CStr(objLookupListsRS.Fields("ColumnName").Value)
                                objLookupListCol.ColumnOrder = CInt(objLookupListsRS.Fields("ColumnOrder").Value)

                                If IsDBNull(objLookupListsRS.Fields("ExceptionValue").Value) = False Then
                                    objLookupListCol.ExceptionValue = CStr(objLookupListsRS.Fields("ExceptionValue").Value)
                                Else
                                    objLookupListCol.ExceptionValue = ""
                                End If
                                objLookupListCol.ColumnWidthInTwips = CInt(objLookupListsRS.Fields("ColumnWidthInTwips").Value)
                                objLookupListCol.IsHidden = CBool(objLookupListsRS.Fields("ISHIDDEN").Value)

                                ' The column's ID is saved before the column object is released.
                                ' It is needed for the value query that follows.
                                lngListColID = CInt(objLookupListsRS.Fields("ListColumnID").Value)

                                ' The column is added before its values are read, so column
                                ' objects keep the order of LookupListCols rows and not
                                ' ColumnOrder.
                                objLookupList.Columns.AddLookupListColByObject(objLookupListCol)
                                objLookupListCol = Nothing

                                '  Now read in the values for every lookup list column
                                strSQL = "SELECT * FROM LookupListColValues WHERE ListColumnID = " & lngListColID
                                ' One value query is run per column. This recordset is closed and
                                ' released at the end of each pass, so only the current one can
                                ' still be open if an error jumps to the exit.
                                objLookupListColValsRS = objScriptProjectDB.OpenRecordset(strSQL, DAO.RecordsetTypeEnum.dbOpenDynaset)

                                With objLookupListColValsRS
                                    If mobjAccessDatabaseHelper.IsEmptyRecordset(objLookupListColValsRS) = False Then

                                        If .EOF = False Then
                                            .MoveLast()
                                        End If
                                        ' The row count is taken from the first column that has
                                        ' values. For a list with 3 columns whose first non-empty
                                        ' column holds 5 value rows, storage is sized by
                                        ' InitializeRecordset(3, 5).
                                        intRowCount = .RecordCount
                                        If Not .BOF Then
                                            .MoveFirst()
                                        End If

                                        ' Columns after the first one with values do not resize
                                        ' the storage. Their values go into the grid that was
                                        ' already sized.
                                        If blnRecordsetInitialized = False Then
                                            objLookupList.InitializeRecordset(intColCount, intRowCount)
                                            blnRecordsetInitialized = True
                                        End If

                                        If mobjAccessDatabaseHelper.IsEmptyRecordset(objLookupListColValsRS) = False Then
                                            Do Until .EOF
                                                If IsDBNull(objLookupListColValsRS.Fields("TheValue").Value) = False Then
                                                    strColValue = objLookupListColValsRS.Fields("TheValue").Value
                                                Else
                                                    strColValue = ""
                                                End If
                                                ' Each cell's position comes from the stored
                                                ' ValueColumn and ValueRow fields, not from the
                                                ' order in which rows are read.
                                                lngColumn = CInt(objLookupListColValsRS.Fields("ValueColumn").Value)
                                                lngRow = CInt(objLookupListColValsRS.Fields("ValueRow").Value)

                                                ' Row is passed before column here, the reverse of
                                                ' the argument order of InitializeRecordset.
                                                objLookupList.StoreValue(lngRow, lngColumn, strColValue)

                                                .MoveNext()
                                            Loop
                                        End If
                                    End If
                                    .Close()
                                End With
                                objLookupListColValsRS = Nothing

                                .MoveNext()
                            Loop
                            ' Reset only inside the non-empty branch. A list without columns never
                            ' sets the flag, so the flag is still False when the next list starts.
                            blnRecordsetInitialized = False
                        End If
                        .Close()
                    End With
                    objLookupListsRS = Nothing

                    ' The list is added only after all its columns and values are loaded.
                    mobjLookupLists.AddLookupListByObject(objLookupList)
                    objLookupList = Nothing

                    .MoveNext()
                Loop
            End If
        End With

        ' Resumed errors inside the loops do not stop this assignment, so True means the loops
        ' finished.
        ReadLookupLists = True

GenericErrorExit:

        ' The root recordset is still open on the normal path, because it is not closed inside the
        ' With block. This exit closes it on every path.
        If objRecordset Is Nothing = False Then
            objRecordset.Close()
            objRecordset = Nothing
        End If

        On Error Resume Next

        ' The nested recordsets are still set only if an error jumped here during their pass. On
        ' the normal path they were already closed and set to Nothing.
        If objLookupListColValsRS Is Nothing = False Then
            objLookupListColValsRS.Close()
            objLookupListColValsRS = Nothing
        End If
        If objLookupListsRS Is Nothing = False Then
            objLookupListsRS.Close()
            objLookupListsRS = Nothing
        End If

        objLookupListCol = Nothing
        objLookupList = Nothing

        '  Trigger the load complete event.
        '  As done at other places, the form triggers this event for us in good old VB6. 
        '  We get no event from there, so this becomes our only API entry point
        If Not mobjLookupLists Is Nothing Then
            ' Fires on success, on the missing-file/table path and after reported errors alike,
            ' whenever the collection exists.
            mobjLookupLists.TriggerLoadComplete()
        End If

        Exit Function

GenericErrorHandler:

        Dim ErrNumber As Integer
        Dim ErrDescription As String
        ErrNumber = Err.Number
        ErrDescription = Err.Description

        Select Case ErrNumber

            ' Resumed like the two cases below. The failing statement is skipped and loading goes
            ' on.
            Case 3265

                Resume Next

            Case 3420 ' Object invalid or not set 

                Resume Next

            Case 94 ' Invalid use of Null

                Resume Next

            ' Returns False, but the exit block still closes recordsets and fires the
            ' load-complete event.
            Case 3024, 3044, 3078 ' Could not find file, Path not found, Cannot find table or query name
                ReadLookupLists = False
                GoTo GenericErrorExit

            Case Else

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), ErrNumber, ErrDescription, 0, genmTraceLineColor.genmTraceLineColor_Red)
                    End If
                End If
                RaiseEvent FTError(Err.Description, System.Reflection.MethodBase.GetCurrentMethod().ToString, ErrNumber, MsgBoxStyle.Exclamation)
                GoTo GenericErrorExit

        End Select

    End Function

    ''' <summary>
    ''' Reads every row of PDFConnections into CPdfConnection objects, adds them to
    ''' mobjPdfConnections, and then calls SynchIPDDomDocRefs on the filled collection.
    ''' </summary>
    Private Function ReadPDFConnections(ByRef objScriptProjectDB As DAO.Database) As Boolean

        Dim objRecordset As DAO.Recordset = Nothing

        Dim strSQL As String = String.Empty

        Dim objPdfConnection As CPdfConnection = Nothing

        On Error GoTo GenericErrorHandler

        ReadPDFConnections = False

        ' Cut out the loading if the PdfConnections object is missing
        If mobjPdfConnections Is Nothing Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.genmTraceLineColor_Black)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "mobjPdfConnections Is Nothing -> Abort reading in PDF Connections!", 0, 0, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)
                    mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.genmTraceLineColor_Black)
                End If
            End If
            Exit Function
        End If

        '  Read in the root table PdfConnections into a recordset
        strSQL = "SELECT * FROM PDFConnections"
        ' Returns False with a traced notice, and without reading, if mobjPdfConnections does not
        ' exist.
        objRecordset = objScriptProjectDB.OpenRecordset(strSQL, DAO.RecordsetTypeEnum.dbOpenDynaset)

        With objRecordset

            If mobjAccessDatabaseHelper.IsEmptyRecordset(objRecordset) = False Then
                .MoveFirst()
                Do Until .EOF
                    objPdfConnection = New CPdfConnection
                    ' LETTER and PDFNAME are copied as stored. Only NOTE has its null mapped to an
                    ' empty string.
                    objPdfConnection.Letter = objRecordset.Fields("LETTER").Value
                    objPdfConnection.PdfName = objRecordset.Fields("PDFNAME").Value
                    If IsDBNull(.Fields("NOTE").Value) = False Then
                        objPdfConnection.Note = objRecordset.Fields("NOTE").Value
                    Else
                        objPdfConnection.Note = ""
                    End If
                    ' Each connection is added as soon as its fields are set. Rows are added in
                    ' recordset order.
                    mobjPdfConnections.AddPdfConnectionByObject(objPdfConnection)
                    .MoveNext()
                    objPdfConnection = Nothing
                Loop
            End If
            .Close()
        End With

        ' Called once, after all rows are added and even when the table was empty. It is skipped
        ' when a missing-file/table error jumps straight to the exit.
        mobjPdfConnections.SynchIPDDomDocRefs()

        ' Like the other readers, True here still allows for errors resumed past during the loop.
        ReadPDFConnections = True

GenericErrorExit:

        ' Shared cleanup for every path. It runs before On Error Resume Next, so it is still
        ' covered by the error handler.
        If objRecordset Is Nothing = False Then
            objRecordset.Close()
            objRecordset = Nothing
        End If

        ' Do not report errors in this exit phase

        On Error Resume Next

        objPdfConnection = Nothing

        Exit Function

GenericErrorHandler:

        Dim ErrNumber As Integer
        Dim ErrDescription As String
        ErrNumber = Err.Number
        ErrDescription = Err.Description

        Select Case ErrNumber

            Case 3265

                Resume Next

            Case 3420 ' Object invalid or not set 

                Resume Next

            Case 94 ' Invalid use of Null

                Resume Next

            ' Returns False without tracing or raising FTError, as in the other readers.
            Case 3024, 3044, 3078 ' Could not find file, Path not found, Cannot find table or query name
                ReadPDFConnections = False
                GoTo GenericErrorExit

            Case Else

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), ErrNumber, ErrDescription, 0, genmTraceLineColor.genmTraceLineColor_Red)
                    End If
                End If
                RaiseEvent FTError(Err.Description, System.Reflection.MethodBase.GetCurrentMethod().ToString, ErrNumber, MsgBoxStyle.Exclamation)
                GoTo GenericErrorExit

        End Select
    End Function

    ''' <summary>
    ''' Reads a package action's type, order and extended properties, all keyed by the action's
    ''' GUID. The caller supplies both the open database and the action object.
    ''' </summary>
    Private Function ReadPkgActionProperties(ByRef objScriptProjectDB As DAO.Database, ByRef objPkgAction As CPackage_Action) As Boolean

        On Error GoTo GenericErrorHandler

        ReadPkgActionProperties = False

        If objScriptProjectDB Is Nothing Or objPkgAction Is Nothing Then Exit Function

        With objPkgAction
            ' With no stored type, the action defaults to the Submodule type.
            .PackageActionType = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, genmObject_Property_Table.genmObject_Property_Table_GenericLongProperty, "PKG_ACTION_TYPE", genmPackageActionTypes.genmPackageActionType_Submodule, True)
            ' With no stored order, the order is 0.
            .Order = mobjAccessDatabaseHelper.ReadObjectProperty(objScriptProjectDB, .GUID, genmObject_Property_Table.genmObject_Property_Table_GenericLongProperty, "PKG_ACTION_ORDER", 0, True)
            ' Unlike the scalar reads above, this call fills the action's ExtProp object in place
            ' rather than returning a value.
            mobjAccessDatabaseHelper.ReadExtendedObjectProperties(objScriptProjectDB, .ExtProp, .GUID)
        End With

        ' Resumed errors can leave individual properties unread while the result is still True.
        ReadPkgActionProperties = True

GenericErrorExit:

        On Error Resume Next

        Exit Function

GenericErrorHandler:
        Dim ErrNumber As Integer
        Dim ErrDescription As String
        ErrNumber = Err.Number
        ErrDescription = Err.Description

        Select Case ErrNumber

            Case 3420 ' Object invalid or not set 

                Resume Next

            Case 94 ' Invalid use of Null

                Resume Next

            ' A missing database, path or table gives False quietly. Other errors are traced and
            ' raised as FTError below.
            Case 3024, 3044, 3078 ' Could not find file, Path not found, Cannot find table or query name
                ReadPkgActionProperties = False
                GoTo GenericErrorExit

            Case Else

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn = True Then
                        mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), ErrNumber, ErrDescription, 0, genmTraceLineColor.genmTraceLineColor_Red)
                    End If
                End If
                RaiseEvent FTError(Err.Description, System.Reflection.MethodBase.GetCurrentMethod().ToString, ErrNumber, MsgBoxStyle.Exclamation)
                GoTo GenericErrorExit

        End Select

    End Function

#End Region

End Class
