' Wraps one open Acrobat document that callers attach through properties: three COM references
' (IPDDomDocument, AcroAVDoc, AcroPDDoc) plus two window handles the class only stores. Every
' read-only query (path, name, state, visible pages, page count, language) goes through the
' private GetDocInfo, which makes one IPDDomDocument.GetDocInfo call and turns slash-style paths
' into Windows paths. Each public getter passes throwaway locals for the fields it ignores and
' returns just one. SavePdf needs the AcroPDDoc, and for a plain save it also needs the
' IPDDomDocument to learn the current path. ClosePdf runs SavePdf first when asked, then closes
' through the AcroAVDoc. Failures are absorbed by On Error handlers, so callers get defaults
' (empty string, 0, False) instead of exceptions.
Imports GalvoTra

''' <summary>
''' This class contains the methods and properties needed to connect to an Acrobat session
''' </summary>
<ComClass()> _
Public Class CPdfDoc
#Region " Module-Level Events "
    '*** Events to be raised by this Class module ***
    Public Shadows Event FTError(ByVal strMsg As String, ByVal strMsgTitle As String, ByVal intErrNum As Integer, ByVal intFlags As Integer)
    Public Shadows Event FTNotify(ByVal strMsg As String)
    ''' <summary>
    ''' btnResponse is ByRef so a handler can write the user's answer back to whatever raises the
    ''' event, with btnDefault as the suggested choice.
    ''' </summary>
    Public Shadows Event FTQuery(ByVal strMsg As String, ByVal strMsgTitle As String, ByRef btnResponse As genmMsgBoxResult, ByVal btnDefault As genmMsgBoxResult)

#End Region

#Region " Member Variables "
    ''' <summary>
    ''' Optional. Every trace call first checks that this is set and that IsTraceOn is true, so
    ''' leaving it Nothing turns off all logging without any other change.
    ''' </summary>
    Private mobjDiagnostics As EvlaRo.CDiag
    ''' <summary>
    ''' GetDocInfo and GetSelectedText read from this reference. While it is Nothing, every getter
    ''' returns its initial default (empty string or 0).
    ''' </summary>
    Private mobjLiveIPDDomDoc As AcrobatAccessLib.IPDDomDocument
    ''' <summary>
    ''' ClosePdf and PrintPDF use this reference. When it is Nothing, ClosePdf returns False after
    ''' any requested save has already run.
    ''' </summary>
    Private mobjLiveAcroAVDoc As Acrobat.AcroAVDoc
    ''' <summary>
    ''' SavePdf and ClosePdf both abort with False when this is Nothing, even if the AVDoc is set.
    ''' </summary>
    Private mobjLiveAcroPDDoc As Acrobat.AcroPDDoc
    ''' <summary>
    ''' Only stored and returned by the PdfConnections property; no method here reads it.
    ''' </summary>
    Private mobjPdfConnections As CPdfConnections
    ''' <summary>
    ''' Window handles are held for callers only. The constructor starts both at IntPtr.Zero, and
    ''' nothing in this class reads them.
    ''' </summary>
    Private mhwndAcrobatSDIWindow As IntPtr
    Private mhwndAVPageViewHwnd As IntPtr
    ''' <summary>
    ''' Stored for callers only; no method here reads or changes it after construction.
    ''' </summary>
    Private mblnLastTargeted As Boolean

#End Region

#Region " Properties "
    Public Property AcrobatSDIWindowHwnd() As IntPtr
        Get
            AcrobatSDIWindowHwnd = mhwndAcrobatSDIWindow
        End Get
        Set(ByVal value As IntPtr)
            mhwndAcrobatSDIWindow = value
        End Set
    End Property
    Public Property AVPageViewHwnd() As IntPtr
        Get
            AVPageViewHwnd = mhwndAVPageViewHwnd
        End Get
        Set(ByVal value As IntPtr)
            mhwndAVPageViewHwnd = value
        End Set
    End Property
    ''' <summary>
    ''' A diagnostics module for logging messages.
    ''' </summary>
    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(ByVal value As EvlaRo.CDiag)
            mobjDiagnostics = value
        End Set
    End Property
    ''' <summary>
    ''' This boolean is used when the app is running as out-of-process COM server.
    ''' </summary>
    ''' <remarks>The default value is False.  This option is primarily used when the app needs to track
    ''' what doc is being manipulated and this is the first operation for this collection item.  </remarks>
    Public Property LastTargeted() As Boolean
        Get
            LastTargeted = mblnLastTargeted
        End Get
        Set(ByVal value As Boolean)
            mblnLastTargeted = value
        End Set
    End Property
    ''' <summary>
    ''' Active Doc Only.
    ''' </summary>
    ''' <remarks>The AcroAVDoc object represents the current document or PDF file.
    ''' Note: If more than one PDF is open, then there will be more than one AcroAVDoc object.
    ''' It is possible to find the active document using the Acrobat Application object.</remarks>
    Public Property LiveAcroAVDoc() As Acrobat.AcroAVDoc
        Get
            LiveAcroAVDoc = mobjLiveAcroAVDoc
        End Get
        Set(ByVal value As Acrobat.AcroAVDoc)
            mobjLiveAcroAVDoc = value
        End Set
    End Property
    ''' <summary>
    ''' Active Doc Only.
    ''' </summary>
    ''' <remarks>The AcroPDDoc object represents the PDF document's contents. This object allows manipulation
    ''' of the DOM (Document Object Model) for a PDF.
    ''' Note: If more than one PDF is open, then there will be more than one AcroPDDoc object.
    ''' It is possible to find the active AcroPDDoc object from the active AcroAVDoc object (see the
    ''' AcroAVDoc GetPDDoc method).
    ''' To obtain the full Acrobat 3D Javascript API for the AcroPDDoc object, refer to the
    ''' advanced API documentation on the Adobe Developer Connection web site: 
    ''' http://partners.adobe.com/public/devcenter/</remarks>
    Public Property LiveAcroPDDoc() As Acrobat.AcroPDDoc
        Get
            LiveAcroPDDoc = mobjLiveAcroPDDoc
        End Get
        Set(ByVal value As Acrobat.AcroPDDoc)
            mobjLiveAcroPDDoc = value
        End Set
    End Property
    ''' <summary>
    ''' Active Doc Only.
    ''' </summary>
    ''' <remarks>The PDDomDocument is the IPDDomDocument object obtained from a COM connection.
    ''' The QueryInterface method of the PDDomDocument can be used to connect to an AcroPDDoc object.
    ''' Refer to the table in the comments.  Note: IFrameSite Interface method is only used with AcroAVSite
    ''' objects (not committing to this right now).</remarks>
    Public Property LiveIPDDomDoc() As AcrobatAccessLib.IPDDomDocument
        Get
            LiveIPDDomDoc = mobjLiveIPDDomDoc
        End Get
        Set(ByVal value As AcrobatAccessLib.IPDDomDocument)
            mobjLiveIPDDomDoc = value
        End Set
    End Property
    ''' <summary>
    ''' Handles the Acrobat IPDDomDocument and AcroPDDoc connections
    ''' </summary>
    Public Property PdfConnections() As CPdfConnections
        Get
            PdfConnections = mobjPdfConnections
        End Get
        Set(ByVal value As CPdfConnections)
            mobjPdfConnections = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Sets explicit starting values: both handles IntPtr.Zero and LastTargeted False. The COM
    ''' references stay Nothing until a caller assigns them.
    ''' </summary>
    Public Sub New()
        Try
            mhwndAcrobatSDIWindow = IntPtr.Zero
            mhwndAVPageViewHwnd = IntPtr.Zero
            mblnLastTargeted = False
        Catch ex As Exception
        End Try
    End Sub
#Region " GetUnderlyingDocState "
    ''' <summary>
    ''' Use the native Adobe COM interfaces to get the state of the underlying document at any given point in time.
    ''' </summary>
    Private Function GetDocInfo(Optional ByRef strFileName As String = "", Optional ByRef intPages As Integer = 0,
                                    Optional ByRef intFirstVisiblePage As Integer = 0, Optional ByRef intLastVisiblePage As Integer = 0,
                                    Optional ByRef intStatus As Integer = 0, Optional ByRef strLanguage As String = "") As Boolean

        ' ErrorHandler below does Resume Next, so a failing statement is skipped and the next one
        ' runs. If the COM call fails, the ByRef arguments keep whatever values the caller passed
        ' in.
        On Error GoTo ErrorHandler

        ' With no document attached, all six ByRef arguments come back unchanged, which is how the
        ' getters end up returning their defaults.
        If mobjLiveIPDDomDoc Is Nothing Then GoTo ExitHandler

        ' One COM round trip fills all six outputs at once. Each public getter calls this whole
        ' method even when it needs a single field.
        mobjLiveIPDDomDoc.GetDocInfo(strFileName, intPages, intFirstVisiblePage, intLastVisiblePage, intStatus,
                                        strLanguage)

        'File Name
        'This occurs for pdfs that catch the 'Save As' event
        If strFileName = "" Then GoTo ExitHandler

        'Additional needed file name work
        'Used for handling network file paths
        If strFileName.Length >= 1 Then
            ' Only paths starting with "/" are rewritten; any other non-empty path is returned as
            ' Acrobat gave it.
            If strFileName.Substring(0, 1) = "/" Then
                ' A "/" at index 2 marks a drive-letter form. For example, "/C/Docs/a.pdf" becomes
                ' "C:\Docs/a.pdf" and then "C:\Docs\a.pdf" after the slash replace.
                If strFileName.Length >= 3 AndAlso strFileName.Substring(2, 1) = "/" Then
                    strFileName = strFileName.Substring(1, 1) & ":\" & strFileName.Substring(3)
                    strFileName = strFileName.Replace("/", "\")
                Else
                    ' Otherwise the leading slash is dropped and "\\" is prefixed to build a UNC
                    ' path. For example, "/server/share/a.pdf" becomes "\\server\share\a.pdf".
                    strFileName = strFileName.Substring(1)
                    strFileName = "\\" & strFileName
                    strFileName = strFileName.Replace("/", "\")
                End If
            End If
        End If

' Reached both on early exits and after normalization. Callers here ignore the Boolean result and
' read only the ByRef values.
ExitHandler:
        On Error Resume Next

        Exit Function

ErrorHandler:
        Resume Next

    End Function
#End Region

#Region " ClosePdf "
    ''' <summary>
    ''' Returns True only when the close step is reached. Returns False when there is no PDDoc or
    ''' AVDoc, or the requested save fails.
    ''' </summary>
    Public Function ClosePdf(ByVal blnSaveChanges As Boolean, Optional ByVal blnSaveAs As Boolean = False,
                                Optional ByVal strNewFilePath As String = "", Optional ByVal blnOverwrite As Boolean = False,
                                Optional ByRef strErrMsg As String = "") As Boolean

        ' Stays False unless execution reaches the line after the close call.
        Dim blnResult As Boolean = False
        Dim strCurrentFilePath As String = String.Empty
        Dim strDestinationFilePath As String = String.Empty

        On Error GoTo ErrorHandler

        ' Logs every inbound parameter on entry. strErrMsg is not logged because it is an output.
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Inbound params -> (blnSaveChanges=" & _
                                        blnSaveChanges.ToString & ")(blnSaveAs=" & blnSaveAs.ToString & _
                                        ")(strNewFilePath='" & strNewFilePath & "')(blnOverwrite=" & blnOverwrite.ToString & ")")
            End If
        End If

        ' The PDDoc is required even when no save is requested, so a caller holding only an AVDoc
        ' cannot close through this method.
        If mobjLiveAcroPDDoc Is Nothing Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjLiveAcroPDDoc is Nothing! -> Aborting!")
                End If
            End If
            GoTo ExitHandler
        End If

        ' Saving happens before closing so the close can skip Acrobat's own save. If the save
        ' fails, the document stays open and False is returned, with SavePdf's message in the
        ' shared strErrMsg.
        If blnSaveChanges Then
            'Save any changes first.
            If Not SavePdf(blnSaveAs, strNewFilePath, blnOverwrite, strErrMsg) Then
                GoTo ExitHandler
            End If
        End If

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEF closing the PDF.")
            End If
        End If

        'Now close the file  (NOTE: If sender specified SaveChanges, then it should already be done by this point.)
        If mobjLiveAcroAVDoc Is Nothing Then GoTo ExitHandler
        ' The argument is the AcroAVDoc.Close no-save flag, so Acrobat closes without prompting
        ' and discards unsaved edits. Any save the caller wanted was already done above.
        mobjLiveAcroAVDoc.Close(1)

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFT closing the PDF.")
            End If
        End If

        ' ErrorHandler resumes at the next statement, so an error raised inside Close is traced
        ' and execution still reaches this line.
        blnResult = True

ExitHandler:
        On Error Resume Next

        ' The exit trace shows the final result on both success and abort paths.
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Returning " & blnResult & " -> (blnResult=" & blnResult.ToString & ")")
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
            End If
        End If

        ClosePdf = blnResult

        Exit Function

ErrorHandler:
        ' Err is read into locals before any tracing, so the logging calls cannot change the
        ' captured error number and text.
        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNum, strErrDesc, 0, genmTraceLineColor.Red)
            End If
        End If
        ' Continues with the statement after the failing one rather than jumping to ExitHandler,
        ' so later steps still run after an error.
        Resume Next

    End Function
#End Region

#Region " SavePdf "
    ''' <summary>
    ''' Saves the live PDDoc either to its current path or, for Save As, to strNewFilePath. Returns
    ''' Acrobat's Save result, or False on any precondition failure.
    ''' </summary>
    Public Function SavePdf(
            ByVal blnSaveAs As Boolean,
            Optional ByVal strNewFilePath As String = "",
            Optional ByVal blnOverwrite As Boolean = False,
            Optional ByRef strErrMsg As String = "") As Boolean

        ' Receives the COM Save result. It stays False on every early exit.
        Dim blnResult As Boolean = False
        Dim strCurrentFilePath As String = String.Empty
        Dim strDestinationFilePath As String = String.Empty

        On Error GoTo ErrorHandler

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Inbound params -> (blnSaveAs=" & _
                                        blnSaveAs.ToString & ")(strNewFilePath='" & strNewFilePath & "')(blnOverwrite=" & blnOverwrite.ToString & ")")
            End If
        End If

        If mobjLiveAcroPDDoc Is Nothing Then
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "mobjLiveAcroPDDoc is Nothing! -> Aborting!")
                End If
            End If
            GoTo ExitHandler
        End If

        ' Save As needs a destination. An empty strNewFilePath returns False without setting
        ' strErrMsg.
        If blnSaveAs Then
            If strNewFilePath = String.Empty Then GoTo ExitHandler
            strDestinationFilePath = strNewFilePath
        Else
            ' A plain save reuses the normalized path from GetFilePath, so it depends on
            ' LiveIPDDomDoc being set as well as the PDDoc.
            strCurrentFilePath = GetFilePath()
            strDestinationFilePath = strCurrentFilePath
        End If

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "strDestinationFilePath='" & strDestinationFilePath & "'")
            End If
        End If

        ' The non-short-circuit And means FileExists runs even for plain saves, but only Save As
        ' with blnOverwrite False is blocked. For example, Save As to an existing file with
        ' blnOverwrite False sets the message and returns False, while a plain save always writes
        ' over its own file.
        If blnSaveAs And FileIO.FileSystem.FileExists(strDestinationFilePath) And blnOverwrite = False Then
            strErrMsg = "Unable to save the PDF because the specified file name already exists."
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "strErrMsg='" & strErrMsg & "'")
                End If
            End If
            GoTo ExitHandler
        Else
            ' The Save call that follows passes type 1, which the Acrobat API defines as a full
            ' save, plus the destination path. Its Boolean result becomes this method's return
            ' value.
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEF calling mobjLiveAcroPDDoc.Save().")
                End If
            End If
            'Save the doc
            blnResult = mobjLiveAcroPDDoc.Save(1, strDestinationFilePath)
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFT calling mobjLiveAcroPDDoc.Save() -> (blnResult=" & blnResult.ToString & ")")
                End If
            End If
        End If

ExitHandler:
        On Error Resume Next

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
            End If
        End If

        ' Unlike ClosePdf, the exit trace here does not log the result, but the AFT trace above
        ' already records it when Save ran.
        SavePdf = blnResult

        Exit Function

ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, intErrNum, strErrDesc, 0, genmTraceLineColor.Red)
            End If
        End If
        ' Resumes at the next statement. An error inside Save leaves blnResult False and falls
        ' through to the AFT trace and ExitHandler.
        Resume Next

    End Function
#End Region

#Region " GetDocState "
    ''' <summary>
    ''' Returns the status integer from GetDocInfo converted to genmPDFDocState.
    ''' </summary>
    Public Function GetDocState() As genmPDFDocState

        Dim intStatus As Integer = 0
        Dim enmResult As genmPDFDocState = genmPDFDocState.Unknown

        On Error GoTo ErrorHandler

        Dim strFileName As String = ""
        Dim intPages As Integer = 0
        Dim intFirstVisiblePage As Integer = 0
        Dim intLastVisiblePage As Integer = 0
        Dim strLanguage As String = ""

        GetDocInfo(strFileName, intPages, intFirstVisiblePage, intLastVisiblePage, intStatus, strLanguage)

        ' This assignment replaces the Unknown default whenever it runs, including when no
        ' document is attached and intStatus is still 0.
        enmResult = intStatus

ExitHandler:
        On Error Resume Next

        GetDocState = enmResult

        Exit Function

ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        Resume Next

    End Function

#End Region

#Region " GetFileName "
    ''' <summary>
    ''' Builds the name from the normalized path. For example, "C:\Docs\report.v2.pdf" gives
    ''' "report.v2.pdf", and with blnIncludeFileExt False it gives "report.v2".
    ''' </summary>
    Public Function GetFileName(Optional blnIncludeFileExt As Boolean = False) As String

        Dim strFilePath As String = String.Empty
        Dim strResult As String = String.Empty
        Dim intCount As Integer = 0

        On Error GoTo ErrorHandler

        Dim intPages As Integer = 0
        Dim intFirstVisiblePage As Integer = 0
        Dim intLastVisiblePage As Integer = 0
        Dim intStatus As Integer = 0
        Dim strLanguage As String = ""

        GetDocInfo(strFilePath, intPages, intFirstVisiblePage, intLastVisiblePage, intStatus, strLanguage)

        strResult = System.IO.Path.GetFileName(strFilePath)

        If blnIncludeFileExt = False Then
            ' The scan starts at the last character and walks backward, so only the text after the
            ' final dot is removed.
            intCount = strResult.Length - 1
            ' Without a dot, or with an empty path, the name is returned as is. A name that starts
            ' with its only dot, such as ".pdf", becomes empty.
            If strResult.Contains(".") Then
                For intCount = intCount To 0 Step -1
                    If strResult.Substring(intCount, 1) = "." Then
                        strResult = strResult.Substring(0, intCount)
                        Exit For
                    End If
                Next
            End If
        End If

ExitHandler:
        On Error Resume Next

        GetFileName = strResult

        Exit Function

ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        Resume Next

    End Function

#End Region

#Region " GetFilePath "
    ''' <summary>
    ''' Returns the path after GetDocInfo's slash conversion. The result is empty when no
    ''' IPDDomDocument is attached or Acrobat reports no file name. SavePdf relies on this for plain
    ''' saves.
    ''' </summary>
    Public Function GetFilePath() As String

        Dim strResult As String = String.Empty
        On Error GoTo ErrorHandler

        Dim intPages As Integer = 0
        Dim intFirstVisiblePage As Integer = 0
        Dim intLastVisiblePage As Integer = 0
        Dim intStatus As Integer = 0
        Dim strLanguage As String = ""

        GetDocInfo(strResult, intPages, intFirstVisiblePage, intLastVisiblePage, intStatus, strLanguage)

ExitHandler:
        On Error Resume Next
        GetFilePath = strResult

        Exit Function

ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        Resume Next
    End Function
#End Region

#Region " GetFirstVisiblePageNumber "
    ''' <summary>
    ''' Returns the first visible page exactly as Acrobat reports it, with no conversion. It returns
    ''' 0 when no document is attached or the COM call fails.
    ''' </summary>
    Public Function GetFirstVisiblePageNumber() As Integer

        Dim intFirstVisiblePage As Integer = 0

        On Error GoTo ErrorHandler
        Dim strFileName As String = ""
        Dim intPages As Integer = 0
        Dim intLastVisiblePage As Integer = 0
        Dim intStatus As Integer = 0
        Dim strLanguage As String = ""

        GetDocInfo(strFileName, intPages, intFirstVisiblePage, intLastVisiblePage, intStatus, strLanguage)

ExitHandler:
        On Error Resume Next

        GetFirstVisiblePageNumber = intFirstVisiblePage

        Exit Function

ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        Resume Next

    End Function

#End Region

#Region " GetLanguage "
    ''' <summary>
    ''' Here the language output is bound straight to strResult, and the other outputs go to
    ''' throwaway locals.
    ''' </summary>
    Public Function GetLanguage() As String

        Dim intPages As Integer = 0
        Dim intFirstVisiblePage As Integer = 0
        Dim intLastVisiblePage As Integer = 0
        Dim intStatus As Integer = 0
        Dim strResult As String = String.Empty

        On Error GoTo ErrorHandler

        Dim strFileName As String = ""

        GetDocInfo(strFileName, intPages, intFirstVisiblePage, intLastVisiblePage, intStatus, strResult)

ExitHandler:
        On Error Resume Next

        GetLanguage = strResult

        Exit Function

ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        Resume Next

    End Function

#End Region

#Region " GetLastVisiblePageNumber "
    ''' <summary>
    ''' Mirrors GetFirstVisiblePageNumber but returns the last visible page, or 0 without a
    ''' document.
    ''' </summary>
    Public Function GetLastVisiblePageNumber() As Integer

        Dim intLastVisiblePage As Integer = 0

        On Error GoTo ErrorHandler

        Dim strFileName As String = ""
        Dim intPages As Integer = 0
        Dim intFirstVisiblePage As Integer = 0
        Dim intStatus As Integer = 0
        Dim strLanguage As String = ""

        GetDocInfo(strFileName, intPages, intFirstVisiblePage, intLastVisiblePage, intStatus, strLanguage)

ExitHandler:
        On Error Resume Next

        GetLastVisiblePageNumber = intLastVisiblePage

        Exit Function

ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        Resume Next

    End Function

#End Region

#Region " GetPageCount "
    ''' <summary>
    ''' PrintPDF uses this count to bound its page range. A result of 0 (no document, or a failed
    ''' call) makes PrintPDF return False.
    ''' </summary>
    Public Function GetPageCount() As Integer

        Dim intPages As Integer = 0

        On Error GoTo ErrorHandler

        Dim strFileName As String = ""
        Dim intFirstVisiblePage As Integer = 0
        Dim intLastVisiblePage As Integer = 0
        Dim intStatus As Integer = 0
        Dim strLanguage As String = ""

        GetDocInfo(strFileName, intPages, intFirstVisiblePage, intLastVisiblePage, intStatus, strLanguage)

ExitHandler:
        On Error Resume Next

        GetPageCount = intPages

        Exit Function

ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        Resume Next

    End Function
#End Region

#Region " GetSelectedText "
    ''' <summary>
    ''' Reads the selection through IPDDomDocument.GetTextSelection rather than GetDocInfo. It
    ''' returns an empty string when nothing is attached or the call fails.
    ''' </summary>
    Public Function GetSelectedText() As String

        Dim strResult As String = String.Empty

        On Error GoTo ErrorHandler

        If mobjLiveIPDDomDoc Is Nothing Then GoTo ExitHandler

        mobjLiveIPDDomDoc.GetTextSelection(strResult)

ExitHandler:
        On Error Resume Next

        GetSelectedText = strResult

        Exit Function

ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        Resume Next

    End Function

#End Region

#Region " PrintPDF OBSOLETE and replaced by PrintPDF_2"
    ''' <summary>
    ''' OBSOLETE!  Use PrintPDF_2 instead!!
    ''' </summary>
    ''' <remarks>This particular method does not execute with no UI.  It may still be useful for 
    ''' debugging a PDF print session and/or driver issues.</remarks>
    Public Function PrintPDF(ByVal intCopies As Integer) As Boolean

        Dim blnResult As Boolean = False
        Dim intPageCount As Integer = 0

        On Error GoTo ErrorHandler

        ' Needs both the AVDoc, for printing, and the IPDDomDocument, because GetPageCount gets
        ' its count through GetDocInfo.
        If mobjLiveAcroAVDoc Is Nothing Then GoTo ExitHandler

        intPageCount = GetPageCount()
        ' Zero pages covers both an empty count and a missing IPDDomDocument, and either returns
        ' False before anything prints.
        If intPageCount < 1 Then
            GoTo ExitHandler
        End If

        ' Each copy is a separate silent print job. With intCopies below 1 the loop never runs and
        ' the method returns True without printing.
        For intCounter As Integer = 1 To intCopies
            ' Pages are zero-based, so 10 pages print as 0 to 9. The remaining arguments are
            ' PostScript level 2, binary output allowed (-1) and no shrink-to-fit (0). A failed
            ' copy stops later copies and returns False.
            If mobjLiveAcroAVDoc.PrintPagesSilent(0, intPageCount - 1, 2, -1, 0) = False Then GoTo ExitHandler
        Next intCounter

        blnResult = True

ExitHandler:
        On Error Resume Next

        PrintPDF = blnResult

        Exit Function

ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        ' Unlike the other handlers, this one resumes at ExitHandler, so any error ends printing
        ' and returns False.
        Resume ExitHandler

    End Function
#End Region

#Region " PrintPDF_2 "
    Public Function PrintPDF_2(ByVal intCopies As Integer) As Boolean

        Dim blnResult As Boolean = False

        On Error GoTo ErrorHandler

ExitHandler:
        On Error Resume Next

        PrintPDF_2 = blnResult

        Exit Function

ErrorHandler:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        Resume Next

    End Function
#End Region

End Class
