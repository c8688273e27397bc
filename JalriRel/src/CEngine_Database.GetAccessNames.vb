' Returns a comma-separated list of table names from an Access database file, choosing one of
' three paths. When mblnUseDSN is False it defers to GetSheetNames with the Access connection
' type. Otherwise the file's extension decides between an ODBC .mdb driver string, which is
' validated and read through the Win32 helper, and an ADODB connection whose table schema is
' walked to build the list. Both normal completion and the error handler pass through CleanUp,
' which closes whatever recordset and connection were opened. Trace calls happen only when a
' diagnostics object exists and tracing is on.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports GalvoTra
Imports FTWin32
Partial Public Class CEngine_Database

#Region "CDB Methods And Events Exposed To The Outside World"

#Region "Custom Type Definitions: Structures, Classes (Non-Windows API), and Enums"

#End Region

#Region "Pass-Through Properties for Developer Access to CDB Exposed Objects"

#End Region

#Region "Client-Settable Properties"

#End Region

#Region "Custom Methods For General Access Database Work - Other"
#Region "Private Methods"
#End Region

#End Region

#Region "Transactions"


#End Region

#End Region

#Region "DAO 3.6 (Office 2000 and 98) Specific Methods"
#End Region

#Region "CDB Variable Declarations"
    ''' <summary>
    ''' Helper used for DSN validation, ODBC table listing and RemoveChar; both mblnUseDSN branches
    ''' call it without a Nothing check, so a missing helper raises an error that the handler turns
    ''' into an empty result.
    ''' </summary>
    Private mobjFTWin32 As FTWin32.CWin32Helper
    ''' <summary>
    ''' Optional; every trace call first checks it is not Nothing and that IsTraceOn is True.
    ''' </summary>
    Private mobjDiagnostics As EvlaRo.CDiag

    ''' <summary>
    ''' False routes GetAccessNames to GetSheetNames; True selects one of the driver-string
    ''' branches.
    ''' </summary>
    Private mblnUseDSN As Boolean

    ''' <summary>
    ''' Raised with the rejected .mdb connection string just before GetAccessNames returns an empty
    ''' string.
    ''' </summary>
    Public Event DSNInvalid As DSNInvalidEventHandler

#End Region

#Region "MS ACESS Specific Code (Including DAO Properties and Methods"

    Function GetAccessNames(strAccessFilePath As String) As String

        Dim strTableName As String
        Dim strDSN As String = String.Empty

        Dim vaTBLs As Object() = Nothing
        Dim lngIndex As Integer = 0
        Dim lngItem As Integer
        Dim blnIsAccdb As Boolean
        Dim strCleanTableName As String = String.Empty
        Dim objConnection As ADODB.Connection = Nothing
        Dim objRecordset As ADODB.Recordset = Nothing

        ' Any runtime error from here on jumps to ErrorHandler, which blanks the result and still
        ' runs CleanUp.
        On Error GoTo ErrorHandler

        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 1)

        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Inbound params -> (strAccessFilePath='" & strAccessFilePath & "')", 1)

        ' Preset so that any early jump to CleanUp returns an empty string rather than Nothing.
        GetAccessNames = ""

        If Not mblnUseDSN Then
            If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mblnUseDSN = False -> Bef Call to -> GetSheetNames(" & strAccessFilePath & ", ConTypeToConStr(genmDataSourceType.Access) = " & ConTypeToConStr(genmDataSourceType.Access) & ")", 1)
            GetAccessNames = GetSheetNames(strAccessFilePath, ConTypeToConStr(genmDataSourceType.Access))
            If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mblnUseDSN = False -> Aft Call to -> GetSheetNames() -> Return = [" & GetAccessNames & "]", 1)
        Else

            blnIsAccdb = False
            ' The path is trimmed and upper-cased before the suffix test, so " Data.accdb " counts
            ' as .ACCDB. Any other ending, not only .mdb, takes the ODBC branch.
            strAccessFilePath = Trim(strAccessFilePath)
            If Len(strAccessFilePath) >= Len(".ACCDB") Then
                If Right(UCase(strAccessFilePath), 6) = ".ACCDB" Then
                    blnIsAccdb = True
                End If
            End If

            If Not blnIsAccdb Then

                'DONT BE FOOLED -> mblnUseDSN = TRUE IS A MISNOMER BECAUSE WE DONT USE THE DSN FILE SYSTEM ANY LONGER

                If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Opening MDB Access File (Access 97-2003)", 1)

                If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "strDSN = " & strDSN, 1)
                strCleanTableName = ""
                strDSN = "Driver={Microsoft Access Driver (*.mdb)};DBQ=" & strAccessFilePath
                ' On failure no connection or recordset exists yet, so CleanUp has nothing to
                ' close.
                If Not mobjFTWin32.ValidateDSN(strDSN) Then
                    RaiseEvent DSNInvalid(strDSN)
                    GetAccessNames = ""
                    GoTo CleanUp
                End If

                If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Bef call to -> mobjFTWin32.GetODBCTableNames('" & strDSN & "')", 1)
                ' The helper's string becomes the result as returned, without the '.' and '$' pass
                ' applied in the .accdb branch.
                strCleanTableName = mobjFTWin32.GetODBCTableNames(strDSN)
                If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Aft call to -> mobjFTWin32.GetODBCTableNames('" & strDSN & "') -> Returned String of Table Names => '" & strCleanTableName & "'", 1)

            Else

                If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Opening .ACCDB Access File (Access 2007-2013)", 1)

                objConnection = New ADODB.Connection
                objRecordset = New ADODB.Recordset
                Dim strConnection As String = "Driver={Microsoft Access Driver (*.mdb, *.accdb)};DBQ=" & strAccessFilePath
                If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Bef call to -> objConnection.Open() -> Connection String='" & strConnection & "'", 1)
                objConnection.Open(strConnection)
                If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Aft call to -> objConnection.Open() -> Bef call to -> objConnection.OpenSchema(adSchemaTables)", 1)
                ' The schema rowset covers every kind of object, so the loop below keeps only rows
                ' whose TABLE_TYPE is "TABLE".
                objRecordset = objConnection.OpenSchema(ADODB.SchemaEnum.adSchemaTables)
                If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Aft call to -> objConnection.OpenSchema(adSchemaTables) -> " & CStr(IIf(objRecordset Is Nothing, "objRecordset IS NOTHING -> FAILED to Open Database!", "objRecordset is NOT Nothing -> SUCCESSFULLY Opened Database!")), 1)

                Dim fld As ADODB.Field
                ' Bound once; as an ADODB Field it reports the value of whichever row is current,
                ' so it follows each MoveNext.
                fld = objRecordset.Fields("TABLE_NAME")

                ' Allocates slot 0 up front so vaTBLs is never Nothing at UBound. If no row
                ' matches, that slot stays empty and the join loop still runs once over it.
                ReDim Preserve vaTBLs(lngIndex)

                While (Not objRecordset.EOF)
                    If CStr(objRecordset.Fields("TABLE_TYPE").Value) = "TABLE" Then
                        ' Grows by one slot per matching row, and lngIndex counts only matches.
                        ' For rows SYSTEM TABLE, TABLE "Orders", VIEW, TABLE "Items", the array
                        ' ends as {Orders, Items} with lngIndex = 2.
                        ReDim Preserve vaTBLs(lngIndex)
                        vaTBLs(lngIndex) = fld.Value
                        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Found Table in Database -> TableName[" & lngIndex & "] = '" & CStr(vaTBLs(lngIndex)) & "'", 1)
                        lngIndex = lngIndex + 1
                    End If

                    objRecordset.MoveNext()

                End While

                ' A comma goes before every name except the first, so {Orders, Items} joins to
                ' "Orders,Items". Each name first passes through RemoveChar with "." and then with
                ' "$".
                For lngItem = 0 To UBound(vaTBLs)
                    If lngItem > 0 Then strCleanTableName = strCleanTableName & ","
                    strTableName = mobjFTWin32.RemoveChar(vaTBLs(lngItem), ".")
                    strTableName = mobjFTWin32.RemoveChar(strTableName, "$")
                    strCleanTableName = strCleanTableName & strTableName
                Next

            End If

            ' Reached from both driver-string branches; the .mdb branch contributes the helper's
            ' string and the .accdb branch the joined list.
            GetAccessNames = strCleanTableName
            If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Return -> [" & strCleanTableName & "]", 1)

        End If

CleanUp:

        ' Keeps a failing Close from jumping back to ErrorHandler, which would loop into CleanUp
        ' again.
        On Error Resume Next
        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Entering cleanup routine.", 1)

        ' Only the .accdb branch creates these objects, so on the other paths both checks are
        ' skipped.
        If objRecordset IsNot Nothing Then
            'Must be a Access Database File
            objRecordset.Close()
            objRecordset = Nothing
        End If

        If objConnection IsNot Nothing Then
            objConnection.Close()
            objConnection = Nothing
        End If

        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 1)

        ' Stops normal flow from falling through into ErrorHandler.
        Exit Function
ErrorHandler:

        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description, 1)
        If mobjDiagnostics IsNot Nothing Then If mobjDiagnostics.IsTraceOn = True Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Return EMPTY String -> GetAccessNames=''", 1)
        ' Discards any partial result assigned before the error.
        GetAccessNames = ""

        ' Returns through CleanUp so a connection opened before the error is still closed.
        GoTo CleanUp

    End Function

#End Region

End Class
