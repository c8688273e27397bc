' Keeps the settings for one delimited log file and appends rows to it: where the file lives, a
' "||"-separated column template, optional header text, and whether each row is framed with a
' message type and a custom message. Settings arrive either through the properties or as raw named
' values through InitialLogDetail. RebuildLogDetail then folds those values into the properties,
' joining values split across numbered keys, and empties the raw collection. WriteEntry checks or
' creates the destination folder, decides whether a header is needed, counts existing lines to get
' the next line number and appends the row built by GetLogDetail. Core must be assigned before
' Clear, WriteEntry or a translating GetLogDetail, because each sends text through its
' TranslateEntireString; failures come back as False, an empty result or a message rather than as
' exceptions.
Option Strict Off
Option Explicit On

Imports GalvoTra
Imports FTWin32
Imports System.Security.Permissions

''' <summary>
''' The ComClass attribute exposes the public properties, methods and events of this class to COM
''' callers.
''' </summary>
<Microsoft.VisualBasic.ComClass()> _
Public Class CFileTemplate

#Region "Definitions And Declarations"

    ''' <summary>
    ''' Keys under which InitialLogDetail stores raw settings and RebuildLogDetail reads them back;
    ''' a value longer than 254 characters continues under the same key with "_2", "_3" and so on
    ''' appended.
    ''' </summary>
    Const mstr_DETAIL_DESCRIPTION As String = "DESCRIPTION"
    Const mstr_DETAIL_LOGITEMS As String = "ITEMS"
    Const mstr_DETAIL_DELIMITER As String = "DELIMITER"
    Const mstr_DETAIL_LOCATION As String = "LOCATION"
    Const mstr_DETAIL_HEADER As String = "HEADER"
    Const mstr_DETAIL_HEADERTEXT As String = "HEADERTEXT"
    Const mstr_DETAIL_ADDCUSTOMMESSAGE As String = "ADDCUSTOMMESSAGE"
  
    ''' <summary>
    ''' Raw name/value store that InitialLogDetail fills, RebuildLogDetailParameter and
    ''' LogDetailExists read, and RebuildLogDetail empties once the properties are set.
    ''' </summary>
    Private mcolLogDetail As FTCollection.CGeneric_Collection
    ''' <summary>
    ''' Helper used for file existence, deletion, path validation, folder creation and the quote
    ''' wrapping of fields.
    ''' </summary>
    Private mobjFTWin32 As CWin32Helper


    'local variable(s) to hold property value(s)
    Private mobjCore As CCore
    Private mblnAddCustomerMessage As Boolean
    Private mstrDescription As String
    Private mblnHeader As Boolean
    Private mstrHeaderText As String
    Private mstrName As String
    Private mstrLocation As String
    Private mstrDelimiter As String
    Private mstrLogItems As String
    Private mstrFixedWidthInfo As String

    Private mintID As Integer

    Public Event FTNotify(ByVal strMsg As String)
    Public Event FTError(ByVal strMsg As String, ByVal strMsgTitle As String, ByVal intErrNum As Integer, ByVal intFlags As Integer)
    Public Event FTQuery(ByVal strMsg As String, ByVal strMsgTitle As String, ByRef btnResponse As genmMsgBoxResult, ByVal btnDefault As genmMsgBoxResult)

    Public Property AddCustomMessage() As Boolean
        Get
            AddCustomMessage = mblnAddCustomerMessage
        End Get
        Set(ByVal Value As Boolean)
            mblnAddCustomerMessage = Value
        End Set
    End Property

    Public Property Core() As CCore
        Get
            Core = mobjCore
        End Get
        Set(ByVal Value As CCore)
            mobjCore = Value
        End Set
    End Property

    Public Property Delimiter() As String

        Get
            ' Trim$ turns Nothing, "" and whitespace alike into "", so an unset or blank delimiter
            ' reads back as a comma.
            If Trim$(mstrDelimiter) = "" Then
                Delimiter = ","
            Else
                Delimiter = mstrDelimiter
            End If
        End Get
        Set(ByVal Value As String)
            mstrDelimiter = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            ' A blank or unset description reads back as a single space; Location, LogItems and
            ' Name follow the same rule.
            If Trim$(mstrDescription) = vbNullString Then
                Description = " "
            Else
                Description = mstrDescription
            End If
        End Get
        Set(ByVal Value As String)
            mstrDescription = Value
        End Set
    End Property

    Public Property Header() As Boolean
        Get
            Header = mblnHeader
        End Get
        Set(ByVal Value As Boolean)
            mblnHeader = Value
        End Set
    End Property

    Public Property HeaderText() As String
        Get
            HeaderText = mstrHeaderText
        End Get
        Set(ByVal Value As String)
            mstrHeaderText = Value
        End Set
    End Property

    Public Property id() As Integer
        Get
            id = mintID
        End Get
        Set(ByVal Value As Integer)
            mintID = Value
        End Set
    End Property

    Public Property Location() As String
        Get
            ' Clear and WriteEntry read mstrLocation directly, so this single-space substitution
            ' never reaches the path they translate.
            If Trim$(mstrLocation) = vbNullString Then
                Location = " "
            Else
                Location = mstrLocation
            End If
        End Get
        Set(ByVal Value As String)
            mstrLocation = Value
        End Set
    End Property

    Public ReadOnly Property LogDetailExists(ByVal strDetailName As String) As Boolean
        Get
            ' Plain key lookup in the raw store; RebuildLogDetailParameter uses it to find where a
            ' chain of numbered parts ends.
            LogDetailExists = mcolLogDetail.ItemExists(strDetailName)
        End Get
    End Property

  
    Public Property LogItems() As String
        Get
            ' The value returned here is the row template that WriteEntry passes to GetLogDetail,
            ' so a blank template produces a row built from a single space.
            If Trim$(mstrLogItems) = vbNullString Then
                LogItems = " "
            Else
                LogItems = mstrLogItems
            End If
        End Get
        Set(ByVal Value As String)
            mstrLogItems = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            If Trim$(mstrName) = vbNullString Then
                Name = " "
            Else
                Name = mstrName
            End If
        End Get
        Set(ByVal Value As String)
            mstrName = Value
        End Set
    End Property

#End Region

#Region "Public Methods"
    ' -----------------------------------------------------------------------------
    'Function    :
    'Description : "Constructor"
    'Date of Last Revision: [08/17/2006]
    'Parameters  :
    '-----------------------------------------------------------------------------

    Public Sub New()
        ' Seeds the text fields with a space and the delimiter with a comma, the same values the
        ' getters return for blanks; mstrLocation and Core stay unset, so a template has to be
        ' given both before it can write.
        Try
            mcolLogDetail = New FTCollection.CGeneric_Collection
            mobjFTWin32 = New CWin32Helper

            mstrDescription = " "
            mstrName = " "
            mstrDelimiter = ","
            mstrLogItems = " "
            mstrFixedWidthInfo = " "
        Catch objException As Exception

        End Try

    End Sub
    ' -----------------------------------------------------------------------------
    'Function    : Clear
    'Description : Clears File contents.
    'Date of Last Revision: [05/08/2010]
    'Parameters  :
    '-----------------------------------------------------------------------------
    Public Function Clear() As Boolean

        ' When the file exists, Clear deletes it, recreates it empty and writes the header if
        ' Header is on; when it does not exist, nothing is created and True is still returned.
        On Error GoTo Error_Handler

        Dim lngFileNum As Integer
        Dim blnRet As Boolean = False
        Dim strDestPath As String = String.Empty

        ' The stored location may contain tokens, so it is translated to a real path before any
        ' file check.
        strDestPath = mobjCore.TranslateEntireString(mstrLocation)

        If mobjFTWin32.FileExists(strDestPath, True, False) Then

            mobjFTWin32.DeleteFile(strDestPath)

            lngFileNum = FreeFile()

            ' Open file for Output access
            Microsoft.VisualBasic.FileOpen(lngFileNum, strDestPath, OpenMode.Output, OpenAccess.Default, OpenShare.Default)

            If mblnHeader = True Then
                ' Print adds no line terminator, so the file is left holding only the header with
                ' no trailing newline; WriteEntry relies on this when it prefixes each later row
                ' with a newline.
                Print(lngFileNum, GenerateHeader())
            End If

        End If

        ' Only reached when no error occurred, so any failure on the way leaves the result False.
        blnRet = True

Error_Handler_Exit:
        On Error Resume Next

        ' Runs under Resume Next, so closing a number that was never opened raises nothing.
        FileClose(lngFileNum)

        Clear = blnRet

        Exit Function

Error_Handler:
        ' Error 75 returns False. Other errors also return False.
        If Err.Number = 75 Then ''Path/File access error
            ' - path does not exist...
            ' ...skip the dest folder delete
            Resume Error_Handler_Exit
        Else
            Resume Error_Handler_Exit
        End If

    End Function

    ' -----------------------------------------------------------------------------
    'Function    : Clone
    'Description : Creates a new File Template with contents of current one
    'Date of Last Revision: [02/03/2009]
    'Parameters  :
    '-----------------------------------------------------------------------------
    Public Function Clone() As CFileTemplate

        ' Copies through the getters, so a blank source Name or Description arrives as " " and a
        ' blank delimiter arrives as ","; id and Core are not copied, so the clone needs its own
        ' Core before Clear or WriteEntry, and an error returns Nothing.
        On Error GoTo Error_Handler

        Dim objFileTemplate As CFileTemplate
        objFileTemplate = New CFileTemplate

        With objFileTemplate
            .AddCustomMessage = Me.AddCustomMessage
            .Delimiter = Me.Delimiter
            .Description = Me.Description
            .Header = Me.Header
            .HeaderText = Me.HeaderText
            .Location = Me.Location
            .LogItems = Me.LogItems
            .Name = Me.Name
        End With

        Clone = objFileTemplate

Error_Handler_Exit:
        On Error Resume Next

        Exit Function

Error_Handler:
        Resume Error_Handler_Exit

    End Function

    ' -----------------------------------------------------------------------------
    'Function    : CopyFromFileTemplate
    'Description : Copies the property values from another File Template
    'Date of Last Revision: [02/03/2009]
    'Parameters  :
    '-----------------------------------------------------------------------------
    Public Function CopyFromFileTemplate(objSourceFileTemplate As CFileTemplate) As Boolean
        ' A Nothing source returns False and leaves this template unchanged; values are read
        ' through the source's getters, so blanks come across as " " or ",", and id is copied
        ' while Core is not.
        On Error GoTo Error_Handler

        Dim blnRet As Boolean = False

        If objSourceFileTemplate Is Nothing = False Then

            Me.Name = objSourceFileTemplate.Name
            Me.Description = objSourceFileTemplate.Description
            Me.Location = objSourceFileTemplate.Location
            Me.Delimiter = objSourceFileTemplate.Delimiter
            Me.AddCustomMessage = objSourceFileTemplate.AddCustomMessage
            Me.Header = objSourceFileTemplate.Header
            Me.HeaderText = objSourceFileTemplate.HeaderText
            Me.id = objSourceFileTemplate.id
            Me.LogItems = objSourceFileTemplate.LogItems

            blnRet = True

        End If

        ' Normal exit happens here; after an error the function ends through the handler with its
        ' default result, False.
        Return blnRet

Error_Handler_Exit:
        On Error Resume Next
        Exit Function

Error_Handler:
        Resume Error_Handler_Exit

    End Function


    ' -----------------------------------------------------------------------------
    'Function    : GetLogDetail
    'Description : Returns formatted log detail string
    'Date of Last Revision: [03/19/2009]
    'Parameters  :
    '-----------------------------------------------------------------------------
    Public Function GetLogDetail(ByVal strLogDetail As String, _
                                 Optional ByVal blnReplaceDelimiter As Boolean = True, _
                                 Optional ByVal strMessageType As String = "", _
                                 Optional ByVal strCustomMessage As String = "", _
                                 Optional ByVal strLineNumber As String = "") As String

        ' Builds one row from a template: with custom messages on, a known token prefix is
        ' rewritten to carry the line number, then tokens are translated, quotes are doubled, each
        ' "||" becomes a quoted delimiter, and type and message fields are added around the row.
        On Error GoTo Error_Handler

        Dim strRetVal As String = strLogDetail
        Dim objSpecialItems As CSpecialItems
        Dim objSpecialItem As CSpecialItem
        Dim strCustomMessageItems As String
        Dim strCustomMessageItemsWithLineNumber As String

        'check for custom messages
        If Me.AddCustomMessage = True Then

            'format custom message item prefix
            objSpecialItems = New CSpecialItems
            ' Builds the six-token prefix (line number value, file name, file path, task name,
            ' client ID, client name) joined by "||", which a custom-message template is expected
            ' to start with.
            objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.gSPEC_LINENUMBERVALUE)
            strCustomMessageItems = objSpecialItem.Token

            objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.gSPEC_FILENAME)
            strCustomMessageItems = strCustomMessageItems & "||" & objSpecialItem.Token


            objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.gSPEC_FILEPATH)
            strCustomMessageItems = strCustomMessageItems & "||" & objSpecialItem.Token

            objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.gSPEC_TASKNAME)
            strCustomMessageItems = strCustomMessageItems & "||" & objSpecialItem.Token

            objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.gSPEC_CLIENTID)
            strCustomMessageItems = strCustomMessageItems & "||" & objSpecialItem.Token

            objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.gSPEC_CLIENTNAME)
            strCustomMessageItems = strCustomMessageItems & "||" & objSpecialItem.Token


            'check to see if the line contains a custom message
            If Len(strRetVal) >= Len(strCustomMessageItems) Then

                If Left$(strRetVal, Len(strCustomMessageItems)) = strCustomMessageItems Then

                    'format custom message item line number prefix
                    objSpecialItems = New CSpecialItems
                    objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.gSPEC_LINENUMBERVALUE)
                    strCustomMessageItemsWithLineNumber = objSpecialItem.Token

                    objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.gSPEC_FILENAME)
                    strCustomMessageItemsWithLineNumber = strCustomMessageItemsWithLineNumber & "||" & objSpecialItem.Token

                    objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.gSPEC_FILEPATH)
                    strCustomMessageItemsWithLineNumber = strCustomMessageItemsWithLineNumber & "||" & objSpecialItem.Token

                    ' The caller's line number goes in as literal text between the file path token
                    ' and the task name token, so the rewritten prefix has seven fields instead of
                    ' six.
                    strCustomMessageItemsWithLineNumber = strCustomMessageItemsWithLineNumber & "||" & strLineNumber

                    objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.gSPEC_TASKNAME)
                    strCustomMessageItemsWithLineNumber = strCustomMessageItemsWithLineNumber & "||" & objSpecialItem.Token

                    objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.gSPEC_CLIENTID)
                    strCustomMessageItemsWithLineNumber = strCustomMessageItemsWithLineNumber & "||" & objSpecialItem.Token

                    objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.gSPEC_CLIENTNAME)
                    strCustomMessageItemsWithLineNumber = strCustomMessageItemsWithLineNumber & "||" & objSpecialItem.Token

                    'insert line number prefix                   
                    strRetVal = Mid$(strRetVal, Len(strCustomMessageItems) + 1, Len(strRetVal) - Len(strCustomMessageItems))
                    strRetVal = strCustomMessageItemsWithLineNumber & strRetVal

                End If

            End If

        End If


        If blnReplaceDelimiter Then
            ' Translation happens after the line number is inserted and before "||" is replaced,
            ' so the literal line number also goes through TranslateEntireString, and a translated
            ' value that contains "||" would also be split into fields.
            strRetVal = mobjCore.TranslateEntireString(strRetVal)
            ' Doubling each double quote keeps embedded quotes intact inside the quoted fields;
            ' with blnReplaceDelimiter False, the text is neither translated nor quote-doubled.
            strRetVal = Replace(strRetVal, Chr(34), Chr(34) & Chr(34))
        End If


        'quote with delimiters
        strRetVal = mobjFTWin32.QuoteWrap(Replace(strRetVal, "||", mobjFTWin32.QuoteWrap(Me.Delimiter, True)), True)

        'check for custom message parameters
        If Me.AddCustomMessage = True Then

            'add the type and custom message info
            strRetVal = mobjFTWin32.QuoteWrap(Replace(strMessageType, Chr(34), Chr(34) & Chr(34)), True) & Me.Delimiter & strRetVal & Me.Delimiter & mobjFTWin32.QuoteWrap(Replace(strCustomMessage, Chr(34), Chr(34) & Chr(34)), True)

        End If

        ' After an error, execution skips this assignment, so the function returns Nothing instead
        ' of a partial row.
        GetLogDetail = strRetVal


Error_Handler_Exit:

        On Error Resume Next

        Exit Function

Error_Handler:

        Resume Error_Handler_Exit

    End Function

    ' -----------------------------------------------------------------------------
    'Function    : InitialLogDetail
    'Description : initial the detail collection
    'Date of Last Revision: [08/17/2006]
    'Parameters  :
    '-----------------------------------------------------------------------------
    Public Function InitialLogDetail(strDetailName As String, _
                               strValue As String) As Boolean

        ' Stores one raw setting under its name for RebuildLogDetail; the result is whatever the
        ' collection's Add returns, or False if Add raises.
        On Error GoTo Error_Handler


        Dim blnRet As Boolean = False

        blnRet = mcolLogDetail.Add(CType(strValue, String), strDetailName)

Error_Handler_Exit:
        On Error Resume Next

        InitialLogDetail = blnRet

        Exit Function

Error_Handler:

        Resume Error_Handler_Exit

    End Function
    ' -----------------------------------------------------------------------------
    'Function    : RebuildLogDetail
    'Description :
    'Date of Last Revision: [08/17/2006]
    'Parameters  :
    '-----------------------------------------------------------------------------
    Public Sub RebuildLogDetail(Optional ByVal blnUpgradeOldLogTemplate As Boolean = False)

        ' Turns the raw settings into properties and then empties the raw store; call it after all
        ' InitialLogDetail calls for a template.
        On Error GoTo Error_Handler

        ' When upgrading an old template, AddCustomMessage keeps its current value instead of
        ' being read from the raw settings.
        If blnUpgradeOldLogTemplate Then

        Else

            ' The text is converted to Boolean, so a missing or non-Boolean value raises a
            ' conversion error; the handler then skips every later step, including clearing the
            ' collection; the Header conversion below behaves the same way.
            Me.AddCustomMessage = CType(RebuildLogDetailParameter(mstr_DETAIL_ADDCUSTOMMESSAGE, 1), Boolean)

        End If

        Me.Description = RebuildLogDetailParameter(mstr_DETAIL_DESCRIPTION, 1)
        Me.Location = RebuildLogDetailParameter(mstr_DETAIL_LOCATION, 1)
        Me.LogItems = RebuildLogDetailParameter(mstr_DETAIL_LOGITEMS, 1)
        Me.Header = CType(RebuildLogDetailParameter(mstr_DETAIL_HEADER, 1), Boolean)
        Me.HeaderText = RebuildLogDetailParameter(mstr_DETAIL_HEADERTEXT, 1)


        ' A blank delimiter is chosen from the framing mode, so AddCustomMessage must already be
        ' set: "|" with custom messages, "," without.
        If CStr(Trim(RebuildLogDetailParameter(mstr_DETAIL_DELIMITER, 1))) = "" Then

            If Me.AddCustomMessage = True Then
                Me.Delimiter = "|"
            Else
                Me.Delimiter = ","
            End If

        Else
            Me.Delimiter = RebuildLogDetailParameter(mstr_DETAIL_DELIMITER, 1)
        End If

        ' After this, a second RebuildLogDetail finds no keys unless InitialLogDetail has been
        ' called again.
        mcolLogDetail.Clear()

Error_Handler_Exit:

        On Error Resume Next

        Exit Sub

Error_Handler:

        Resume Error_Handler_Exit

    End Sub

    ' -----------------------------------------------------------------------------
    'Function    : WriteEntry
    'Description : Writes Line to active folder task file
    'Date of Last Revision: [05/08/2010]
    'Parameters  :
    '-----------------------------------------------------------------------------
    Public Function WriteEntry(strData As String, _
                                        Optional ByVal strMessageType As String = "", _
                                        Optional ByVal strCustomMessage As String = "", _
                                        Optional ByRef strReturnErr As String = "") As Boolean

        ' Flow: validate the folder, work out whether a header is needed and what the next line
        ' number is, then append one row; strReturnErr carries the reason when validation fails.
        On Error GoTo Error_Handler

        Dim strFilePath As String = String.Empty
        Dim intFileIndex As Integer = 0
        Dim blnFilePreviouslyExists As Boolean = False
        Dim strHeaderLine As String = String.Empty
        Dim strLine As String = String.Empty
        Dim lngFileNum As Integer
        Dim blnAddHeader As Boolean
        Dim strLineNumber As String = String.Empty

        Dim blnRet As Boolean = False
        Dim strLineInput As String = ""
        Dim lineCount As Integer = 0

        blnRet = False

        blnAddHeader = False
        ' Uses the field rather than the Location property, so an unset location is translated as
        ' Nothing, not as " ".
        strFilePath = mobjCore.TranslateEntireString(mstrLocation)

        If ValidateDestFolder(strFilePath, strReturnErr) = False Then
            ' Keeps any message ValidateDestFolder set and adds a generic one only if none was
            ' given; nothing is written and False is returned.
            If strReturnErr = "" Then
                strReturnErr = "Unable to write to the data file."
            End If
        Else
            ' Set input parameter in log file
            If mobjFTWin32.FileExists(strFilePath, True, False) = False Then
                'target file does not exist

                If Header Then
                    'add header
                    blnAddHeader = True
                End If

                ' A new file's entry is numbered "1", whether or not a header is written ahead of
                ' it.
                strLineNumber = "1"

            Else
                'target file already exists, retain line count and check for header

                If Header Then

                    'check for blank line before first line of data
                    lngFileNum = FreeFile()

                    FileOpen(lngFileNum, strFilePath, OpenMode.Input, OpenAccess.Default, OpenShare.Default)

                    ' Reads at most two lines, so strLineInput ends up holding the second line if
                    ' there is one, otherwise the first, and intFileIndex ends up as 0, 1 or 2.
                    While EOF(lngFileNum) = False

                        strLineInput = LineInput(lngFileNum)

                        intFileIndex = intFileIndex + 1

                        If intFileIndex > 1 Then
                            Exit While
                        End If

                    End While

                    FileClose(lngFileNum)


                    ' An empty file leaves strLineInput as "" and counts as blank, the same as a
                    ' line holding only whitespace.
                    If strLineInput.Trim.Length = 0 Then

                        blnFilePreviouslyExists = True

                    Else
                        blnFilePreviouslyExists = False
                    End If

                    ' Only a file with at most one line, and that line blank, is overwritten with
                    ' just the header; a file holding a single empty line therefore becomes a
                    ' header-only file before the row is appended.
                    If intFileIndex < 2 And blnFilePreviouslyExists = True Then

                        lngFileNum = FreeFile()

                        ' Open file for Output access
                        FileOpen(lngFileNum, strFilePath, OpenMode.Output, OpenAccess.Default, OpenShare.Default)

                        strHeaderLine = GenerateHeader()
                        Print(lngFileNum, strHeaderLine)

                        FileClose(lngFileNum)

                        blnAddHeader = False

                    End If

                End If

                ' Counts every existing line, header included, to get the next number; a header
                ' plus three rows gives 4 lines and line number "5", and a freshly rewritten
                ' header-only file gives "2".
                lngFileNum = FreeFile()

                FileOpen(lngFileNum, strFilePath, OpenMode.Input, OpenAccess.Default, OpenShare.Default)

                While EOF(lngFileNum) = False

                    strLineInput = LineInput(lngFileNum)

                    lineCount = lineCount + 1

                End While

                FileClose(lngFileNum)


                strLineNumber = CStr(lineCount + 1)


            End If


            lngFileNum = FreeFile()

            ' Open file for Append access
            FileOpen(lngFileNum, strFilePath, OpenMode.Append, OpenAccess.Default, OpenShare.Default)

            If blnAddHeader Then
                strHeaderLine = GenerateHeader()
                Print(lngFileNum, strHeaderLine)
                ' Marks the header as a line already written, so the row below is put on a new
                ' line after it.
                lineCount = 1
            End If


            ' The row is built from the LogItems property, so a blank template becomes " " before
            ' translation.
            strLine = GetLogDetail(LogItems, True, strMessageType, strCustomMessage, strLineNumber)

            ' Because Print writes no terminator, every row except the first line of a new
            ' headerless or empty file starts with a newline; rows stay on separate lines and the
            ' file never ends with a newline.
            If lineCount > 0 Then
                strLine = ControlChars.NewLine & strLine
            End If

            Print(lngFileNum, strLine)

            blnRet = True

        End If

Error_Handler_Exit:

        On Error Resume Next

        FileClose(lngFileNum)
        WriteEntry = blnRet
        Exit Function

Error_Handler:

        ' Error 75 ends the write and returns False. Any other error also ends the write and
        ' returns False.
        If Err.Number = 75 Then 'Path/File access error
            ' ...skip the write
            Resume Error_Handler_Exit
        Else

            Resume Error_Handler_Exit
        End If
    End Function

    ''' <summary>
    ''' Validate Destination Folder
    ''' </summary>
    ''' <param name="strFilePath"></param>
    ''' <param name="strRerturnErr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ValidateDestFolder(strFilePath As String, _
                               Optional ByRef strRerturnErr As String = "") As Boolean

        ' Splits failures into an invalid path, an unreachable root (local or network), and a
        ' missing folder that could not be created; a missing folder is created, but a missing
        ' root is reported without trying to create anything.
        On Error GoTo Error_Handler

        Dim blnRet As Boolean = False
        Dim blnIsNetwork As Boolean = False
        Dim strPathDirectoryName As String = String.Empty
        Dim strPathRoot As String = String.Empty
        Dim strPathDrive As String = String.Empty
        Dim strPathVolume As String = String.Empty

        blnRet = False     

        ' IsValidPath fills in the root, the volume and the network flag that the checks below
        ' use.
        If mobjFTWin32.IsValidPath(strFilePath, strPathRoot, strPathVolume, blnIsNetwork) Then

            ' The value placed in strPathDrive is then checked and, if missing, created as the
            ' destination folder.
            mobjFTWin32.GetPathElements(strFilePath, strPathDrive, strPathDirectoryName, "", "", False)

            If mobjFTWin32.DirectoryExists(strPathRoot) = False Then

                If blnIsNetwork = False Then
                    strRerturnErr = "Unable to write to the data file, the local drive '" & strPathRoot & "' is not accessible."
                Else
                    strRerturnErr = "Unable to write to the data file, the Network drive '" & strPathRoot & "' is not accessible."
                End If

            Else

                If mobjFTWin32.DirectoryExists(strPathDrive) = False Then

                    If mobjFTWin32.CreateFolderPath(strPathDrive, strRerturnErr) = False Then

                        ' A message set by CreateFolderPath is kept; the generic folder message is
                        ' used only when it gave none.
                        If strRerturnErr = "" Then
                            strRerturnErr = "Unable to write to the data file, the destination folder '" & strPathDrive & "' is not accessible."
                        End If

                    Else

                        blnRet = True

                    End If

                Else

                    blnRet = True

                End If

            End If

        Else
            strRerturnErr = "Unable to write to the data file, the path '" & strFilePath & "' has invalid characters."
        End If

Error_Handler_Exit:
        ' - return result status
        On Error Resume Next

        ValidateDestFolder = blnRet
        Exit Function

Error_Handler:
        ' Any error returns False with one of two fixed messages, replacing anything set earlier.
        If Err.Number = 75 Then
            strRerturnErr = "Folder already exists - Error 75 [Path/File access error]."
        Else
            strRerturnErr = "Unexpected error, Unable to write to the data file."
        End If
        Resume Error_Handler_Exit
    End Function

    ' -----------------------------------------------------------------------------
    'Function    : GenerateHeader
    'Description : Generates header line.
    'Date of Last Revision: [05/08/2010]
    'Parameters  :
    '-----------------------------------------------------------------------------
    Private Function GenerateHeader() As String

        ' Builds the header line in the same shape as a data row: HeaderText quote-doubled, each
        ' "||" turned into a quoted delimiter, and with custom messages on, "Type" and "Message"
        ' columns added; HeaderText is not run through TranslateEntireString.
        On Error GoTo Error_Handler

        Dim strHeader As String = vbNullString
        Dim objSpecialItems As CSpecialItems
        Dim objSpecialItem As CSpecialItem
        Dim strCustomMessageItems As String

        strHeader = Replace(mstrHeaderText, Chr(34), Chr(34) & Chr(34))

        'quote with delimiters
        strHeader = mobjFTWin32.QuoteWrap(Replace(strHeader, "||", mobjFTWin32.QuoteWrap(Me.Delimiter, True)), True)

        If Me.AddCustomMessage = True Then

            'add the type and custom message headers
            strHeader = mobjFTWin32.QuoteWrap("Type", True) & Me.Delimiter & strHeader
            strHeader = strHeader & Me.Delimiter & mobjFTWin32.QuoteWrap("Message", True)

            'remove the custom message header text/item
            objSpecialItems = New CSpecialItems
            ' The prefix is assembled with the same quoting and delimiter as the header, so the
            ' check below looks for a header whose text starts with the names of the six special
            ' items, separated by "||", in the same order as GetLogDetail's token prefix.
            strCustomMessageItems = mobjFTWin32.QuoteWrap("Type", True)

            objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.gSPEC_LINENUMBERVALUE)
            strCustomMessageItems = strCustomMessageItems & Me.Delimiter & mobjFTWin32.QuoteWrap(objSpecialItem.Name, True)

            objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.gSPEC_FILENAME)
            strCustomMessageItems = strCustomMessageItems & Me.Delimiter & mobjFTWin32.QuoteWrap(objSpecialItem.Name, True)

            objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.gSPEC_FILEPATH)
            strCustomMessageItems = strCustomMessageItems & Me.Delimiter & mobjFTWin32.QuoteWrap(objSpecialItem.Name, True)

            objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.gSPEC_TASKNAME)
            strCustomMessageItems = strCustomMessageItems & Me.Delimiter & mobjFTWin32.QuoteWrap(objSpecialItem.Name, True)

            objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.gSPEC_CLIENTID)
            strCustomMessageItems = strCustomMessageItems & Me.Delimiter & mobjFTWin32.QuoteWrap(objSpecialItem.Name, True)

            objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.gSPEC_CLIENTNAME)
            strCustomMessageItems = strCustomMessageItems & Me.Delimiter & mobjFTWin32.QuoteWrap(objSpecialItem.Name, True)

            'check to see if the line contains a custom message
            If Len(strHeader) >= Len(strCustomMessageItems) Then

                If Left$(strHeader, Len(strCustomMessageItems)) = strCustomMessageItems Then

                    ' Removes the matched prefix, keeping the rest of the header, which then
                    ' follows the rebuilt prefix.
                    strHeader = Mid$(strHeader, Len(strCustomMessageItems) + 1, Len(strHeader) - Len(strCustomMessageItems))

                    'modify existing header items
                    strCustomMessageItems = mobjFTWin32.QuoteWrap("Type", True)

                    objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.gSPEC_LINENUMBERVALUE)
                    strCustomMessageItems = strCustomMessageItems & Me.Delimiter & mobjFTWin32.QuoteWrap(objSpecialItem.Name, True)

                    objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.gSPEC_FILENAME)
                    strCustomMessageItems = strCustomMessageItems & Me.Delimiter & mobjFTWin32.QuoteWrap(objSpecialItem.Name, True)

                    objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.gSPEC_FILEPATH)
                    strCustomMessageItems = strCustomMessageItems & Me.Delimiter & mobjFTWin32.QuoteWrap(objSpecialItem.Name, True)

                    'add line number header
                    strCustomMessageItems = strCustomMessageItems & Me.Delimiter & mobjFTWin32.QuoteWrap("Line Number", True)

                    objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.gSPEC_TASKNAME)
                    strCustomMessageItems = strCustomMessageItems & Me.Delimiter & mobjFTWin32.QuoteWrap(objSpecialItem.Name, True)

                    objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.gSPEC_CLIENTID)
                    strCustomMessageItems = strCustomMessageItems & Me.Delimiter & mobjFTWin32.QuoteWrap(objSpecialItem.Name, True)

                    objSpecialItem = objSpecialItems.GetItemFromType(genmSpecialItems.gSPEC_CLIENTNAME)
                    strCustomMessageItems = strCustomMessageItems & Me.Delimiter & mobjFTWin32.QuoteWrap(objSpecialItem.Name, True)

                    strHeader = strCustomMessageItems & strHeader

                End If

            End If

        End If

        ' After an error, execution skips this assignment, so the function returns Nothing and
        ' callers print an empty header.
        GenerateHeader = strHeader

Error_Handler_Exit:
        On Error Resume Next
        objSpecialItem = Nothing
        objSpecialItems = Nothing
        Exit Function

Error_Handler:
        Resume Error_Handler_Exit
    End Function

    ' -----------------------------------------------------------------------------
    'Function    : RebuildLogDetailParameter
    'Description : private rebuilder
    'Date of Last Revision: [03/19/2009]
    'Parameters  :
    '-----------------------------------------------------------------------------
    Private Function RebuildLogDetailParameter(ByVal strDetailName As String, _
                                             Optional intIndex As Integer = 1) As String

        ' Reads one raw setting, joining continuation parts: a part longer than 254 characters
        ' means the next numbered key continues it; a missing key returns vbNullString.
        On Error GoTo Error_Handler

        Dim strKey As String
        Dim strDetailValue As String

        RebuildLogDetailParameter = vbNullString

        ' Index 1 uses the bare name, and later parts use name_2, name_3 and so on.
        If intIndex > 1 Then
            strKey = strDetailName & "_" & CStr(intIndex)
        Else
            strKey = strDetailName
        End If

        If Me.LogDetailExists(strKey) = True Then

            strDetailValue = CType(mcolLogDetail.ItemByKey(strKey), String)

            ' For example, a 255-character DESCRIPTION followed by a 100-character DESCRIPTION_2
            ' returns 355 characters and stops there, because 100 is not over 254; a first part of
            ' exactly 254 characters stops the chain even if DESCRIPTION_2 exists.
            If Len(strDetailValue) > 254 Then
                RebuildLogDetailParameter = strDetailValue & RebuildLogDetailParameter(strDetailName, intIndex + 1)
                Exit Function
            Else
                RebuildLogDetailParameter = strDetailValue
            End If

        End If

Error_Handler_Exit:

        On Error Resume Next

        Exit Function

Error_Handler:

        Resume Error_Handler_Exit

    End Function


#End Region

End Class
