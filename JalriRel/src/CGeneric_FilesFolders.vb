' Builds lists of files and folders as CFileFolderItem entries appended to a caller-supplied
' CFileFolderItems collection. GetFileFolderItemList walks a folder and, on request, its
' subfolders by calling itself with a rising depth. It filters by item type, by hidden and system
' attributes and by an extension list that ParseFileFilter normalizes, and it raises
' CreateListTotalItemCountChanged as the collection grows. Between items it pumps the message loop
' and polls BreakExecution, so a caller can stop a scan from an event handler. Tracing goes to the
' object set through Diagnostics. GetFileList is a flat, untraced listing of one folder's files.
Option Strict On
Option Explicit On 
Option Infer Off

Imports System.Windows.Forms
Imports GalvoTra

<ComClass()> _
Public Class CGeneric_FilesFolders

    ''' <summary>
    ''' Stop request, polled before each item. Only the constructor and the BreakExecution setter
    ''' change it, so after a stop it stays True until the caller sets it back to False. Until then,
    ''' the next scan ends at the first item it reaches.
    ''' </summary>
    Private mblnBreakExecution As Boolean
    ''' <summary>
    ''' Optional trace target. While it is Nothing every trace block is skipped, and tracing also
    ''' needs its IsTraceOn to be True.
    ''' </summary>
    Private mobjDiagnostics As EvlaRo.CDiag

    Public Sub New()
        Try
            mblnBreakExecution = False

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Appends matching items under strParentFolder to objFileFolderItems without clearing it. It
    ''' returns True on success; on failure it returns False with strErrMsg set, and items already
    ''' added stay in the collection. Callers pass intCurrentDepth 0, and items record FolderLevel =
    ''' depth + 1, so the start folder's direct children have level 1. intSubfolderDepthLimit 0
    ''' means no limit; otherwise a level recurses only while depth &lt; limit. For example, limit 1
    ''' lists children and grandchildren but goes no deeper.
    ''' </summary>
    Public Function GetFileFolderItemList _
            (
                strParentFolder As String,
                objFileFolderItems As CFileFolderItems,
                venmFileFolderItemListType As genmFileFolderItemListType,
                ByRef strErrMsg As String,
                Optional blnIncludeSubfolders As Boolean = False,
                Optional intSubfolderDepthLimit As Integer = 0,
                Optional blnIncludeHiddenItems As Boolean = False,
                Optional blnIncludeSystemItems As Boolean = False,
                Optional strFileFilter As String = "",
                Optional blnIgnoreInaccessibleFolders As Boolean = False,
                Optional intCurrentDepth As Integer = 0
            ) As Boolean
        Dim blnFilterExists As Boolean
        Dim strFolderList() As String
        Dim strFileList() As String
        Dim aryFileFilters() As String = {}
        Dim strCurrentItem As String
        Dim blnReturnValue As Boolean = False
        Dim blnAccessDenied As Boolean = False
        Dim blnIncludeItem As Boolean = True
        Dim blnIsHidden As Boolean
        Dim blnIsSystem As Boolean
        Dim lngErrNumber As Integer
        Dim strErrDesc As String
        Const Error_AccessDenied As Integer = 5

        ' Set after the declarations so every later failure lands in ErrHandler2, which decides
        ' whether the scan continues or aborts.
        On Error GoTo ErrHandler2

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                ' The header and parameter dump are written once, by the top-level call. The
                ' "Scanning folder" line below is written at every depth.
                If intCurrentDepth = 0 Then
                    'Write opening procedure information.
                    mobjDiagnostics.AddTraceDivider("=", 0, 100, genmTraceLineColor.eDefault)
                    mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod, 0, genmTraceLineColor.eDefault)

                    'Write some basic details about what this function is doing.
                    mobjDiagnostics.AddTraceDivider("*", 0, 90, genmTraceLineColor.eDefault)
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, _
                            "Inbound params -> (" &
                                "strParentFolder='" & strParentFolder & "'" &
                            ")" &
                            "(blnIncludeSubfolders=" & blnIncludeSubfolders.ToString & ")" &
                            "(intSubfolderDepthLimit=" & intSubfolderDepthLimit.ToString & ")" &
                            "(blnIgnoreInaccessibleFolders=" & blnIgnoreInaccessibleFolders.ToString & ")" &
                            "(strFileFilter='" & strFileFilter & "')",
                            0, 0, False, genmTraceLineColor.eDefault, True, False
                        )
                    If venmFileFolderItemListType = genmFileFolderItemListType.eFoldersOnly Or
                            venmFileFolderItemListType = genmFileFolderItemListType.eAllFilesAndFolders Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, _
                                "Include FOLDERS in results:  YES", 0, 0, False, genmTraceLineColor.eDefault, True, False)
                    Else
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, _
                                "Include FOLDERS in results:  NO", 0, 0, False, genmTraceLineColor.eDefault, True, False)
                    End If
                    If venmFileFolderItemListType = genmFileFolderItemListType.eFilesOnly Or
                            venmFileFolderItemListType = genmFileFolderItemListType.eAllFilesAndFolders Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, _
                                "Include FILES in results:  YES", 0, 0, False, genmTraceLineColor.eDefault, True, False)
                    Else
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, _
                                "Include FILES in results:  NO", 0, 0, False, genmTraceLineColor.eDefault, True, False)
                    End If
                    mobjDiagnostics.AddTraceDivider("*", 0, 90, genmTraceLineColor.eDefault)
                End If
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod,
                        "Scanning folder:  " & strParentFolder,
                        0, 0, False, genmTraceLineColor.eDarkGreen, True, False
                    )
            End If
        End If

        ' The top-level call reports 0 first. Later events carry the collection's Count, which
        ' also includes any items it held before the call.
        If intCurrentDepth = 0 Then
            'On the initial iteration of this loop, set the Totals To 0.
            RaiseEvent CreateListTotalItemCountChanged(0)
        End If

        ' A missing start folder is a hard error. A missing subfolder, such as one removed during
        ' the scan, is treated like an access-denied folder, so blnIgnoreInaccessibleFolders
        ' decides whether it aborts the scan.
        If IO.Directory.Exists(strParentFolder) = False Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod,
                            "ERROR: The target folder does NOT exist.",
                            0, 0, True, genmTraceLineColor.eRed, True, False
                        )
                End If
            End If

            If intCurrentDepth = 0 Then
                strErrMsg = "The specified folder does not exist." _
                        & vbNewLine _
                        & vbNewLine _
                        & "Folder:  '" & strParentFolder & "'"
                ' Jumps to the shared exit with blnReturnValue still False and blnAccessDenied
                ' False, so this message is the one returned.
                GoTo ErrHandler
            Else
                blnAccessDenied = True
            End If
        End If

        If blnAccessDenied = False Then
            'If there are subfolders in our parent folder, and
            'we're supposed to return those subfolders, and/or
            'we're supposed to recurse and get their contents as well, then
            'get the subfolder list and loop through each one.
            If venmFileFolderItemListType = genmFileFolderItemListType.eFoldersOnly Or
                    venmFileFolderItemListType = genmFileFolderItemListType.eAllFilesAndFolders Or
                    blnIncludeSubfolders = True Then
                ' If this raises the access-denied error, ErrHandler2 flags the folder and resumes
                ' at the next statement. strFolderList is left Nothing, so the loop is skipped;
                ' the same flag skips the file listing and, at ErrHandler, fails the call unless
                ' inaccessible folders are ignored.
                strFolderList = IO.Directory.GetDirectories(strParentFolder)
                If strFolderList IsNot Nothing Then
                    For Each strCurrentItem In strFolderList
                        ' FileInfo is used on a folder path here only to read the folder's name,
                        ' parent path, times and attributes.
                        Dim fiFolder As New IO.FileInfo(strCurrentItem)
                        Dim objFileFolderItem As New CFileFolderItem

                        ' Lets the UI process pending events, including a handler that sets
                        ' BreakExecution, which is checked right after. Other event handlers can
                        ' also run in the middle of a scan.
                        Application.DoEvents()

                        If mblnBreakExecution = True Then
                            strErrMsg = "The script was stopped before the list could be created."
                            GoTo ErrHandler
                        End If

                        blnIncludeItem = True
                        ' An entry whose FileInfo reports no parent directory is left out of the
                        ' list and not recursed into.
                        If fiFolder.Directory Is Nothing Then
                            blnIncludeItem = False
                        End If

                        blnIsHidden = ((fiFolder.Attributes And IO.FileAttributes.Hidden) = IO.FileAttributes.Hidden)
                        blnIsSystem = ((fiFolder.Attributes And IO.FileAttributes.System) = IO.FileAttributes.System)
                        ' System status takes precedence over hidden, because a system item is
                        ' governed only by blnIncludeSystemItems. A hidden system folder is
                        ' therefore kept when system items are included, even if hidden items are
                        ' not.
                        If blnIsSystem = True Then
                            If blnIncludeSystemItems = False Then
                                blnIncludeItem = False
                            End If
                        ElseIf blnIsHidden = True And blnIncludeHiddenItems = False Then
                            blnIncludeItem = False
                        End If
                        ' An excluded folder is neither listed nor descended into, so its contents
                        ' never appear, whatever their own attributes.
                        If blnIncludeItem = True Then
                            If venmFileFolderItemListType = genmFileFolderItemListType.eFoldersOnly Or
                                    venmFileFolderItemListType = genmFileFolderItemListType.eAllFilesAndFolders Then
                                With objFileFolderItem
                                    .Name = fiFolder.Name
                                    .FileNameOnly = ""
                                    .FileExt = ""
                                    .ParentFolderPath = fiFolder.DirectoryName
                                    .FullPath = fiFolder.FullName

                                    .SetCreateDateTime(fiFolder.CreationTime)

                                    .SetAccessedDateTime(fiFolder.LastAccessTime)

                                    .SetModifiedDateTime(fiFolder.LastWriteTime)

                                    .IsReadOnly = fiFolder.IsReadOnly

                                    .FileAttributes = fiFolder.Attributes

                                    .IsFolder = True
                                    .FolderLevel = intCurrentDepth + 1
                                End With
                                objFileFolderItems.Add(objFileFolderItem)
                                RaiseEvent CreateListTotalItemCountChanged(objFileFolderItems.Count)
                            End If
                            ' Recursion happens before this folder's files are read. Each
                            ' subfolder's entry is therefore followed by its contents, and the
                            ' parent's own files come after all its subfolders. The same
                            ' collection and strErrMsg are passed down, and a False from any level
                            ' makes every caller above it exit through ErrHandler with False.
                            If blnIncludeSubfolders = True Then
                                If intSubfolderDepthLimit = 0 _
                                        Or intCurrentDepth < intSubfolderDepthLimit Then
                                    'Recurse to find subitems (if any).
                                    If GetFileFolderItemList(strParentFolder:=strCurrentItem,
                                                        objFileFolderItems:=objFileFolderItems,
                                                        venmFileFolderItemListType:=venmFileFolderItemListType,
                                                        strErrMsg:=strErrMsg,
                                                        blnIncludeSubfolders:=blnIncludeSubfolders,
                                                        intSubfolderDepthLimit:=intSubfolderDepthLimit,
                                                        blnIncludeHiddenItems:=blnIncludeHiddenItems,
                                                        blnIncludeSystemItems:=blnIncludeSystemItems,
                                                        strFileFilter:=strFileFilter,
                                                        blnIgnoreInaccessibleFolders:=blnIgnoreInaccessibleFolders,
                                                        intCurrentDepth:=(intCurrentDepth + 1)
                                                       ) = False Then
                                        GoTo ErrHandler
                                    End If
                                End If
                            End If
                        End If
                    Next strCurrentItem
                End If
            End If
        End If

        '*****************************************************
        'If filter contains invalid extensions, return error. *
        '*****************************************************
        If blnAccessDenied = False Then
            If venmFileFolderItemListType = genmFileFolderItemListType.eFilesOnly Or
                    venmFileFolderItemListType = genmFileFolderItemListType.eAllFilesAndFolders Then
                ' Files are listed before the filter is checked, and the filter is parsed again in
                ' every folder visited. A parse failure at any depth ends the whole scan.
                strFileList = IO.Directory.GetFiles(strParentFolder)
                If ParseFileFilter(strFileFilter, aryFileFilters, blnFilterExists) = False Then
                    strErrMsg = "Invalid file filter."
                    GoTo ErrHandler
                End If

                If strFileList IsNot Nothing Then
                    Dim blnIncludeFile As Boolean
                    For Each strCurrentItem In strFileList

                        Application.DoEvents()

                        If mblnBreakExecution = True Then
                            strErrMsg = "The script was stopped before the list could be created."
                            GoTo ErrHandler
                        End If

                        Dim objFileFolderItem As New CFileFolderItem
                        Dim fiFile As New IO.FileInfo(strCurrentItem)

                        'NOTE:  If a filter was specified, it's been verified to have at least
                        '       one array item, at this point, due to earlier validation.

                        blnIsHidden = ((fiFile.Attributes And IO.FileAttributes.Hidden) = IO.FileAttributes.Hidden)
                        blnIsSystem = ((fiFile.Attributes And IO.FileAttributes.System) = IO.FileAttributes.System)

                        ' Attribute filtering mirrors the folder loop, with system taking
                        ' precedence over hidden. Only files that pass it are checked against the
                        ' extension list.
                        blnIncludeItem = True
                        If blnIsSystem = True Then
                            If blnIncludeSystemItems = False Then
                                blnIncludeItem = False
                            End If
                        ElseIf blnIsHidden = True And blnIncludeHiddenItems = False Then
                            blnIncludeItem = False
                        End If
                        If blnIncludeItem = True Then
                            ' Extensions match case-insensitively, and a dot is prepended because
                            ' filter entries carry none. For example, filter "txt; .log|DOC"
                            ' becomes TXT, LOG and DOC, so "a.Txt" is included and "a.txt.bak" is
                            ' not.
                            If blnFilterExists = True Then
                                blnIncludeFile = False
                                For Each strCurrentExt As String In aryFileFilters
                                    If ("." & strCurrentExt.ToUpper) = fiFile.Extension.ToUpper Then
                                        blnIncludeFile = True
                                        Exit For
                                    End If
                                Next
                            Else
                                blnIncludeFile = True
                            End If

                            If blnIncludeFile = True Then
                                ' Version details come from the file's version resource and are
                                ' read for every file that passes the filters.
                                Dim fvi As System.Diagnostics.FileVersionInfo = _
                                        System.Diagnostics.FileVersionInfo.GetVersionInfo(strCurrentItem)

                                With objFileFolderItem
                                    .SetAccessedDateTime(fiFile.LastAccessTime)
                                    .Comments = fvi.Comments
                                    .CompanyName = fvi.CompanyName
                                    .SetCreateDateTime(fiFile.CreationTime)
                                    .Name = fiFile.Name
                                    .FileAttributes = fiFile.Attributes
                                    .FileDescription = fvi.FileDescription
                                    .FileExt = fiFile.Extension

                                    ' FileNameOnly drops only the last extension. "report.v2.txt"
                                    ' gives "report.v2", "README" stays whole, and ".gitignore"
                                    ' gives an empty string.
                                    If InStr(fiFile.Name, ".") = 0 Then
                                        .FileNameOnly = fiFile.Name
                                    Else
                                        .FileNameOnly = fiFile.Name.Remove(fiFile.Name.LastIndexOf("."))
                                    End If
                                    .FolderLevel = (intCurrentDepth + 1)

                                    .SetFileVersion _
                                            (
                                                fvi.FileMajorPart.ToString,
                                                fvi.FileMinorPart.ToString,
                                                fvi.FileBuildPart.ToString,
                                                fvi.FilePrivatePart.ToString
                                            )

                                    .FullPath = fiFile.FullName
                                    .IsFolder = False
                                    .IsReadOnly = fiFile.IsReadOnly
                                    .SetModifiedDateTime(fiFile.LastWriteTime)
                                    .OriginalFileName = fvi.OriginalFilename
                                    .ParentFolderPath = fiFile.DirectoryName
                                    .ProductName = fvi.ProductName
                                    .ProductVersion = fvi.ProductVersion
                                    .SetSizeInBytes(fiFile.Length)
                                End With
                                objFileFolderItems.Add(objFileFolderItem)
                                RaiseEvent CreateListTotalItemCountChanged(objFileFolderItems.Count)
                            End If
                        End If
                    Next strCurrentItem
                End If
            End If
        End If

        ' Reached only when no step jumped out. Execution then falls into ErrHandler, the single
        ' exit for success and failure alike.
        blnReturnValue = True

ErrHandler:
        ' Errors in the cleanup and closing trace are ignored, so they cannot re-enter ErrHandler2
        ' or change the result.
        On Error Resume Next
        ' A denied or vanished folder fails this call, and so every caller above it, unless
        ' inaccessible folders are ignored. In that case the folder is skipped and the result
        ' stays True. This message replaces any earlier strErrMsg.
        If blnAccessDenied = True And blnIgnoreInaccessibleFolders = False Then
            blnReturnValue = False
            strErrMsg = "Unable to access a folder.  Check to make sure the folder exists and that " _
                    & "you have sufficient priviledges to open the folder." _
                    & vbNewLine _
                    & vbNewLine _
                    & "Folder:  '" & strParentFolder & "'"
        End If

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                ' Like the header, the closing summary is written only by the top-level call, with
                ' the total count or the final error message.
                If intCurrentDepth = 0 Then
                    'Write closing procedure information.
                    mobjDiagnostics.AddTraceDivider("*", 0, 90, genmTraceLineColor.eDefault)
                    If blnReturnValue = True Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod,
                                "Scan SUCCESSFULLY completed and returned " & objFileFolderItems.Count & " items.",
                                0, 0, False, genmTraceLineColor.eDefault, True, False
                            )
                    Else
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod,
                                "Scan ABORTED due to an Error -> (strErrMsg='" & strErrMsg & "')",
                                0, 0, False, genmTraceLineColor.eCrimson, True, False
                            )
                    End If
                    mobjDiagnostics.AddTraceDivider("*", 0, 90, genmTraceLineColor.eDefault)
                    mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod, 0, genmTraceLineColor.eDefault)
                    mobjDiagnostics.AddTraceDivider("=", 0, 100, genmTraceLineColor.eDefault)
                End If
            End If
        End If
        Return blnReturnValue

        Exit Function
ErrHandler2:
        lngErrNumber = Err.Number
        strErrDesc = Err.Description

        ' Access denied only flags the folder, and Resume Next continues with the next statement,
        ' so the scan goes on. Any other error is traced and ends the scan through ErrHandler.
        If lngErrNumber = Error_AccessDenied Then
            blnAccessDenied = True
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod,
                            "Access Denied: '" & strParentFolder & "'",
                            0,
                            0,
                            True,
                            genmTraceLineColor.eDefault,
                            True,
                            False
                        )
                End If
            End If
        Else
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod,
                            lngErrNumber,
                            strErrDesc,
                            0,
                            genmTraceLineColor.eRed
                        )
                End If
            End If
            ' The error description becomes strErrMsg. The calls above keep it as the final
            ' message, since their exit code replaces it only when they themselves were denied
            ' access.
            strErrMsg = strErrDesc
            Resume ErrHandler
        End If

        Resume Next
    End Function

    ''' <summary>
    ''' Lists only the files directly in strFolder. It replaces the caller's collection with a new
    ''' one holding Name and FullPath for every file, hidden and system files included. It raises no
    ''' events, does not poll BreakExecution and does not trace. A missing folder returns False with
    ''' a message; any other error is logged, its description is returned in strErrorMessage and the
    ''' result is False.
    ''' </summary>
    Public Function GetFileList(strFolder As String, ByRef objFileFolderItems As CFileFolderItems,
                             ByRef strErrorMessage As String) As Boolean
        On Error GoTo ErrHandler

        Dim intErrNumber As Integer
        Dim strErrDescription As String
        Dim blnFunctionSuccess As Boolean = False

        objFileFolderItems = New CFileFolderItems

        If IO.Directory.Exists(strFolder) = True Then
            Dim strFileList() As String = IO.Directory.GetFiles(strFolder)

            For Each strItem As String In strFileList
                Dim fiFile As New IO.FileInfo(strItem)
                Dim objFileFolderItem As New CFileFolderItem
                With objFileFolderItem
                    .Name = fiFile.Name
                    .FullPath = fiFile.FullName
                End With
                objFileFolderItems.Add(objFileFolderItem)
            Next strItem

            blnFunctionSuccess = True
        Else
            strErrorMessage = "The target folder does not exist."
        End If

        Return blnFunctionSuccess

        Exit Function
ErrHandler:
        strErrDescription = String.Empty

        intErrNumber = Err.Number
        strErrDescription = Err.Description
        Call PrintDebugMessage(System.Reflection.MethodInfo.GetCurrentMethod, intErrNumber, strErrDescription)
        strErrorMessage = strErrDescription
        Return False

        Resume Next

    End Function

    ''' <summary>
    ''' Normalizes an extension list: spaces and dots are removed, ";", "|", "/" and "\" become
    ''' commas, and the text is upper-cased and split on commas. An empty result means no filter:
    ''' blnFilterExists is False and the call succeeds. aryFileFilters is assigned only when a
    ''' filter exists, so callers check blnFilterExists first. A Nothing filter raises on the first
    ''' Replace, and the handler returns False.
    ''' </summary>
    Private Function ParseFileFilter(strFileFilter As String, ByRef aryFileFilters() As String, ByRef blnFilterExists As Boolean) As Boolean
        On Error GoTo ErrHandler
        Dim blnFunctionSuccess As Boolean = False
        Dim strCleanFilter As String = ""
        Dim strPossibleExt As String = ""
        Dim strErrMsg As String = ""

        strCleanFilter = strFileFilter.Replace(" ", "")
        strCleanFilter = strCleanFilter.Replace(".", "")
        strCleanFilter = strCleanFilter.Replace(";", ",")
        strCleanFilter = strCleanFilter.Replace("|", ",")
        strCleanFilter = strCleanFilter.Replace("/", ",")
        strCleanFilter = strCleanFilter.Replace("\", ",")
        strCleanFilter = strCleanFilter.ToUpper

        If strCleanFilter = "" Then
            blnFunctionSuccess = True
            blnFilterExists = False
        Else
            blnFilterExists = True
            aryFileFilters = strCleanFilter.Split(","c)
            If aryFileFilters Is Nothing Then
                'The delineated filter string could not be split apart...it's probably empty!
            Else
                blnFunctionSuccess = True
            End If
        End If

' Success also falls through to this label. It only returns the flag, which is still False when an
' error jumped here.
ErrHandler:
        On Error Resume Next

        Return blnFunctionSuccess

    End Function

    ''' <summary>
    ''' Setting True stops a running scan at its next item, with the "script was stopped" message.
    ''' The scan itself never clears it.
    ''' </summary>
    Public Property BreakExecution As Boolean
        Get
            BreakExecution = mblnBreakExecution
        End Get
        Set(value As Boolean)
            mblnBreakExecution = value
        End Set
    End Property

    ''' <summary>
    ''' Write-only. Assign it before calling GetFileFolderItemList to trace the scan, or assign
    ''' Nothing to turn tracing off.
    ''' </summary>
    Public WriteOnly Property Diagnostics As EvlaRo.CDiag
        Set(value As EvlaRo.CDiag)
            mobjDiagnostics = value
        End Set
    End Property

    ''' <summary>
    ''' Raised by GetFileFolderItemList at every depth: with 0 at the start of a top-level call, and
    ''' with the collection's Count after each item is added. GetFileList does not raise it.
    ''' </summary>
    Public Event CreateListTotalItemCountChanged(ByRef intTotalItems As Integer)

End Class
