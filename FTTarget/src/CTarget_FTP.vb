' Carries out the file-transfer steps of a script: one method fetches a URL into a local file
' through WebClient, and the others act on FTP connections looked up by letter in the
' mobjFtpConnections collection. Each Execute_ method takes a CAction, reads its settings from
' objAction.ExtProp under names returned by mobjConst.GetConst, reports progress through
' mobjRunSettings.UpdateExecutionStatus, and returns a Boolean while leaving any reason in the
' ByRef strErrMsg. The Diagnostics and RunSettings setters pass the same objects on to the helpers
' made in the constructor, so RunSettings must be assigned before any Execute_ method runs. The
' URL download shares two fields with its completion handler, which is how the waiting thread
' learns that the asynchronous transfer has ended and whether it failed.
Option Strict Off
Option Explicit On

Imports System.Net
Imports System.IO
Imports MiraRex.CConstants
Imports MiraRex.CConstants.genm
Imports GalvoTra
Imports GalvoTra.genmAction
Imports EvlaRo.CDiag
Imports FTTimer.CHighPerformanceTimer
Imports GalvoTra.genmFtpGoToFolderNavType
Imports GalvoTra.genmTraceLineColor
Imports FTWin32.CWin32Helper
Imports FTScriptProject
Imports FTScriptProject.CAction
Imports JalriRel.CRunSettings
Imports ZenviZa.CFtpConnections
Imports ZenviZa.CFtpConnection
Imports JalriRel.CProperties
Imports Microsoft.VisualBasic.FileIO

<ComClass()>
Partial Public Class CTarget_FTP

#Region "Private Class Variables..."

    ''' <summary>
    ''' Supplies the property names used for every ExtProp lookup through GetConst. It is created in
    ''' the constructor and can be replaced through Constants, and the new object is used from the
    ''' next lookup on.
    ''' </summary>
    Private mobjConst As MiraRex.CConstants
    ''' <summary>
    ''' Stays Nothing until the Diagnostics property is set. Every trace call in the class is
    ''' guarded by a Nothing test and then by IsTraceOn, so the class runs the same with tracing
    ''' absent.
    ''' </summary>
    Private mobjDiagnostics As EvlaRo.CDiag
    ''' <summary>
    ''' Helper used by the URL download to split the destination path, validate the file name, test
    ''' for and quote folders, and delete a partial file after a cancel.
    ''' </summary>
    Private mobjFTWin32 As FTWin32.CWin32Helper
    Private mobjRunSettings As JalriRel.CRunSettings
    ''' <summary>
    ''' Source of FTP connections by letter for every Ftp method. It receives Diagnostics and
    ''' RunSettings through this class's setters at the moment those setters run.
    ''' </summary>
    Private mobjFtpConnections As ZenviZa.CFtpConnections
    ''' <summary>
    ''' Written only by Downloader_DownloadFileCompleted from e.Error; Nothing means the last
    ''' transfer ended without an error. Execute_DownloadFile clears it before each transfer and
    ''' rethrows it if it is set.
    ''' </summary>
    Private mobjDownloadError As Exception
    ''' <summary>
    ''' Set True only by the completion handler, after it has stored the error. Execute_DownloadFile
    ''' resets it before each transfer and waits on it after IsBusy turns False.
    ''' </summary>
    Private mblnDownloadCompleted As Boolean

#End Region

#Region "Public Properties..."

    ''' <summary>
    ''' Replaces or returns the constants object used for all property-name lookups. Unlike
    ''' Diagnostics and RunSettings, nothing is forwarded to the helper objects when it is set.
    ''' </summary>
    Public Property Constants() As MiraRex.CConstants
        Get
            Constants = mobjConst
        End Get
        Set(ByVal Value As MiraRex.CConstants)
            mobjConst = Value
        End Set
    End Property

#End Region

#Region "Class Event Procedures..."

    ''' <summary>
    ''' Creates the three helper objects in the order Win32 helper, connection collection,
    ''' constants. An exception is swallowed, so a failure on one leaves it and every field after it
    ''' as Nothing, and later calls through those fields fail.
    ''' </summary>
    Sub New()

        'We don't have an instance of Diagnostics to use yet...
        'so null it out...
        mobjDiagnostics = Nothing

        Try
            mobjFTWin32 = New FTWin32.CWin32Helper
            mobjFtpConnections = New ZenviZa.CFtpConnections
            mobjConst = New MiraRex.CConstants

        Catch exc As Exception

            'We don't have an instance of Diagnostics to use yet...
            'so DO NOTHING...

        End Try

    End Sub

    ''' <summary>
    ''' The setter forwards the same diagnostics object to the Win32 helper and the connection
    ''' collection, so it depends on the constructor having created both. Setting Nothing turns
    ''' tracing off in all three.
    ''' </summary>
    Public Overloads Property Diagnostics() As EvlaRo.CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(ByVal Value As EvlaRo.CDiag)
            mobjDiagnostics = Value
            mobjFTWin32.Diagnostics = Value
            mobjFtpConnections.Diagnostics = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter only stores the new collection. It does not pass on the Diagnostics or
    ''' RunSettings already given to this class, so those setters must run again after a replacement
    ''' if the new collection should receive them.
    ''' </summary>
    Public Overloads Property FtpConnections() As ZenviZa.CFtpConnections
        Get
            FtpConnections = mobjFtpConnections
        End Get
        Set(ByVal Value As ZenviZa.CFtpConnections)
            mobjFtpConnections = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before any Execute_ method runs, since each one calls UpdateExecutionStatus or
    ''' Core.TranslateEntireString on it. The value is also pushed into whichever connection
    ''' collection is current at the time.
    ''' </summary>
    Public Overloads Property RunSettings() As JalriRel.CRunSettings
        Get
            RunSettings = mobjRunSettings
        End Get
        Set(ByVal value As JalriRel.CRunSettings)
            mobjRunSettings = value
            mobjFtpConnections.RunSettings = mobjRunSettings
        End Set
    End Property

#End Region

#Region "Class Methods..."

    ''' <summary>
    ''' The method returns True only after the download loop ends without a cancel or a transfer error. A wrong
    ''' action type or a cancel returns False without setting strErrMsg. Every path leaves
    ''' through vExit.
    ''' </summary>
    Public Function Execute_DownloadFile(ByRef objAction As CAction, ByRef strErrMsg As String) As Boolean

        'Purpose:   Downloads a file from the web to the local hard drive...
        'Inputs:    objAction  - A string containing the Action to perform.
        '           strErrMsg  - A string passed ByRef to contain an error
        '                        message if the action failed.
        'Outputs:   Returns TRUE if successful, FALSE otherwise.
        'Calls by:  Action

        Const DOWNLOAD_FILE_STATUS As String = "Downloading file (%TOTAL_FILE_SIZE) ... "

        Dim vblnResult As Boolean
        Dim vstrResult As String
        Dim vstrFileURL As String
        Dim vstrDownloadTo As String
        Dim vstrParentFolder As String = String.Empty
        Dim vstrFileName As String = String.Empty
        Dim vstrFileExt As String = String.Empty
        Dim vblnOverwriteFile As Boolean
        Dim objDownloader As WebClient
        Dim objFileUri As Uri
        Dim objStopWatch As FTTimer.CHighPerformanceTimer
        Dim vstrWebClientStatus As String
        Dim objWebRequest As WebRequest
        Dim objWebResponse As WebResponse
        Dim vlngContentLength As Long
        Dim vdblContentLength As Double
        Dim vstrContentLengthUnitOfMeasure As String = String.Empty
        Dim vstrLocalFolder As String = String.Empty
        Dim vstrFileInfo As FileInfo
        Dim objIntervalTimer As FTTimer.CHighPerformanceTimer
        Dim objCancelWaitTimer As FTTimer.CHighPerformanceTimer
        Dim vblnParentFolderCreated As Boolean = False

        ' From here on any runtime error, including an exception raised by Throw further down,
        ' jumps to vError, which replaces strErrMsg with a generic message and continues at vExit.
        ' vblnResult is never set True on that route.
        On Error GoTo vError
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
        End If

        ' This exit happens before the WebClient is created, so objDownloader is still Nothing and
        ' vExit skips the handler removal and disposal.
        If objAction.ActionType <> genmDownloadFile Then


            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "ABORTING ->  Action is NOT of type genmAction.DownloadFile!")
            End If

            GoTo vExit

        End If

        ' The stopwatch is used only for its Pause calls, the interval timer paces the
        ' once-a-second status updates, and the cancel-wait timer limits how long a partial file
        ' is retried for deletion.
        objDownloader = New WebClient
        objStopWatch = New FTTimer.CHighPerformanceTimer
        objIntervalTimer = New FTTimer.CHighPerformanceTimer
        objCancelWaitTimer = New FTTimer.CHighPerformanceTimer

        With objAction.ExtProp

            'Load paras from Action object...
            vstrFileURL = .Value(mobjConst.GetConst(cprDownloadURL).ToString).ToString
            ' The URL and destination are both passed through TranslateEntireString before use,
            ' while the overwrite flag below is converted with CBool directly and is not
            ' translated.
            vstrDownloadTo = .Value(mobjConst.GetConst(cprDownloadTo).ToString).ToString

            With mobjRunSettings.Core
                vstrFileURL = .TranslateEntireString(vstrFileURL)
                vstrDownloadTo = .TranslateEntireString(vstrDownloadTo)
            End With

            ' With Option Strict Off, CBool takes strings such as "True" or numbers, where 0 gives
            ' False. A value that cannot be converted raises an error that leads to vError and the
            ' generic message.
            vblnOverwriteFile = CBool(.Value(mobjConst.GetConst(cprOverwrite_File_Ex).ToString))

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "strFileURL -> '" & vstrFileURL.ToString & "'")
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "strDownloadTo -> '" & vstrDownloadTo.ToString & "'")
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "blnOverwriteFile -> " & vblnOverwriteFile.ToString)
            End If

            'NOTE: We don't need to validate file for its path here.
            '      The script properties page takes care of all
            '      that for us...

            'Make sure the parent folder exists...
            Call mobjFTWin32.GetPathElements(vstrDownloadTo, vstrParentFolder, vstrFileName, vstrFileExt)

            'Validate that we got a valid file name...
            If vstrFileName = "" OrElse vstrFileExt = "." OrElse Not mobjFTWin32.IsValidFileName(vstrFileName & vstrFileExt) Then

                ' Reached when the split-out name is empty, the extension is exactly ".", or
                ' IsValidFileName rejects name plus extension. The message quotes that combined
                ' name, and no folder has been created at this point.
                strErrMsg = "Unable to download the file because the destination file name is invalid:" & vbNewLine _
                          & vbNewLine _
                          & mobjFTWin32.QuoteWrap(vstrFileName & vstrFileExt, True)

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, strErrMsg)
                End If

                ' Leaves with strErrMsg set, before any folder creation or network access.
                GoTo vExit

            End If

            'Make sure the target folder exists...
            If Not mobjFTWin32.DirectoryExists(vstrParentFolder) Then

                'Create the folder...
                FileSystem.CreateDirectory(vstrParentFolder)

                'Check that we were able to create the folder...
                If Not mobjFTWin32.DirectoryExists(vstrParentFolder) Then

                    ' Reached only when CreateDirectory returned without an error but the folder
                    ' is still not reported as present. An exception thrown by CreateDirectory
                    ' goes to vError instead.
                    strErrMsg = "Unable to download the file because the destination directory does not exist:" & _
                                vbNewLine & vbNewLine & mobjFTWin32.QuoteWrap(vstrParentFolder, True)

                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, strErrMsg)
                    End If

                    GoTo vExit

                Else

                    ' Records that this call made the folder, so the cancel branch can remove it
                    ' again. A folder that already existed is never marked and is never deleted by
                    ' this method.
                    vblnParentFolderCreated = True

                End If

            End If

            'Does the destination file exist?...
            If vblnOverwriteFile = False AndAlso FileSystem.FileExists(vstrDownloadTo) Then

                'File exists and cannot be overwritten by the current setting...

                strErrMsg = "Unable to download the file because it would overwrite an existing file."

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, strErrMsg)
                End If

                ' The check runs after folder creation but can only succeed when the folder
                ' already existed, so this exit never leaves a freshly made folder behind. With
                ' overwrite allowed, the existing file is left for the download to replace.
                GoTo vExit

            End If

            'Update the status widow...
            With objDownloader
                ' This status covers the Uri parsing and the HEAD request below, and it is
                ' replaced by the sized status once the content length is known.
                vstrWebClientStatus = "Preparing to download file ... please wait."
                Call mobjRunSettings.UpdateExecutionStatus(vstrWebClientStatus)
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                                   "Status updated -> " & vstrWebClientStatus)
                End If
            End With

            'Start downloading the file...
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                               "BEFORE setting up the File Uri -> objFileUri.")
            End If
            ' A malformed URL makes the Uri constructor throw, which leads to vError and the
            ' generic message before any request is sent.
            objFileUri = New Uri(vstrFileURL)
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                               "AFTER setting up the File Uri -> objFileUri.")
            End If

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                               "BEFORE creating the web request (objWebRequest).")
            End If
            ' WebRequest.Create picks the request type from the URL scheme. The HEAD method asks
            ' only for headers, so the size can be learned before the transfer starts without
            ' fetching the body.
            objWebRequest = HttpWebRequest.Create(vstrFileURL)
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                               "AFTER creating the web request (objWebRequest).")
            End If

            objWebRequest.Method = "HEAD"

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                               "BEFORE getting the web response (objWebResponse).")
            End If
            ' A failed HEAD request, such as a not-found reply, throws here and ends the method
            ' through vError, so the download itself is never started. The response stays open
            ' until vExit closes it.
            objWebResponse = objWebRequest.GetResponse
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                               "AFTER getting the web response (objWebResponse).")
            End If

            ' A negative length means the server gave no size, and the status text below shows
            ' "unknown size" in that case.
            vlngContentLength = objWebResponse.ContentLength
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                               "objWebResponse.ContentLength = " & _
                                                                               objWebResponse.ContentLength.ToString)
            End If

            'Get the correct units of measure for the content length...
            Select Case vlngContentLength
                ' The thresholds are 2^30 = 1,073,741,824 and 2^20 = 1,048,576 bytes. Example:
                ' 1,610,612,736 bytes is at least 2^30, giving 1.50 GB.
                Case Is >= (2 ^ 30) 'GB's
                    vdblContentLength = vlngContentLength / 2 ^ 30
                    vstrContentLengthUnitOfMeasure = "GB"
                ' Example: 5,242,880 bytes is below 2^30 but at least 2^20, so 5,242,880 /
                ' 1,048,576 gives 5.00 MB.
                Case Is >= (2 ^ 20) 'MB's
                    vdblContentLength = vlngContentLength / 2 ^ 20
                    vstrContentLengthUnitOfMeasure = "MB"
                Case Else
                    ' Every length under 1 MB lands here, including 0 and negative values.
                    ' Example: 512 bytes gives 0.50 KB, and 0 gives 0.00 KB.
                    vdblContentLength = vlngContentLength / 2 ^ 10
                    vstrContentLengthUnitOfMeasure = "KB"
            End Select

            'Add the content length to the status message...
            vstrResult = DOWNLOAD_FILE_STATUS
            ' Only a negative length is reported as unknown; zero still shows "0.00 KB".
            ' vstrResult keeps this prefix without a percentage so the loop can append a new
            ' percentage each time.
            If vlngContentLength >= 0 Then
                vstrResult = vstrResult.Replace("%TOTAL_FILE_SIZE", _
                                                vdblContentLength.ToString("0.00") & _
                                                " " & vstrContentLengthUnitOfMeasure)
            Else
                vstrResult = vstrResult.Replace("%TOTAL_FILE_SIZE", "unknown size")
            End If

            'Close the previous (intermediate) status message...
            vstrWebClientStatus = vstrResult & "0% complete"
            ' Example status: "Downloading file (5.00 MB) ... 0% complete".
            Call mobjRunSettings.UpdateExecutionStatus(vstrWebClientStatus)
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                               "Status updated -> " & vstrWebClientStatus)
            End If

            'Begin the download operation...
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                               "BEFORE calling .DownloadFileAsync().")
            End If
            ' Both shared fields are reset before the handler is attached and the transfer starts.
            ' Without the reset, a True flag left by an earlier call would end the completion wait
            ' at once, and an old error could be rethrown.
            mobjDownloadError = Nothing
            mblnDownloadCompleted = False
            ' The handler is attached before the transfer starts so that a completion arriving
            ' quickly cannot be missed. vExit removes it on every path.
            AddHandler objDownloader.DownloadFileCompleted, AddressOf Downloader_DownloadFileCompleted
            ' DownloadFileAsync returns at once and writes the destination file in the background.
            ' IsBusy stays True until the transfer finishes, fails or is cancelled.
            objDownloader.DownloadFileAsync(objFileUri, vstrDownloadTo)
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                               "AFTER calling .DownloadFileAsync().")
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                               "BEFORE entering the .IsBusy loop.")
            End If

            'While the file is downloading this code will continue to execute, simulating
            '(vba) DoEvents...to prevent a hang condition...
            objIntervalTimer.StartTimer()
            ' Each pass checks whether a status update is due, pauses 50 ms and then checks the
            ' break button, so a cancel is noticed within roughly one pause.
            Do While objDownloader.IsBusy

                'Update the status...
                If objIntervalTimer.CalculateElapsedTime >= 1000 Then

                    'Get a reference to the destination file...
                    vstrFileInfo = New FileInfo(vstrDownloadTo)
                    ' The percentage is the current file length over the HEAD length. Example:
                    ' 2,621,440 of 5,242,880 bytes gives 50% complete. A length of zero or below
                    ' shows only the prefix. Setting vstrFileInfo here also marks that at least
                    ' one update happened, which the code after the loop checks.
                    If Not vstrFileInfo Is Nothing Then

                        'Translate the current bytes downloaded into a percentage and add it
                        'to the status message...
                        If vlngContentLength > 0 Then vstrWebClientStatus = vstrResult & CStr(CLng((vstrFileInfo.Length / vlngContentLength) * 100)) & "% complete" Else vstrWebClientStatus = vstrResult
                        ' Status updates are rate-limited by the interval timer, so a long
                        ' download sends about one update per second.
                        Call mobjRunSettings.UpdateExecutionStatus(vstrWebClientStatus)
                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                                           "Status updated -> " & vstrWebClientStatus)
                        End If

                        'Re-start the interval timer...
                        objIntervalTimer.StopTimer()
                        ' The restart happens only after an update, so the next update comes about
                        ' 1000 ms later.
                        objIntervalTimer.StartTimer()

                    End If

                End If

                'Pause the script for 50 milliseconds...
                objStopWatch.Pause(50, False)

                'Check if the user has clicked the BREAK (or cancel) button on the
                'script engine...
                If mobjRunSettings.BreakButtonClicked = True Then

                    ' Cancel path: it asks WebClient to stop, waits until it is idle, tries to
                    ' delete the partial file, removes a folder this call created, and then leaves
                    ' with vblnResult still False.
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                                       "User pressed the BREAK button to abort the Action.")
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                                       "BEFORE calling .CancelAsync().")
                    End If

                    'Cancel the download operation...
                    Call mobjRunSettings.UpdateExecutionStatus("Cancelling file download...")
                    ' CancelAsync only requests the stop; the loop below waits until IsBusy turns
                    ' False before the file is touched.
                    objDownloader.CancelAsync()
                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                                       "AFTER calling .CancelAsync().")
                    End If

                    'While is the cancelation is taking place this code will continue to execute,
                    'simulating (vba) DoEvents...to prevent a hang condition...
                    Do While objDownloader.IsBusy

                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                                           "WAIT for download to be CANCELLED.")
                        End If

                        ' There is no time limit on this wait; it ends only when IsBusy turns
                        ' False.
                        objStopWatch.Pause(10, False)
                    Loop

                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                                       "Download has been CANCELLED.")
                    End If

                    'Start the clean-up wait timer...
                    objCancelWaitTimer.StartTimer()

                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                                       "BEFORE attempting to delete the partially downloaded file.")
                    End If

                    'If the file still exists...try to delete it...
                    Do While FileSystem.FileExists(vstrDownloadTo)
                        ' Errors from the delete are ignored while retrying, and the vError
                        ' handler is restored straight after so later errors still route there.
                        ' With 10 ms pauses against the 5000 ms limit, a locked file gets several
                        ' hundred attempts at most.
                        On Error Resume Next
                        Call mobjFTWin32.DeleteFile(vstrDownloadTo)
                        On Error GoTo vError

                        'Give the system at least 5 seconds to kill the partially
                        'downloaded file...
                        If objCancelWaitTimer.CalculateElapsedTime >= 5000 Then

                            'Timeout expired...
                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                                               "Attempt to delete file TIMED OUT.")
                            End If

                            ' On timeout the partial file is left where it is, and the method
                            ' still takes the cancel exit below.
                            Exit Do

                        End If

                        objStopWatch.Pause(10, False)
                    Loop

                    'Delete the download directory if it didn't exist before...
                    If vblnParentFolderCreated = True Then
                        ' DeleteAllContents removes the folder together with anything in it,
                        ' including a file the loop could not delete. Only vstrParentFolder itself
                        ' is removed, not any higher folders CreateDirectory may have made. An
                        ' error here leads to vError and the generic message.
                        FileSystem.DeleteDirectory(vstrParentFolder, DeleteDirectoryOption.DeleteAllContents)
                    End If

                    If Not mobjDiagnostics Is Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            ' This existence test only chooses which trace line to write and does
                            ' not change the result.
                            If FileSystem.FileExists(vstrDownloadTo) = False Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                             "SUCCESSFULLY deleted the file!")
                            Else
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                             "FAILED to delete the file!")
                            End If
                        End If
                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                                       "AFTER attempting to delete the partially downloaded file.")
                    End If

                    'Exit the .CancelAsync loop...
                    objCancelWaitTimer.StopTimer()

                    ' Leaves with vblnResult False and strErrMsg as it was on entry. The
                    ' completion wait below is skipped, and vExit removes the handler before the
                    ' WebClient is disposed.
                    GoTo vExit

                End If

            Loop

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                               "AFTER the .IsBusy loop.")
            End If

            'The completed event comes through this thread's window messages when a form runs
            'the step, so hand them on until it has come...
            Do Until mblnDownloadCompleted
                ' IsBusy can turn False before the completed event has been handled, so this loop
                ' waits for the handler's flag. It has no time limit.
                objStopWatch.Pause(10)
            Loop

            'Check whether the transfer ended with an error...
            If Not mobjDownloadError Is Nothing Then
                ' On a failed transfer the partial file is deleted before the exception is raised
                ' again. The Throw is caught by On Error GoTo vError, so the caller gets the
                ' generic message rather than the exception text. A folder created by this call
                ' stays in place on this path.
                If FileSystem.FileExists(vstrDownloadTo) Then FileSystem.DeleteFile(vstrDownloadTo)
                Throw mobjDownloadError
            End If

            'If the file exists and the download was successful...
            '(objFileInfo will not be 'nothing')...
            If Not vstrFileInfo Is Nothing Then

                ' Runs only if at least one one-second update happened. A download that finishes
                ' within the first second leaves vstrFileInfo as Nothing and skips both the 100%
                ' status and the pause.
                vstrWebClientStatus = vstrResult & "100% complete"
                Call mobjRunSettings.UpdateExecutionStatus(vstrWebClientStatus)
                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                                   "Status updated -> " & vstrWebClientStatus)
                End If

                'Suspend the hi-speed timer before showing
                'the 100% completed status condition...
                objIntervalTimer.StopTimer()
                ' The 400 ms pause keeps the 100% status visible before vExit clears it.
                objIntervalTimer.Pause(400, False)

            End If

        End With

        'Returns a result code...
        vblnResult = True

' Every path, whether success, early exit, cancel or error, ends here. On Error Resume Next below
' makes any failing cleanup step, such as one on an object never created, be skipped so the rest
' of the cleanup still runs.
vExit:

        On Error Resume Next

        'Clear and destroy local objects...
        Call mobjRunSettings.UpdateExecutionStatus("")

        objIntervalTimer = Nothing
        objCancelWaitTimer = Nothing

        ' Closes the HEAD response; early exits reach here with it still Nothing.
        If Not objWebResponse Is Nothing Then objWebResponse.Close()
        objWebResponse = Nothing
        objWebRequest = Nothing

        If Not objDownloader Is Nothing Then
            ' Removing the handler stops this WebClient from writing the shared fields later.
            ' CancelAsync and Dispose then release it whether the transfer finished, was cancelled
            ' or failed.
            RemoveHandler objDownloader.DownloadFileCompleted, AddressOf Downloader_DownloadFileCompleted
            objDownloader.CancelAsync()
            objDownloader.Dispose()
        End If
        objDownloader = Nothing
        vstrFileInfo = Nothing
        objFileUri = Nothing
        objStopWatch = Nothing

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                           "Returning " & vblnResult.ToString & ".")
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
        End If

        ' The result is set only after cleanup and tracing, so it reflects vblnResult exactly as
        ' the main body or vError left it.
        Execute_DownloadFile = vblnResult

        ' Stops the normal path from running on into the vError handler below.
        Exit Function

' Shared error handler for the download. It is entered for runtime errors and for the rethrown
' transfer error, and always ends by going to vExit.
vError:

        Dim vintError As Integer
        Dim vstrError As String

        ' Err.Number and Description are read first, before the trace and debug calls below could
        ' change Err.
        vintError = Err.Number
        vstrError = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, vintError, vstrError)
        End If

        ' Replaces any message set earlier. The error number and text go only to the trace and
        ' PrintDebugMessage, not to the caller.
        strErrMsg = "The file could not be downloaded."

        Call PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, vintError, vstrError)

        ' vblnResult is still False here, so this route always returns False.
        GoTo vExit

    End Function

    ''' <summary>
    ''' Raised by WebClient when the transfer finishes, fails or is cancelled. The error is stored
    ''' before the flag, so by the time the waiting loop sees the flag, mobjDownloadError already
    ''' holds the outcome.
    ''' </summary>
    Private Sub Downloader_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        mobjDownloadError = e.Error
        mblnDownloadCompleted = True
    End Sub

    ''' <summary>
    ''' Follows the pattern shared by the Ftp methods: it translates the connection letter, looks
    ''' the connection up, refuses a missing or closed one with a message, and otherwise hands the
    ''' translated settings to the connection and returns its result.
    ''' </summary>
    Public Function Execute_FtpCreateFolder(ByRef objAction As CAction, ByRef strErrMsg As String) As Boolean

        'Purpose:   Creates a new folder/directory at the current working
        '           directory of the current FTP session/connection.
        'Inputs:    objAction  - A string containing the Action to perform.
        '           strErrMsg  - A string passed ByRef to contain an
        '                        error message if the action failed.
        'Outputs:   Returns TRUE if successful, FALSE otherwise.
        'Calls by:  Action

        Dim vblnResult As Boolean
        Dim vstrLetter As String
        Dim vobjConnection As ZenviZa.CFtpConnection
        Dim vstrNewFolder As String = String.Empty

        ' Under On Error Resume Next a failing statement is skipped and the method carries on.
        ' vblnResult then stays False unless the connection call itself returned True, and the
        ' fallback after the With block supplies a message.
        On Error Resume Next

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 1)
        End If

        ' This status is cleared again near the end of the method on every path.
        Call mobjRunSettings.UpdateExecutionStatus("Creating the folder...please wait.")

        With objAction.ExtProp

            'Get the connection letter...
            vstrLetter = .Value(mobjConst.GetConst(cprConnection_Letter).ToString).ToString
            ' The letter is translated before the lookup, so the script setting can produce the
            ' letter rather than hold it literally.
            vstrLetter = mobjRunSettings.Core.TranslateEntireString(vstrLetter)

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "strLetter = " & vstrLetter, 1)
            End If

            'Get a reference to the connection object...
            vobjConnection = mobjFtpConnections.GetConnectionFromLetter(vstrLetter)

            ' There are three outcomes: a letter with no connection, a connection that exists but
            ' reports it is not connected, or a usable connection. Only the last one reads the
            ' folder name and calls the connection.
            If vobjConnection Is Nothing Then

                ' Example: a letter of B gives "FTP Connection B does not exist."
                strErrMsg = "FTP Connection " & vstrLetter & " does not exist."

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FAILED to obtain a reference to the FTP Connection object.", 1)
                End If

            ElseIf Not vobjConnection.IsConnected Then

                'The connection exists, but user-res/password must have been changed
                'for the connection to be logged off...
                strErrMsg = "Unable to create the folder because the connection is closed."

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, strErrMsg, 1)
                End If

            Else

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "SUCCESSFULLY obtained a reference to the FTP Connection object.", 1)
                End If

                'Get the folder paths...
                vstrNewFolder = objAction.ExtProp.Value(mobjConst.GetConst(cprCreate_Folder_Name).ToString).ToString
                ' The folder name is translated and passed on unchanged; any checks on it are left
                ' to the connection's CreateFolder.
                vstrNewFolder = mobjRunSettings.Core.TranslateEntireString(vstrNewFolder)

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "New folder='" & vstrNewFolder & "'", 1)
                End If

                ' strErrMsg is passed into the connection call. If that call returns False and
                ' leaves the message blank or only spaces, the fallback after the With block sets
                ' a generic one. VB string comparison treats Nothing and "" as equal, so Nothing
                ' counts as blank.
                vblnResult = vobjConnection.CreateFolder(vstrNewFolder, strErrMsg)

            End If

        End With

        'Error handling (in case the above didn't trap it all)...
        If Not vblnResult And strErrMsg.Trim = vbNullString Then strErrMsg = "Unable to create the folder."

vExit:

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Returning " & vblnResult.ToString & ".", 1)
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 1)
        End If

        ' The status set at the start is cleared here on every path, after the return trace has
        ' been written.
        Call mobjRunSettings.UpdateExecutionStatus("")

        'Return a result code...
        Execute_FtpCreateFolder = vblnResult

        On Error GoTo 0

    End Function

    ''' <summary>
    ''' Same lookup and closed-connection checks as the other Ftp methods, then the translated file
    ''' name is passed to the connection's DeleteFile.
    ''' </summary>
    Public Function Execute_FtpDelete(ByRef objAction As CAction, ByRef strErrMsg As String) As Boolean

        'Purpose:   Deletes a file on the current folder of the current
        '           FTP session/connection.
        'Inputs:    objAction  - A string containing the Action to perform.
        '           strErrMsg  - A string passed ByRef to contain an error
        '                        message if the action failed.
        'Outputs:   Returns TRUE if successful, FALSE otherwise.
        'Calls by:  Action

        Dim vblnResult As Boolean
        Dim vstrLetter As String
        Dim vobjConnection As ZenviZa.CFtpConnection
        Dim vstrFileToDelete As String = String.Empty

        On Error Resume Next

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
        End If

        ' This status is cleared near the end of the method on every path.
        Call mobjRunSettings.UpdateExecutionStatus("Deleting file...please wait.")

        With objAction.ExtProp

            'Get the connection letter...
            vstrLetter = .Value(mobjConst.GetConst(cprConnection_Letter).ToString).ToString
            ' The letter is translated before the lookup, as in every Ftp method here.
            vstrLetter = mobjRunSettings.Core.TranslateEntireString(vstrLetter)

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "strLetter = " & vstrLetter)
            End If

            'Get a reference to the connection object...
            vobjConnection = mobjFtpConnections.GetConnectionFromLetter(vstrLetter)

            ' A missing connection and a closed connection each set their own message, so the
            ' generic fallback below applies only when the connection's DeleteFile returns False
            ' without explaining why.
            If vobjConnection Is Nothing Then

                strErrMsg = "FTP Connection " & vstrLetter & " does not exist."

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FAILED to obtain a reference to the FTP Connection object.")
                End If

            ElseIf Not vobjConnection.IsConnected Then

                'The connection exists, but user-res/password must have been changed
                'for the connection to be logged off...
                strErrMsg = "Unable to delete the file because the connection is closed."

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, strErrMsg)
                End If

            Else

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "SUCCESSFULLY obtained a reference to the FTP Connection object.")
                End If

                'Get the file to delete...
                vstrFileToDelete = objAction.ExtProp.Value(mobjConst.GetConst(cprFile_To_Delete).ToString).ToString
                ' The file name is translated and passed as is; the connection decides how it is
                ' resolved.
                vstrFileToDelete = mobjRunSettings.Core.TranslateEntireString(vstrFileToDelete)

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "File to delete='" & vstrFileToDelete & "'")
                End If

                ' The result and any message come straight from the connection's DeleteFile.
                vblnResult = vobjConnection.DeleteFile(vstrFileToDelete, strErrMsg, 1)

            End If

        End With

        'Error handling (in case the above didn't trap it all)...
        If Not vblnResult And strErrMsg.Trim = vbNullString Then strErrMsg = "Unable to delete the file."

vExit:

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Returning " & vblnResult.ToString & ".")
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
        End If

        Call mobjRunSettings.UpdateExecutionStatus("")

        'Return a result code...
        Execute_FtpDelete = vblnResult

        On Error GoTo 0

    End Function

    ''' <summary>
    ''' Downloads through an already open FTP connection. The local target is built from the folder
    ''' setting and the remote file name, and the connection is given the overwrite choice.
    ''' </summary>
    Public Function Execute_FtpDownload(ByRef objAction As CAction, ByRef strErrMsg As String) As Boolean

        'Purpose:   Downloads a file from the current folder of the
        '           current FTP session/connection to the local hard drive.
        'Inputs:    objAction  - A string containing the Action to perform.
        '           strErrMsg  - A string passed ByRef to contain an error
        '                        message if the action failed.
        'Outputs:   Returns TRUE if successful, FALSE otherwise.
        'Calls by:  Action

        Dim vblnResult As Boolean
        Dim vstrLetter As String
        Dim vobjConnection As ZenviZa.CFtpConnection
        Dim vstrFileToDownload As String = String.Empty
        Dim vstrDownloadToFolder As String = String.Empty
        Dim vstrTargetFile As String = String.Empty
        Dim vblnOverwrite As Boolean = False

        On Error Resume Next

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, , genmFtpDownload)
        End If

        Call mobjRunSettings.UpdateExecutionStatus("Downloading file...please wait.")

        With objAction.ExtProp

            'Get the connection letter...
            vstrLetter = .Value(mobjConst.GetConst(cprConnection_Letter).ToString).ToString
            ' The letter is translated before the lookup.
            vstrLetter = mobjRunSettings.Core.TranslateEntireString(vstrLetter)

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "strLetter = " & vstrLetter, , , , genmFtpDownload)
            End If

            'Get a reference to the connection object...
            vobjConnection = mobjFtpConnections.GetConnectionFromLetter(vstrLetter)

            ' Settings are read only once the connection is known to exist and be connected, so a
            ' bad letter never touches the other properties.
            If vobjConnection Is Nothing Then

                strErrMsg = "FTP Connection " & vstrLetter & " does not exist."

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FAILED to obtain a reference to the FTP Connection object.", , , , genmFtpDownload)
                End If

            ElseIf Not vobjConnection.IsConnected Then

                'The connection exists, but user-res/password must have been changed
                'for the connection to be logged off...
                strErrMsg = "Unable to download the file because the connection is closed."

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, strErrMsg, , , , genmFtpDownload)
                End If

            Else

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "SUCCESSFULLY obtained a reference to the FTP Connection object.", , , , genmFtpDownload)
                End If

                'Get all the required paras...
                vstrFileToDownload = objAction.ExtProp.Value(mobjConst.GetConst(cprFile_To_Download).ToString).ToString
                vstrFileToDownload = mobjRunSettings.Core.TranslateEntireString(vstrFileToDownload)

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "File to download='" & vstrFileToDownload & "'", , , , genmFtpDownload)
                End If

                vstrDownloadToFolder = objAction.ExtProp.Value(mobjConst.GetConst(cprDownload_To_Folder).ToString).ToString
                ' Both the remote name and the local folder are translated separately before they
                ' are combined.
                vstrDownloadToFolder = mobjRunSettings.Core.TranslateEntireString(vstrDownloadToFolder)

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Target folder='" & vstrDownloadToFolder & "'", , , , genmFtpDownload)
                End If

                ' Example: folder C:\in and file a.txt give C:\in\a.txt. The same remote name is
                ' used as the local file name, so the download keeps its name.
                vstrTargetFile = FileSystem.CombinePath(vstrDownloadToFolder, vstrFileToDownload)

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Target file='" & vstrTargetFile & "'", , , , genmFtpDownload)
                End If

                ' Read with CBool and not translated. Under On Error Resume Next a value that
                ' cannot be converted skips this line, leaving the default False.
                vblnOverwrite = CBool(objAction.ExtProp.Value(mobjConst.GetConst(cprDownload_Overwrite_File).ToString))

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Overwrite file?=" & vblnOverwrite.ToString, , , , genmFtpDownload)
                End If

                ' The connection receives the remote name, the full local path and the overwrite
                ' choice, and it reports failures through strErrMsg.
                vblnResult = vobjConnection.DownloadFile(vstrFileToDownload, vstrTargetFile, vblnOverwrite, strErrMsg, 1)

            End If

        End With

        'Error handling (in case the above didn't trap it all)...
        If Not vblnResult And strErrMsg.Trim = vbNullString Then strErrMsg = "Unable to download the file."

vExit:

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Returning " & vblnResult.ToString & ".", , , , genmFtpDownload)
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, , genmFtpDownload)
        End If

        Call mobjRunSettings.UpdateExecutionStatus("")

        'Return a result code...
        Execute_FtpDownload = vblnResult

        On Error GoTo 0

    End Function

    ''' <summary>
    ''' Works out an absolute target path by one of four navigation modes and then asks the
    ''' connection to go there. Every exit, including the two early GoTo jumps, lands on vExit
    ''' inside the With block.
    ''' </summary>
    Public Function Execute_FtpGoToFolder(ByRef objAction As CAction, ByRef strErrMsg As String) As Boolean

        'Purpose:   Changes the current working directory(folder/directory) of
        '           the current FTP session.
        'Inputs:    objAction  - A string containing the Action to perform.
        '           strErrMsg  - A string passed ByRef to contain an error
        '                        message if the action failed.
        'Outputs:   Returns TRUE if successful, FALSE otherwise.
        'Calls by:  Action

        Dim vblnResult As Boolean
        Dim vstrLetter As String
        Dim vobjConnection As ZenviZa.CFtpConnection
        Dim venmNavType As GalvoTra.genmFtpGoToFolderNavType
        Dim vstrFolder As String = String.Empty
        Dim vstrParentLevels As String
        Dim vintParentLevels As Integer
        Dim vintSlashIndex As Integer
        Dim vintLevelScan As Integer

        On Error Resume Next

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 1)
        End If

        Call mobjRunSettings.UpdateExecutionStatus("Going to FTP folder...please wait.")

        With objAction.ExtProp

            'Get the connection letter...
            vstrLetter = .Value(mobjConst.GetConst(cprConnection_Letter).ToString).ToString
            vstrLetter = mobjRunSettings.Core.TranslateEntireString(vstrLetter)

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "strLetter = " & vstrLetter, 1)
            End If

            'Get a reference to the connection object...
            vobjConnection = mobjFtpConnections.GetConnectionFromLetter(vstrLetter)

            If vobjConnection Is Nothing Then

                strErrMsg = "FTP Connection " & vstrLetter & " does not exist."

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FAILED to obtain a reference to the FTP Connection object.", 1)
                End If

            ElseIf Not vobjConnection.IsConnected Then

                'The connection exists, but user-res/password must have been changed
                'for the connection to be logged off...
                strErrMsg = "Unable to go to the folder because the connection is closed."

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, strErrMsg, 1)
                End If

            Else

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "SUCCESSFULLY obtained a reference to the FTP Connection object.", 1)
                End If

                'Get the GoTo navigation type...
                venmNavType = DirectCast(objAction.ExtProp.Value(mobjConst.GetConst(cprGoToFolderNav_Method).ToString), GalvoTra.genmFtpGoToFolderNavType)

                ' The modes are absolute, relative to the current folder, a number of levels up,
                ' and the server root. Any other value exits without calling the connection.
                Select Case venmNavType

                    Case genmFtpGoToFolderNavType.genmGoTo_Absolute

                        'Retrieve the absolute folder name...
                        vstrFolder = objAction.ExtProp.Value(mobjConst.GetConst(cprGoToFolderNav_Absolute).ToString).ToString
                        ' In absolute mode only the script value itself is translated.
                        vstrFolder = mobjRunSettings.Core.TranslateEntireString(vstrFolder)

                    Case genmFtpGoToFolderNavType.genmGoTo_Relative

                        'Get the relative folder and build the absolute path
                        vstrFolder = vobjConnection.CurrentFolder
                        ' Adds one slash between the current folder and the relative part.
                        ' Example: "/pub" and "docs" give "/pub/docs", and "/pub/" is left as it
                        ' is. The relative part is read from the same property as absolute mode.
                        If Not vstrFolder.EndsWith("/") Then vstrFolder = vstrFolder & "/"
                        vstrFolder = vstrFolder & objAction.ExtProp.Value(mobjConst.GetConst(cprGoToFolderNav_Absolute).ToString).ToString()
                        ' The translation runs over the whole combined path, including the
                        ' current-folder text, not only the relative part.
                        vstrFolder = mobjRunSettings.Core.TranslateEntireString(vstrFolder)

                    Case genmFtpGoToFolderNavType.genmGoTo_UpLevels

                        'Get the number of levels to travel backwards...
                        vstrParentLevels = "" : vintParentLevels = 0
                        vstrParentLevels = objAction.ExtProp.Value(mobjConst.GetConst(cprGoToFolderNav_UpLevels).ToString).ToString
                        ' The level count is translated before the numeric test, so a script value
                        ' can supply the number.
                        vstrParentLevels = mobjRunSettings.Core.TranslateEntireString(vstrParentLevels)
                        ' IsNumeric accepts values such as "2" or "1.6". Anything else sets a
                        ' message and jumps to vExit, where the fallback leaves that message alone
                        ' because it is no longer empty.
                        If Not IsNumeric(vstrParentLevels) Then

                            strErrMsg = "Unable to go to the specified parent folder."

                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                                               "Levels is NOT numeric! -> (strLevels='" & vstrParentLevels & "')", 1, , True, genmTraceLineColor.genmTraceLine_Warning)
                            End If

                            GoTo vExit

                        Else

                            ' CInt rounds to the nearest even number on ties: "1.6" gives 2 and
                            ' "2.5" gives 2. Zero or a negative count makes the loop below do
                            ' nothing.
                            vintParentLevels = CInt(vstrParentLevels)

                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                                               "Levels IS numeric: -> (intLevels=" & vintParentLevels.ToString & ")", 1)
                            End If

                        End If

                        'Start with the current folder...
                        vstrFolder = vobjConnection.CurrentFolder

                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                                           "Start with the CURRENT FOLDER -> (strFolder='" & vstrFolder & "')", 1)
                        End If

                        'Remove the trailing slash...
                        If vstrFolder.EndsWith("/") Then
                            ' Dropping the trailing slash makes the first LastIndexOf find the
                            ' separator before the last folder name. Example: "/pub/a/b/" becomes
                            ' "/pub/a/b", and a root of "/" becomes "".
                            vstrFolder = vstrFolder.Remove(vstrFolder.Length - 1)

                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                                               "AFTER removing trailing ""/"" char -> (strFolder='" & vstrFolder & "')", 1)
                            End If

                        End If

                        'Walk the previous folders...
                        vintSlashIndex = 0
                        ' Each pass cuts the path at its last slash. Example with "/pub/a/b":
                        ' level 1 cuts at index 6, giving "/pub/a", level 2 cuts at index 4,
                        ' giving "/pub", and level 3 cuts at index 0, giving "". With zero or
                        ' negative levels the current folder is used minus its trailing slash.
                        For vintLevelScan = 1 To vintParentLevels

                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceDivider("-", 1)
                                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                                               "Go up level: " & vintLevelScan.ToString, 1)
                            End If

                            vintSlashIndex = vstrFolder.LastIndexOf("/")
                            If Not mobjDiagnostics Is Nothing Then
                                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                                               "Slash Index -> (intSlashIndex=" & vintSlashIndex.ToString & ")", 1)
                            End If
                            ' An index of 0 removes the leading slash too, so climbing past the
                            ' top folder gives an empty string rather than "/". A path with no
                            ' slash left gives -1 and goes to the root-less branch.
                            If vintSlashIndex >= 0 Then
                                vstrFolder = vstrFolder.Remove(vintSlashIndex)
                                If Not mobjDiagnostics Is Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                                                   "After removing the folder -> (strFolder='" & vstrFolder & "')", 1)
                                End If
                            Else

                                'Determine if a root-less path is OK...
                                If CBool(.Value(mobjConst.GetConst(cprGoToFolderNav_UpLevels_IncludeRoot).ToString)) = False Then

                                    'No root and not acceptable...
                                    strErrMsg = "Unable to go up to the specified parent folder."

                                    If Not mobjDiagnostics Is Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                                                       "Unable to go up to the parent folder." & vbNewLine & _
                                                                                                       "There are no more parent folders.", 1)
                                    End If

                                    ' When the include-root setting is False, running out of
                                    ' slashes ends the method with its own message. When it is
                                    ' True, the loop stops with the path it has reached, which may
                                    ' be empty, and navigation goes on with that.
                                    GoTo vExit

                                Else

                                    'No root, but acceptable - so use the last folder as the root...
                                    Exit For

                                End If

                            End If

                        Next vintLevelScan

                    ' Root mode ignores the current folder and all level settings.
                    Case genmFtpGoToFolderNavType.genmGoTo_AbsoluteRoot

                        'Set the absolute root directory...
                        vstrFolder = "/"

                    ' No message is set here, so the fallback at vExit reports the failure with
                    ' vstrFolder still empty, shown as a pair of quotes.
                    Case Else

                        If Not mobjDiagnostics Is Nothing Then
                            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, _
                                                                                           "No navigation type specified! -> (venmNavType=" & _
                                                                                           "GalvoTra.genmFtpGoToFolderNavType.Unknown)", 1, , True, genmTraceLineColor.genmTraceLine_Warning)
                        End If

                        GoTo vExit

                End Select

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Target folder='" & vstrFolder & "'", 1)
                End If

                ' Only this call can make the method return True, and the connection may fill
                ' strErrMsg when it returns False.
                vblnResult = vobjConnection.GoToFolder(vstrFolder, strErrMsg)

            End If

' Both early jumps and the normal flow land here. The fallback compares strErrMsg without Trim,
' unlike the other Ftp methods, so a message of only spaces is kept. The message quotes the target
' path as built so far.
vExit:

            'Error handling (in case the above didn't trap it all)...
            If Not vblnResult And strErrMsg = vbNullString Then strErrMsg = "Unable to go to the specified folder:" & vbNewLine & """" & vstrFolder & """"

        End With

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Returning " & vblnResult.ToString & ".", 1)
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 1)
        End If

        ' The status is cleared after tracing on every exit.
        Call mobjRunSettings.UpdateExecutionStatus("")

        'Return a result code...
        Execute_FtpGoToFolder = vblnResult

        On Error GoTo 0

    End Function

    ''' <summary>
    ''' Logs the connection off without first checking whether it is connected, and it sets no
    ''' status message.
    ''' </summary>
    Public Function Execute_FtpLogOff(ByRef objAction As CAction, ByRef strErrMsg As String) As Boolean

        'Purpose:   Logs a connection off from it's associated FTP host...
        'Inputs:    objAction  - A string containing the Action to perform.
        '           strErrMsg  - A string passed ByRef to contain an error
        '                        message if the action failed.
        'Outputs:   Returns TRUE if successful, FALSE otherwise.
        'Calls by:  Action

        Dim vblnResult As Boolean
        Dim vstrLetter As String
        Dim vobjConnection As ZenviZa.CFtpConnection

        On Error Resume Next

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
        End If

        With objAction.ExtProp

            'Get the connection letter...
            vstrLetter = .Value(mobjConst.GetConst(cprConnection_Letter).ToString).ToString
            ' The letter is translated before the lookup.
            vstrLetter = mobjRunSettings.Core.TranslateEntireString(vstrLetter)

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "strLetter = " & vstrLetter)
            End If

            'Get a reference to the connection object...
            vobjConnection = mobjFtpConnections.GetConnectionFromLetter(vstrLetter)

            ' A missing connection is the only failure that sets a message. There is no generic
            ' fallback in this method.
            If vobjConnection Is Nothing Then

                strErrMsg = "FTP Connection " & vstrLetter & " does not exist."

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FAILED to obtain a reference to the FTP Connection object.")
                End If

            Else

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "SUCCESSFULLY obtained a reference to the FTP Connection object.")
                End If

                'Log the Connection off...
                vobjConnection.LogOff()
                ' Under On Error Resume Next an error raised inside LogOff is skipped and this
                ' line still runs, so any connection that was found yields True.
                vblnResult = True

            End If

        End With

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Returning " & vblnResult.ToString & ".")
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
        End If

        'Return a result code...
        Execute_FtpLogOff = vblnResult

        On Error GoTo 0

    End Function

    ''' <summary>
    ''' Always logs the connection off before logging it on, so it starts from a known state
    ''' whatever was done earlier.
    ''' </summary>
    Public Function Execute_FtpLogOn(ByRef objAction As CAction, ByRef strErrMsg As String) As Boolean

        'Purpose:   Logs a connection on to it's associated FTP host...
        'Inputs:    objAction  - A string containing the Action to perform.
        '           strErrMsg  - A string passed ByRef to contain an error
        '                        message if the action failed.
        'Outputs:   Returns TRUE if successful, FALSE otherwise.
        'Calls by:  Action

        Dim vblnResult As Boolean
        Dim vstrLetter As String
        Dim vobjConnection As ZenviZa.CFtpConnection

        On Error Resume Next

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod)
        End If

        Call mobjRunSettings.UpdateExecutionStatus("Connecting to FTP host...please wait.")

        With objAction.ExtProp

            'Get the connection letter...
            vstrLetter = .Value(mobjConst.GetConst(cprConnection_Letter).ToString).ToString
            ' The letter is translated before the lookup.
            vstrLetter = mobjRunSettings.Core.TranslateEntireString(vstrLetter)

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "strLetter = " & vstrLetter)
            End If

            'Get a reference to the connection object...
            vobjConnection = mobjFtpConnections.GetConnectionFromLetter(vstrLetter)

            ' Unlike the other Ftp methods there is no closed-connection check, because opening
            ' the connection is the purpose here.
            If vobjConnection Is Nothing Then

                strErrMsg = "FTP Connection " & vstrLetter & " does not exist."

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FAILED to obtain a reference to the FTP Connection object.")
                End If

            Else

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "SUCCESSFULLY obtained a reference to the FTP Connection object.")
                End If

                'Ensure that we are not already logged on...some of the old...
                'Unscripted FT Autorun projects may not have specified a logon
                'connection status.  As strange as it sounds, a connection
                'could already be logged on and opened...The results mode be
                'unpredictable, so we are going to ensure a proper logoff 1st...
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE calling objFtpConnection.LogOff().")
                    End If
                End If
                ' Called even when the connection is already closed. Any error from it is skipped
                ' under On Error Resume Next, so LogOn below still runs.
                vobjConnection.LogOff()
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER calling objFtpConnection.LogOff().")
                    End If
                End If

                'Now open the connection...
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "BEFORE calling objFtpConnection.LogOn().")
                    End If
                End If
                ' The result of LogOn is the method's result. strErrMsg is not passed in, so a
                ' failed logon gets its message only from the fallback below.
                vblnResult = vobjConnection.LogOn(1)
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "AFTER calling objFtpConnection.LogOn() -> (blnResult=" & _
                                                     vblnResult.ToString & ")")
                    End If
                End If

            End If

        End With

        'Error handling (in case the above didn't trap it all)...
        If Not vblnResult Then
            ' strErrMsg is already set when the letter was not found, so Host is read only in the
            ' cases where the message is still empty. The compare has no Trim, so a message of
            ' only spaces counts as set.
            If strErrMsg = vbNullString Then
                Dim vstrHost As String = String.Empty
                ' The host value is translated before it is shown, and it appears on its own line
                ' after the fixed text.
                vstrHost = mobjRunSettings.Core.TranslateEntireString(vobjConnection.Host)
                strErrMsg = "Unable to log on to the FTP server:" & vbNewLine & vstrHost
            End If
        End If

        ' The status is cleared before the result is returned and traced.
        Call mobjRunSettings.UpdateExecutionStatus("")

        'Return a result code...
        Execute_FtpLogOn = vblnResult

        If Not mobjDiagnostics Is Nothing Then
            ' This trace line includes the final message, so a failed logon can be matched with
            ' the text the caller receives.
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Returning " & vblnResult.ToString & " -> (strErrMsg='" & strErrMsg & "')")
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod)
        End If

        On Error GoTo 0

    End Function

    ''' <summary>
    ''' Same lookup and closed-connection checks as the other Ftp methods, then both names are
    ''' translated and passed to the connection's RenameFile.
    ''' </summary>
    Public Function Execute_FtpRename(ByRef objAction As CAction, ByRef strErrMsg As String) As Boolean

        'Purpose:   Renames a file in the current folder of the current
        '           FTP session/connection.
        'Inputs:    objAction  - A string containing the Action to perform.
        '           strErrMsg  - A string passed ByRef to contain an error
        '                        message if the action failed.
        'Outputs:   Returns TRUE if successful, FALSE otherwise.
        'Calls by:  Action

        Dim vblnResult As Boolean
        Dim vstrLetter As String
        Dim vobjConnection As ZenviZa.CFtpConnection
        Dim vstrFileToRename As String = String.Empty
        Dim vstrRenameTo As String = String.Empty

        On Error Resume Next

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, , genmFtpRename)
        End If

        Call mobjRunSettings.UpdateExecutionStatus("Renaming file...please wait.")

        With objAction.ExtProp

            'Get the connection letter...
            vstrLetter = .Value(mobjConst.GetConst(cprConnection_Letter).ToString).ToString
            ' The letter is translated before the lookup.
            vstrLetter = mobjRunSettings.Core.TranslateEntireString(vstrLetter)

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "strLetter = " & vstrLetter, , , , genmFtpRename)
            End If

            'Get a reference to the connection object...
            vobjConnection = mobjFtpConnections.GetConnectionFromLetter(vstrLetter)

            If vobjConnection Is Nothing Then

                strErrMsg = "FTP Connection " & vstrLetter & " does not exist."

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FAILED to obtain a reference to the FTP Connection object.", , , , genmFtpRename)
                End If

            ElseIf Not vobjConnection.IsConnected Then

                'The connection exists, but user-res/password must have been changed
                'for the connection to be logged off...
                strErrMsg = "Unable to rename the file because the connection is closed."

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, strErrMsg, , , , genmFtpRename)
                End If

            Else

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "SUCCESSFULLY obtained a reference to the FTP Connection object.", , , , genmFtpRename)
                End If

                'Get all the required paras...
                vstrFileToRename = objAction.ExtProp.Value(mobjConst.GetConst(cprFile_To_Rename).ToString).ToString
                ' The current name and the new name are translated separately, each from its own
                ' property.
                vstrFileToRename = mobjRunSettings.Core.TranslateEntireString(vstrFileToRename)

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "File to rename='" & vstrFileToRename & "'", , , , genmFtpRename)
                End If

                vstrRenameTo = objAction.ExtProp.Value(mobjConst.GetConst(cprFile_Rename_To).ToString).ToString
                ' The new name is passed as given; any validation of it is left to the connection.
                vstrRenameTo = mobjRunSettings.Core.TranslateEntireString(vstrRenameTo)

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "New file name='" & vstrRenameTo & "'", , , , genmFtpRename)
                End If

                ' The result and any message come from RenameFile, and the generic fallback below
                ' covers a False result with a blank message.
                vblnResult = vobjConnection.RenameFile(vstrFileToRename, vstrRenameTo, strErrMsg, 1)

            End If

        End With

        'Error handling (in case the above didn't trap it all)...
        If Not vblnResult And strErrMsg.Trim = vbNullString Then strErrMsg = "Unable to rename the file."

vExit:

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Returning " & vblnResult.ToString & ".", , , , genmFtpRename)
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, , genmFtpRename)
        End If

        ' The status is cleared on every path before the result is returned.
        Call mobjRunSettings.UpdateExecutionStatus("")

        'Return a result code...
        Execute_FtpRename = vblnResult

        On Error GoTo 0

    End Function

    ''' <summary>
    ''' Uploads a local file through an open connection, sending it under its own file name without
    ''' any remote folder part.
    ''' </summary>
    Public Function Execute_FtpUpload(ByRef objAction As CAction, ByRef strErrMsg As String) As Boolean

        'Purpose:   Uploads a file to the current folder of the current
        '           FTP session/connection.
        'Inputs:    objAction  - A string containing the Action to perform.
        '           strErrMsg  - A string passed ByRef to contain an error
        '                        message if the action failed.
        'Outputs:   Returns TRUE if successful, FALSE otherwise.
        'Calls by:  Action

        Dim vblnResult As Boolean
        Dim vstrLetter As String
        Dim vobjConnection As ZenviZa.CFtpConnection
        Dim vstrFileToUpload As String = String.Empty
        Dim vstrTargetFile As String = String.Empty
        Dim vblnOverwrite As Boolean = False

        On Error Resume Next

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, , genmFtpUpload)
        End If

        Call mobjRunSettings.UpdateExecutionStatus("Uploading file...please wait.")

        With objAction.ExtProp

            'Get the connection letter...
            vstrLetter = .Value(mobjConst.GetConst(cprConnection_Letter).ToString).ToString
            ' The letter is translated before the lookup.
            vstrLetter = mobjRunSettings.Core.TranslateEntireString(vstrLetter)

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "strLetter = " & vstrLetter, , , , genmFtpUpload)
            End If

            'Get a reference to the connection object...
            vobjConnection = mobjFtpConnections.GetConnectionFromLetter(vstrLetter)

            If vobjConnection Is Nothing Then

                strErrMsg = "FTP Connection " & vstrLetter & " does not exist."

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "FAILED to obtain a reference to the FTP Connection object.", , , , genmFtpUpload)
                End If

            ElseIf Not vobjConnection.IsConnected Then

                'The connection exists, but user-res/password must have been changed
                'for the connection to be logged off...
                strErrMsg = "Unable to upload the file because the connection is closed."

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, strErrMsg, , , , genmFtpUpload)
                End If

            Else

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "SUCCESSFULLY obtained a reference to the FTP Connection object.", , , , genmFtpUpload)
                End If

                'Get the file to upload (source file)...
                vstrFileToUpload = objAction.ExtProp.Value(mobjConst.GetConst(cprFile_To_Upload).ToString).ToString
                ' Only the source path is taken from the script; the target name comes from this
                ' path next.
                vstrFileToUpload = mobjRunSettings.Core.TranslateEntireString(vstrFileToUpload)

                If Not mobjDiagnostics Is Nothing Then
                    If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "File to upload='" & vstrFileToUpload & "'", , , , genmFtpUpload)
                End If

                'Get the file name from the path and use that as the file name...
                'at the destination...
                vstrTargetFile = FileSystem.GetFileInfo(vstrFileToUpload).Name

                ' vstrTargetFile, set just above, holds only the name part of the local path.
                ' Example: C:\data\report.csv gives report.csv. The overwrite flag is read with
                ' CBool and not translated, so a value that cannot be converted is skipped and
                ' stays False.
                vblnOverwrite = CBool(objAction.ExtProp.Value(mobjConst.GetConst(cprUpload_Overwrite_File).ToString))

                ' The connection receives the local path, the bare target name and the overwrite
                ' choice, and it reports failures through strErrMsg.
                vblnResult = vobjConnection.UploadFile(vstrFileToUpload, vstrTargetFile, vblnOverwrite, strErrMsg, 1)

            End If

        End With

        'Error handling (in case the above didn't trap it all)...
        If Not vblnResult And strErrMsg.Trim = vbNullString Then strErrMsg = "Unable to upload the file."

vExit:

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Returning " & vblnResult.ToString & ".", , , , genmFtpUpload)
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, , genmFtpUpload)
        End If

        ' The status set at the start is cleared here before the result is returned.
        Call mobjRunSettings.UpdateExecutionStatus("")

        'Return a result code...
        Execute_FtpUpload = vblnResult

        On Error GoTo 0

    End Function

#End Region

End Class
