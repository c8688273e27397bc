' Wraps System.Net.FtpWebRequest to log on, change folder, probe file existence and size, create
' folders, and upload, download, rename and delete files on one FTP server. Each public operation
' first turns a name into a server path using the stored current directory and prefixes the
' translated host. It then gets a request from GetRequest, which attaches credentials from
' GetCredentials, sets the FTP method, and reads the reply through GetStringResponse or the
' response stream. RunSettings must be assigned before any operation, because the Host, Username
' and Password getters translate their stored values through it. Failures come back as False.
Option Strict On
Option Explicit On

Imports JalriRel
Imports GalvoTra
Imports EvlaRo

Imports System.IO
Imports System.Net


''' <summary>
''' COM-visible class that holds one server's connection settings and a current directory. Each
''' operation builds a fresh request from that state, so a change to Host, credentials or
''' CurrentDirectory takes effect on the next call and never on one already running. The
''' parameterless constructor is the form COM clients can create; they then set the properties one
''' by one.
''' </summary>
<ComClass()> Public Class CFtpEngine

#Region "Constructors"

    ' ###################################################################################################################
    Public Sub New()

        ' ###################################################################################################################

    End Sub

    ' ###################################################################################################################
    Public Sub New(ByVal strHost As String)

        ' ###################################################################################################################
        Try
            Me.mstrHost = strHost

        Catch objException As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Stores host and credentials untranslated. An empty username turns into anonymous only when
    ''' the Username getter runs, and RunSettings must still be assigned before any of the three can
    ''' be read back.
    ''' </summary>
    Public Sub New(ByVal strHost As String,
                   ByVal strUsername As String,
                   ByVal strPassword As String)

        ' ###################################################################################################################
        Try
            Me.mstrHost = strHost
            Me.mstrUsername = strUsername
            Me.mstrPassword = strPassword

        Catch objException As Exception

        End Try

    End Sub

#End Region

#Region "Properties"

    ' ###################################################################################################################
    Public Property CurrentDirectory() As String

        ' ###################################################################################################################
        Get

            ' The returned path always ends with a slash so callers can append a bare file name
            ' directly. A stored "/pub/files" comes back as "/pub/files/", while the default "/"
            ' is returned unchanged. GetFullPath, GetFileSize, FtpDownload and FtpUploadFile all
            ' concatenate this value with a file name and rely on the trailing slash.
            Dim strResult As String = ""

            On Error Resume Next
            strResult = Me.mstrCurrentDirectory
            ' Only a missing final slash is added; interior doubled slashes are kept as stored.
            If Not strResult.EndsWith("/") Then
                strResult = strResult & "/"
            End If

ProcExit:
            On Error Resume Next
            CurrentDirectory = strResult
            Exit Property

            Dim lngErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            strResult = ""
            GoTo ProcExit

        End Get
        Set(ByVal Value As String)

            ' ###################################################################################################################
            ' 	Purpose:    Take user-inbound CurrentDirectory and set
            '			    the internal member variable (same)
            ' 	Inputs:     strValue (path to file we are going to transfer) - property value, nothing fancy
            ' 	Outputs:    Nada
            '   Rets:       Nada
            '	Calls:      nada
            ' 	Date:       02/27/2006
            '
            ' ###################################################################################################################
            On Error Resume Next
            Dim strResult As String = ""

            ' Forces a leading slash so the value can sit right after the host in a URI:
            ' "pub/files" is stored as "/pub/files". No trailing slash is added here, because the
            ' getter supplies it on every read.
            If Not Value.StartsWith("/") Then
                strResult = "/"
            End If
            strResult = strResult & Value

ProcExit:
            On Error Resume Next
            ' The stored value therefore always starts with a slash once the setter has run, which
            ' GetDirectory and the path-building code depend on.
            Me.mstrCurrentDirectory = strResult
            Exit Property

            Dim lngErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            strResult = ""
            GoTo ProcExit

        End Set

    End Property

    ' ###################################################################################################################
    Public Property Diagnostics() As CDiag

        ' ###################################################################################################################
        Get

            ' Tracing is optional: the methods check this reference and its IsTraceOn flag before
            ' writing trace lines, and the FTP work runs the same whether or not it is set.
            Return mobjDiagnostics

        End Get
        Set(ByVal Value As CDiag)

            ' ###################################################################################################################
            ' 	Purpose:    Take user-inbound CDiagnostics object and set
            '			    the internal member variable (same)
            ' 	Inputs:     objValue (CDiagnostics object) - property value, nothing fancy
            ' 	Outputs:    Nada
            '   Rets:       Nada
            '	Calls:      nada
            ' 	Date:       02/27/2006
            '
            ' ###################################################################################################################

            Me.mobjDiagnostics = Value

        End Set

    End Property

    ' ###################################################################################################################
    Public Property Host() As String

        ' ###################################################################################################################
        Get

            Dim strReturnValue As String = String.Empty

            ' The stored host goes through TranslateEntireString on every read, so mobjRunSettings
            ' must already be set or the read fails.
            strReturnValue = mobjRunSettings.Core.TranslateEntireString(mstrHost)

            If Not strReturnValue.ToLower.StartsWith("ftp://") Then
                strReturnValue = "ftp://" & strReturnValue
            End If

            Return strReturnValue

        End Get
        Set(ByVal Value As String)


            ' ###################################################################################################################
            ' 	Purpose:    Take user-inbound strHost and set
            '			    the internal member variable
            ' 	Inputs:     strValue (URI to FTP server) - property value, nothing fancy
            ' 	Outputs:    Nada
            '   Rets:       Nada
            '	Calls:      nada
            ' 	Date:       02/27/2006
            '
            ' ###################################################################################################################

            Me.mstrHost = Value

        End Set

    End Property

    ' ###################################################################################################################
    Public Property Password() As String

        ' ###################################################################################################################
        Get

            Dim strReturnValue As String = String.Empty

            ' Translated on each read like Host, so the password handed to NetworkCredential in
            ' GetCredentials is the translated form, not the text the setter stored.
            strReturnValue = mobjRunSettings.Core.TranslateEntireString(mstrPassword)

            Return strReturnValue

        End Get
        Set(ByVal Value As String)


            ' ###################################################################################################################
            ' 	Purpose:    Take user-inbound strPassword and set
            '			    the internal member variable
            ' 	Inputs:     strValue (password to FTP server) - property value, nothing fancy
            ' 	Outputs:    Nada
            '   Rets:       Nada
            '	Calls:      nada
            ' 	Date:       02/27/2006
            '
            ' ###################################################################################################################

            Me.mstrPassword = Value

        End Set

    End Property

    ' ###################################################################################################################
    Public Property RunSettings() As CRunSettings

        ' ###################################################################################################################
        Get

            ' ###################################################################################################################
            ' 	Purpose:    Return the internal mobjRunSettings variable so that everyone who uses it
            '			    has the proper reference, including the Variable Array which may have items already
            '               in it.
            ' 	Inputs:     None
            ' 	Outputs:    None
            '   Rets:       CRunSettings object (Value)
            '	Calls:      None
            ' 	Date:       02/27/2006
            '
            ' ###################################################################################################################

            Return mobjRunSettings

        End Get
        Set(ByVal Value As CRunSettings)
            ' Must be assigned before Host, Username, Password or any FTP operation is used, since
            ' those getters dereference this object on every read.
            mobjRunSettings = Value
        End Set

    End Property

    ' ###################################################################################################################
    Public Property Username() As String

        ' ###################################################################################################################
        Get

            ' ###################################################################################################################
            ' 	Purpose:    Return the value of strUsername or the "anonymous" login name
            '			    if strUsername equals "".
            ' 	Inputs:     None
            ' 	Outputs:    None
            '   Rets:       String - (Value)
            '	Calls:      None
            ' 	Date:       02/27/2006
            '
            ' ###################################################################################################################

            Dim strReturnValue As String = String.Empty

            ' Translation runs first and regardless of the stored value; IIf on the next line
            ' evaluates both of its branches anyway.
            strReturnValue = mobjRunSettings.Core.TranslateEntireString(mstrUsername)

            ' The anonymous fallback tests the raw stored name, not the translated result. An
            ' empty stored name, or Nothing, which VB compares equal to "", yields "anonymous"
            ' even if translation would have produced text.
            Return IIf (Me.mstrUsername = "", "anonymous", strReturnValue).ToString

        End Get
        Set(ByVal Value As String)

            ' ###################################################################################################################
            ' 	Purpose:    Take user-inbound strUsername and set
            '			    the internal member variable
            ' 	Inputs:     strValue (username valid when logging into FTP server) - property value, nothing fancy
            ' 	Outputs:    Nada
            '   Rets:       Nada
            '	Calls:      nada
            ' 	Date:       02/27/2006
            '
            ' ###################################################################################################################

            Me.mstrUsername = Value

        End Set

    End Property

#End Region

#Region "Sub Routines and Functions"

    ' ###################################################################################################################
    Public Function GetFileSize(ByVal strFileName As String,
                                ByRef lngFileSize As Long,
                                Optional ByVal intTRACE_INDENT As Integer = 0) As Boolean

        ' ###################################################################################################################
        ' 	Purpose:    Try to get the file size of a file on an FTP server.
        ' 	Inputs:     strFileName (name of file to get size from).
        '               intTRACE_INDENT (# of spaces to indent tracing)
        ' 	Outputs:    lngFileSize (size of the file)
        '   Rets:       Boolean - True if the method succeeded in returning a file size, False if it failed.
        '	Calls:      CFtpEngine.GetRequest ()
        '               CFtpEngine.GetRequestSize ()
        ' 	Date:       02/27/2006
        '               03/02/2006, Added in 7-line defensive code.
        '
        ' ###################################################################################################################

        On Error Resume Next
        ' All working values start empty or False. Under On Error Resume Next a statement that
        ' throws is simply skipped, so any failure falls through with blnSucceeded still False.
        Dim genmTraceLineColor As genmTraceLineColor = Nothing
        Dim strPath As String = String.Empty
        Dim strURI As String = String.Empty
        Dim objFtpWebRequest As FtpWebRequest = Nothing
        Dim strResponse As String = String.Empty
        Dim blnSucceeded As Boolean = False

        ' Trace output is written only when a diagnostics object is set and its IsTraceOn flag is
        ' on; otherwise these blocks do nothing.
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceEnter (System.Reflection.MethodBase.GetCurrentMethod, intTRACE_INDENT, genmTraceLineColor)
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Inbound param -> strFileName='" & strFileName & "'", intTRACE_INDENT, 0, False, genmTraceLineColor, True, False)
            End If
        End If

        ' A name containing any slash is taken as a server-root path and only gets a leading slash
        ' from AdjustDir; a bare name is placed in the current directory. With CurrentDirectory
        ' "/pub/", "a.txt" becomes "/pub/a.txt", while "docs/a.txt" becomes "/docs/a.txt", not
        ' "/pub/docs/a.txt".
        If strFileName.Contains ("/") Then
            strPath = Me.AdjustDir (strFileName)
        Else
            strPath = Me.CurrentDirectory & strFileName
        End If

        strURI = Me.Host & strPath

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "URI -> strURI='" & strURI & "'", intTRACE_INDENT, 0, False, genmTraceLineColor, True, False)
            End If
        End If

        ' Nested calls receive intTRACE_INDENT + 1 so their trace lines appear indented under this
        ' method's lines.
        objFtpWebRequest = Me.GetRequest (strURI, intTRACE_INDENT + 1)
        ' SIZE asks the server for the file's size. When the request cannot produce a response,
        ' GetStringResponse returns False and lngFileSize keeps whatever value the caller passed
        ' in.
        objFtpWebRequest.Method = "SIZE"
        If Not Me.GetStringResponse (objFtpWebRequest, strResponse, intTRACE_INDENT + 1) Then
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "FAILED to obtain a Response.", intTRACE_INDENT, 0, False, genmTraceLineColor, True, False)
            End If
        Else
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Response -> strResponse='" & strResponse & "'", intTRACE_INDENT, 0, False, genmTraceLineColor, True, False)
            End If
            ' The size is taken in a second step: GetRequestSize asks the same request for its
            ' response again and returns that response's ContentLength. This line runs only after
            ' GetStringResponse succeeded. blnSucceeded is set True afterwards even if
            ' GetRequestSize hits an error, in which case it returns 0.
            lngFileSize = Me.GetRequestSize (objFtpWebRequest, intTRACE_INDENT + 1)
            blnSucceeded = True
        End If

        On Error Resume Next
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Returning " & blnSucceeded.ToString & " -> (lngFileSize=" & lngFileSize.ToString & ")", intTRACE_INDENT, 0, False, genmTraceLineColor, True, False)
                Me.mobjDiagnostics.AddTraceExit (System.Reflection.MethodBase.GetCurrentMethod, intTRACE_INDENT, genmTraceLineColor)
            End If
        End If
        ' The ByRef lngFileSize is written only on the success branch, so callers should test the
        ' Boolean before using it.
        GetFileSize = blnSucceeded
        Exit Function

        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Error " & lngErrNumber & ": '" & strErrDescription, 0, 0, False, Nothing, True, False)
            End If
        End If
        Resume Next

    End Function

    ' ###################################################################################################################
    Public Function FtpCreateFolder(ByVal strFolderPath As String,
                                    ByRef strErrMsg As String,
                                    Optional ByVal intTRACE_INDENT As Integer = 2) As Boolean

        ' ###################################################################################################################
        ' 	Purpose:    Create a new directory on an FTP server
        ' 	Inputs:     strFolderPath (the FTP server-relative path of folder to create)
        '               intTRACE_INDENT (# of spaces to indent tracing)
        ' 	Outputs:    None
        '   Rets:       Boolean (True if we could create the directory, False if we could not)
        '	Calls:      CFtpEngine.GetRequest ()
        '               CFtpEngine.GetStringResponse ()
        ' 	Date:       02/27/2006
        '               03/02/2006, Added in 7-line defensive code.
        '
        ' ###################################################################################################################

        On Error Resume Next
        ' Locals start empty or False so any skipped failure under Resume Next returns False.
        Dim strDirectory As String = String.Empty
        Dim objFtpWebRequest As FtpWebRequest = Nothing
        Dim strResponse As String = String.Empty
        Dim blnResult As Boolean = False

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceEnter (System.Reflection.MethodBase.GetCurrentMethod, intTRACE_INDENT, Nothing)
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Inbound params -> (strFolderPath='" & strFolderPath & "')", intTRACE_INDENT, 0, False, Nothing, True, False)
            End If
        End If

        ' Names with Windows-reserved characters are rejected before any network call. This is the
        ' only branch in the method that writes strErrMsg; every other failure leaves the caller's
        ' message as it was and reports only through the return value.
        If strFolderPath.Contains ("\") OrElse strFolderPath.Contains (":") OrElse strFolderPath.Contains ("*") OrElse strFolderPath.Contains ("?") OrElse strFolderPath.Contains ("""") OrElse strFolderPath.Contains ("<") OrElse strFolderPath.Contains (">") OrElse strFolderPath.Contains ("|") Then
            strErrMsg = "Unable to create the folder because the name contains an invalid character:  \ : * ? "" < > |"
        Else

            strDirectory = Me.Host()
            If Not strDirectory.EndsWith ("/") And Not strFolderPath.StartsWith ("/") Then
                strDirectory = strDirectory & "/"
            End If
            strDirectory = strDirectory & strFolderPath

            objFtpWebRequest = Me.GetRequest (strDirectory, intTRACE_INDENT + 1)
            ' GetRequest returns Nothing when FtpWebRequest.Create throws, for instance on a
            ' malformed URI, because its error is skipped. The method then returns False without
            ' sending anything.
            If objFtpWebRequest Is Nothing Then
                If Me.mobjDiagnostics IsNot Nothing Then
                    If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "objFtpWebRequest is Nothing!", intTRACE_INDENT, 0, True, genmTraceLineColor.DARK_RED, True, False)
                End If
            Else
                objFtpWebRequest.Method = "MKD"
                ' MKD is sent through GetStringResponse; any reply that yields a readable response
                ' stream counts as success, and the reply text is only traced.
                If Not Me.GetStringResponse (objFtpWebRequest, strResponse, intTRACE_INDENT + 1) Then
                    If Me.mobjDiagnostics IsNot Nothing Then
                        If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "FAILED to obtain a Response.", intTRACE_INDENT, 0, False, Nothing, True, False)
                    End If
                Else
                    If Me.mobjDiagnostics IsNot Nothing Then
                        If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Response -> strResponse='" & strResponse & "'", intTRACE_INDENT, 0, False, Nothing, True, False)
                    End If
                    blnResult = True
                End If
            End If
        End If
        On Error Resume Next
        objFtpWebRequest = Nothing

        FtpCreateFolder = blnResult
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Returning " & blnResult.ToString & " -> (blnResult=" & blnResult.ToString & ")", intTRACE_INDENT, 0, False, Nothing, True, False)
                Me.mobjDiagnostics.AddTraceExit (System.Reflection.MethodBase.GetCurrentMethod, intTRACE_INDENT, Nothing)
            End If
        End If
        Exit Function

        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Error " & lngErrNumber & ": '" & strErrDescription, 0, 0, False, Nothing, True, False)
            End If
        End If
        Resume Next

    End Function

    ' ###################################################################################################################
    Public Function FtpDeleteFile(ByVal strFileToDelete As String,
                                  ByRef strErrMsg As String,
                                  Optional ByVal intTRACE_INDENT As Integer = 2) As Boolean

        ' ###################################################################################################################
        ' 	Purpose:    Delete a file from an FTP server
        ' 	Inputs:     strFileToDelete (Name of the file to be deleted from the FTP server)
        '               intTRACE_INDENT (# of spaces to indent tracing)
        ' 	Outputs:    None
        '   Rets:       Boolean (True if we deleted the file, False if we did not)
        '	Calls:      CFtpEngine.GetRequest ()
        '               CFtpEngine.GetStringResponse ()
        ' 	Date:       02/27/2006
        '               03/02/2006, Added in 7-line defensive code.
        '
        ' ###################################################################################################################
        On Error Resume Next
        ' Locals start False or empty; a skipped failure therefore returns False.
        Dim blnResult As Boolean = False
        Dim strURI As String = String.Empty
        Dim objFtpWebRequest As FtpWebRequest = Nothing
        Dim strResponse As String = String.Empty

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceEnter (System.Reflection.MethodBase.GetCurrentMethod, intTRACE_INDENT, genmTraceLineColor.BLUE_VIOLET)
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Inbound param -> (strFileToDelete='" & strFileToDelete & "')", intTRACE_INDENT, 0, False, genmTraceLineColor.BLUE_VIOLET, True, False)
            End If
        End If

        ' GetFullPath applies the same slash rule as GetFileSize: a bare name lands in
        ' CurrentDirectory, and a name with a slash is taken from the server root.
        strURI = Me.Host() & Me.GetFullPath (strFileToDelete)
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "URI -> (strURI='" & strURI & "')", intTRACE_INDENT, 0, False, genmTraceLineColor.BLUE_VIOLET, True, False)
        End If
        objFtpWebRequest = Me.GetRequest (strURI, intTRACE_INDENT + 1)
        ' There is no Nothing test on the request here. If GetRequest returned Nothing, setting
        ' Method throws, the error is skipped, and GetStringResponse then fails on the same
        ' object, so the method still returns False.
        objFtpWebRequest.Method = "DELE"
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "BEFORE GetStringResponse().", intTRACE_INDENT, 0, False, genmTraceLineColor.BLUE_VIOLET, True, False)
        End If
        ' strErrMsg is never written by this method, so callers only get the Boolean; True means
        ' the DELE reply produced a readable response.
        If Not Me.GetStringResponse (objFtpWebRequest, strResponse, intTRACE_INDENT + 1) Then
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "FAILED to obtain a Response.", intTRACE_INDENT, 0, False, genmTraceLineColor.BLUE_VIOLET, True, False)
            End If
        Else
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Response -> strResponse='" & strResponse & "'", intTRACE_INDENT, 0, False, genmTraceLineColor.BLUE_VIOLET, True, False)
            End If
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "AFTER GetStringResponse() -> (strResponse='" & strResponse & "')", intTRACE_INDENT, 0, False, genmTraceLineColor.BLUE_VIOLET, True, False)
            End If
            blnResult = True
        End If

        On Error Resume Next
        objFtpWebRequest = Nothing

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Returning " & blnResult.ToString & " -> (blnResult=" & blnResult.ToString & ")", intTRACE_INDENT, 0, False, genmTraceLineColor.BLUE_VIOLET, True, False)
                Me.mobjDiagnostics.AddTraceExit (System.Reflection.MethodBase.GetCurrentMethod, intTRACE_INDENT, genmTraceLineColor.BLUE_VIOLET)
            End If
        End If
        FtpDeleteFile = blnResult
        Exit Function

        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Error " & lngErrNumber & ": '" & strErrDescription, 0, 0, False, Nothing, True, False)
            End If
        End If
        Resume Next

    End Function

    ' ###################################################################################################################
    Public Function FtpDownload(ByVal strFileToDownload As String,
                                ByVal strTargetFile As String,
                                ByVal blnOverwrite As Boolean,
                                ByRef strErrMsg As String,
                                Optional ByVal intTRACE_INDENT As Integer = 2) As Boolean

        ' ###################################################################################################################
        ' 	Purpose:    Download a file from an FTP server
        ' 	Inputs:     strFileToDownload (Name of the file to be downloaded from the FTP server)
        '               strTargetFile (Name of the target file to save the downloaded file to)
        '               blnOverwrite (Indicator to overwrite the target file if it already exists)
        '               intTRACE_INDENT (# of spaces to indent tracing)
        ' 	Outputs:    strErrMsg (Error message)
        '   Rets:       Boolean (True if we downloaded the file, False if we did not)
        '	Calls:      CFtpEngine.GetRequest ()
        ' 	Date:       02/27/2006
        '               03/02/2006, Added in 7-line defensive code.
        ' ###################################################################################################################

        On Error Resume Next
        Dim strFile As String = String.Empty
        Dim strURI As String = String.Empty
        Dim objFtpWebRequest As FtpWebRequest = Nothing
        Dim blnResult As Boolean = False

        ' 2048-byte buffer (indices 0 to 2047) used as the chunk size when copying the remote
        ' stream to disk.
        Dim byteBuffer() As Byte = New Byte (2047) {}
        Dim intReadCount As Integer = 0
        Dim objFtpWebResponse As FtpWebResponse = Nothing
        Dim objStream As System.IO.Stream = Nothing
        Dim objFileStream As FileStream = Nothing

        Dim objFileInfo As System.IO.FileInfo = Nothing
        Dim strDestinationFolder As String = String.Empty
        Dim blnCreatedDestinationFolder As Boolean = False

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceEnter (System.Reflection.MethodBase.GetCurrentMethod, intTRACE_INDENT, genmTraceLineColor.DARK_GREEN)
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Inbound param -> (strFileToDownload='" & strFileToDownload & "')", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_GREEN, True, False)
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Inbound param -> (strTargetFile='" & strTargetFile & "')", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_GREEN, True, False)
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Inbound param -> (blnOverwrite=" & blnOverwrite.ToString & ")", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_GREEN, True, False)
            End If
        End If

        ' Blank or whitespace-only names stop here before the disk or network is touched. Each
        ' early exit sets its own message and jumps to ProcExit, where cleanup copes with objects
        ' that were never created.
        If strFileToDownload.Trim = "" Then
            strErrMsg = "The file name to download was not specified."
            GoTo ProcExit
        ElseIf strTargetFile.Trim = "" Then
            strErrMsg = "A target folder was not specified."
            GoTo ProcExit
        End If

        ' The parent of the target file path is the folder that must exist; for "C:\dl\a.txt" it
        ' is "C:\dl".
        strDestinationFolder = FileIO.FileSystem.GetParentPath (strTargetFile)
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Destination folder -> (strDestinationFolder='" & strDestinationFolder & "')", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_GREEN, True, False)
        End If
        If Not FileIO.FileSystem.DirectoryExists (strDestinationFolder) Then

            ' If the target folder does not exist, try creating it
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "The destination folder does NOT exist. Attempting to create folder now.", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_GREEN, True, False)
            End If
            ' Errors from CreateDirectory are skipped under Resume Next, so success is judged by
            ' testing existence again right afterwards.
            FileIO.FileSystem.CreateDirectory (strDestinationFolder)

            ' If we were unable to create the target folder, show an error and exit
            If Not FileIO.FileSystem.DirectoryExists (strDestinationFolder) Then
                If Me.mobjDiagnostics IsNot Nothing Then
                    If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "The destination folder could NOT be created!", intTRACE_INDENT, 0, True, genmTraceLineColor.DARK_GREEN, True, False)
                End If
                strErrMsg = "Unable to download the file. The destination folder does not exist and could not be created:" & vbCrLf & "'" & strDestinationFolder & "'"
                GoTo ProcExit
            Else
                ' Set only when this call created the folder. On failure, ProcExit deletes the
                ' folder and all its contents only when this is True, so a pre-existing folder is
                ' left alone.
                blnCreatedDestinationFolder = True
            End If

        Else
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "The destination folder already EXISTS.", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_GREEN, True, False)
            End If
        End If

        ' Create a FileInfo object of the file to be downloaded
        objFileInfo = New FileInfo (strTargetFile)

        ' If the target file we are going to download to already exists, handle the situation appropriately
        If objFileInfo.Exists Then

            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "The destination file already exists.", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_GREEN, True, False)
            End If

            ' If the file exists but we have not been told to overwrite it, show an error and exit
            If blnOverwrite = False Then
                If Me.mobjDiagnostics IsNot Nothing Then
                    If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Destination file will NOT be overwritten. Aborting.", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_GREEN, True, False)
                End If
                ' With overwrite off, an existing target aborts before any network request is
                ' made, so the local file is left as it was.
                strErrMsg = "Unable to download the file because it would overwrite an existing file and this Action has not been set to overwrite existing files."
                GoTo ProcExit
            Else
                If Me.mobjDiagnostics IsNot Nothing Then
                    If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Destination file will be OVERWRITTEN.", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_GREEN, True, False)
                End If
            End If ' blnOverwrite = False

        Else

            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "The destination file does NOT yet exist.", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_GREEN, True, False)
            End If
        End If ' objFileInfo.Exists

        ' Same path rule as GetFullPath, written inline: a bare name goes under CurrentDirectory,
        ' a name with a slash is taken from the server root.
        If strFileToDownload.Contains ("/") Then
            strFile = Me.AdjustDir (strFileToDownload)
        Else
            strFile = Me.CurrentDirectory & strFileToDownload
        End If

        strURI = Me.Host & strFile
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "URI -> (strURI='" & strURI & "')", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_GREEN, True, False)
        End If
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "BEFORE calling GetRequest().", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_GREEN, True, False)
        End If
        ' The request comes back already carrying credentials and KeepAlive; only the method and
        ' transfer mode are set below.
        objFtpWebRequest = Me.GetRequest (strURI, intTRACE_INDENT + 1)
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "AFTER calling GetRequest().", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_GREEN, True, False)
        End If
        With objFtpWebRequest
            .Method = "RETR"
            ' Binary mode transfers the bytes as stored instead of using ASCII mode, so the
            ' downloaded file matches the remote one byte for byte.
            .UseBinary = True
        End With
        ' Under Resume Next a failed GetResponse leaves objFtpWebResponse Nothing. The next line
        ' then fails too and objStream stays Nothing, which the following check turns into an
        ' error message.
        objFtpWebResponse = CType (objFtpWebRequest.GetResponse, FtpWebResponse)
        objStream = objFtpWebResponse.GetResponseStream ()
        ' Without a remote data stream nothing can be copied, so the local file is left untouched.
        If objStream Is Nothing Then
            strErrMsg = "Unable to download the file. Make sure the file exists and is accessible."
            GoTo ProcExit
        End If

        ' file could already be there and we want to overwrite the existing file
        If blnOverwrite = True AndAlso objFileInfo.Exists Then
            ' The old file is deleted only after the server has produced a data stream, so a
            ' request that yields no stream leaves the existing copy in place. Deleting first
            ' matters because OpenWrite opens the file without truncating it, and a shorter
            ' download would otherwise keep the old file's trailing bytes. Exists is the value
            ' cached when objFileInfo was created.
            objFileInfo.Delete ()
        End If

        ' If OpenWrite fails, the error is skipped and objFileStream stays Nothing; the first
        ' Write in the loop then raises an error inside the trap below.
        objFileStream = objFileInfo.OpenWrite ()

        ' ###################################################################################################################
        On Error GoTo PRE_NEXTCODE_ERRORTRAP_1

        ' Error handling switches to a real trap for the copy, so a failed Read or Write is not
        ' skipped into a silently truncated file. Each pass reads up to 2048 bytes and writes
        ' exactly the count read. The loop ends when Read returns 0, after a final zero-length
        ' Write; a 5000-byte file might take reads of 2048, 2048, 904 and 0.
        Do
            intReadCount = objStream.Read (byteBuffer, 0, byteBuffer.Length)
            objFileStream.Write (byteBuffer, 0, intReadCount)
        Loop While Not intReadCount = 0

        ' After the copy finishes, errors go to the second trap, which only traces and leaves for
        ' ProcExit without deleting the downloaded file.
        On Error GoTo POST_NEXTCODE_ERRORTRAP_1
        blnResult = True

' ProcExit is reached from the validation exits, a failed response, the copy-loop trap and normal success. Each
' object is tested for Nothing before closing, because early exits never opened them.
ProcExit:
        On Error Resume Next

        ' Flushing happens only after a complete copy; on failure the file stream is closed
        ' without it.
        If blnResult Then
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "BEFORE flushing the File Stream.", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_GREEN, True, False)
            End If
            If Not objFileStream Is Nothing Then
                objFileStream.Flush ()
            End If
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "AFTER flushing the File Stream.", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_GREEN, True, False)
            End If
        End If

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "BEFORE closing the File Stream.", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_GREEN, True, False)
        End If
        If Not objFileStream Is Nothing Then
            objFileStream.Close ()
        End If
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "AFTER closing the File Stream.", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_GREEN, True, False)
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "BEFORE closing the Response.", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_GREEN, True, False)
            End If
        End If
        ' The response is closed before its stream. Every close here runs under Resume Next, so an
        ' error in one does not skip the others.
        If Not objFtpWebResponse Is Nothing Then
            objFtpWebResponse.Close ()
        End If
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "AFTER closing the Response.", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_GREEN, True, False)
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "BEFORE closing the Stream.", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_GREEN, True, False)
            End If
        End If
        If Not objStream Is Nothing Then
            objStream.Close ()
        End If
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "AFTER closing the Stream.", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_GREEN, True, False)
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "BEFORE destroying objects.", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_GREEN, True, False)
            End If
        End If
        ' Clearing the references lets the later tests of blnResult and the folder flag be the
        ' only state that matters for the rest of ProcExit.
        objFtpWebRequest = Nothing
        objStream = Nothing
        objFileStream = Nothing
        objFtpWebResponse = Nothing
        objFileInfo = Nothing
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "AFTER destroying objects.", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_GREEN, True, False)
        End If

        ' A failure that set no message of its own, such as an error caught by the second trap,
        ' gets this generic text. A message already present in the ByRef argument, including one
        ' the caller passed in, is kept.
        If Not blnResult Then
            If strErrMsg = "" Then
                strErrMsg = "Unable to download the file."
            End If
        End If

        If Not blnResult Then
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Since the file could NOT be downloaded, determine if the destination folder should be DELETED.", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_GREEN, True, False)
            End If
            If blnCreatedDestinationFolder Then
                If Me.mobjDiagnostics IsNot Nothing Then
                    If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "DELETING the target folder that was created.", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_GREEN, True, False)
                End If
                ' DeleteAllContents removes the folder even if it holds files. It runs only for a
                ' folder this call created and only when the download failed.
                FileIO.FileSystem.DeleteDirectory (strDestinationFolder, FileIO.DeleteDirectoryOption.DeleteAllContents)
            Else
                If Me.mobjDiagnostics IsNot Nothing Then
                    If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "NOT deleting the target folder since it was pre-existing.", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_GREEN, True, False)
                End If
            End If
        End If ' blnResult

        FtpDownload = blnResult
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Returning " & blnResult.ToString.ToUpper & " -> (strErrMsg='" & strErrMsg & "')", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_GREEN, True, False)
                Me.mobjDiagnostics.AddTraceExit (System.Reflection.MethodBase.GetCurrentMethod, intTRACE_INDENT, genmTraceLineColor.DARK_GREEN)
            End If
        End If
        Exit Function

' Reached when Read, Write or a missing file stream throws during the copy. It sets the message,
' closes the partly written file and deletes it so no truncated download remains, then goes to
' ProcExit with blnResult still False.
PRE_NEXTCODE_ERRORTRAP_1:
        On Error Resume Next

        strErrMsg = "Unable to download the file. Make sure the file exists and is accessible."

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, strErrMsg, intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_GREEN, True, False)
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "DELETING partially downloaded file.", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_GREEN, True, False)
            End If
        End If
        objFileStream.Close ()
        objFileInfo.Delete ()

        GoTo ProcExit

' Reached for errors after the copy; it only traces the error number and text and continues to
' ProcExit.
POST_NEXTCODE_ERRORTRAP_1:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Error " & lngErrNumber & ": '" & strErrDescription, 0, 0, False, Nothing, True, False)
            End If
        End If
        GoTo ProcExit

    End Function

    ' ###################################################################################################################
    Public Function FtpFileExists(ByVal strFileName As String,
                                  Optional ByVal intTRACE_INDENT As Integer = 0) As Boolean

        ' ###################################################################################################################
        ' 	Purpose:    Try to determine if a file exists on an FTP server based on whether or not
        '               we can GET its size.
        ' 	Inputs:     strFileName (Name of the file to look for on the FTP server)
        '               intTRACE_INDENT (# of spaces to indent tracing)
        ' 	Outputs:    None
        '   Rets:       Boolean (True if the file exists, False if it does not)
        '	Calls:      CFtpEngine.GetFileSize ()
        ' 	Date:       02/27/2006
        '               03/02/2006, Added in 7-line defensive code.
        ' ###################################################################################################################

        On Error Resume Next
        ' Existence is inferred from a successful SIZE request made through GetFileSize, and the
        ' size itself is discarded. Any failure of that request, whatever its cause, reports
        ' False.
        Dim lngFileSize As Long = 0
        Dim blnResult As Boolean = False

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceEnter (System.Reflection.MethodBase.GetCurrentMethod, intTRACE_INDENT, Nothing)
        End If
        ' get the file size; if a size can be obtained, the file exists
        blnResult = Me.GetFileSize (strFileName, lngFileSize, intTRACE_INDENT + 1)

ProcExit:
        On Error Resume Next
        ' FtpRenameFile and FtpUploadFile use this result to decide whether to proceed.
        FtpFileExists = blnResult
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Returning " & blnResult.ToString & " -> (blnResult=" & blnResult.ToString & ")", intTRACE_INDENT, 0, False, Nothing, True, False)
                Me.mobjDiagnostics.AddTraceExit (System.Reflection.MethodBase.GetCurrentMethod, intTRACE_INDENT, Nothing)
            End If
        End If
        Exit Function

        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Error " & lngErrNumber & ": '" & strErrDescription, 0, 0, False, Nothing, True, False)
        End If
        GoTo ProcExit

    End Function

    ' ###################################################################################################################
    Public Function FtpGoToFolder(ByVal strFolderPath As String,
                                  ByRef strErrMsg As String,
                                  Optional ByVal intTRACE_INDENT As Integer = 2) As Boolean

        ' ###################################################################################################################
        ' 	Purpose:    Change working directories to "sub-path" on the FTP server. 
        ' 	Inputs:     strFolderPath (FTP server-relative path of the folder to go to)
        '               intTRACE_INDENT (# of spaces to indent tracing)
        ' 	Outputs:    None
        '   Rets:       Boolean (True if the folder was changed, False if it was not)
        '	Calls:      CFtpEngine.GetRequest ()
        ' 	Date:       02/27/2006
        '               03/02/2006, Added in 7-line defensive code.
        ' ###################################################################################################################

        Dim blnResult As Boolean = False
        ' Result and response start as False and Nothing so any skipped failure returns False with
        ' nothing to close.
        Dim strURI As String = ""
        Dim objFtpWebRequest As FtpWebRequest
        Dim objWebResponse As WebResponse = Nothing

        On Error Resume Next
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceEnter (System.Reflection.MethodBase.GetCurrentMethod, intTRACE_INDENT, Nothing)
        End If
        While strFolderPath.Contains ("//")
            strFolderPath = strFolderPath.Replace ("//", "/")
        End While
        strURI = Me.Host()

        ' A slash is inserted only when neither side provides one.
        If Not strURI.EndsWith ("/") And Not strFolderPath.StartsWith ("/") Then
            strURI = strURI & "/"
        End If
        strURI = strURI & strFolderPath
        If Not strURI.EndsWith ("/") Then
            strURI = strURI & "/"
        End If
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "strURI='" & strURI & "'", intTRACE_INDENT, 0, False, Nothing, True, False)
        End If

        ' ###################################################################################################################
        objFtpWebRequest = Nothing

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "BEFORE calling GetRequest().", intTRACE_INDENT, 0, False, Nothing, True, False)
        End If
        ' As in FtpLogOn, the new directory is joined to the host root, not to the current
        ' directory, so a relative folder path is taken from the root.
        objFtpWebRequest = Me.GetRequest (strURI, intTRACE_INDENT + 1)
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "AFTER calling GetRequest().", intTRACE_INDENT, 0, False, Nothing, True, False)
        End If

        If objFtpWebRequest Is Nothing Then
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "objFtpWebRequest is Nothing!", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_RED, True, False)
            End If
        Else
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "objFtpWebRequest is NOT Nothing.", intTRACE_INDENT, 0, False, genmTraceLineColor.GREEN, True, False)
            End If
            ' Put using the same method as you would to get a proper name listing.  By placing a / at the end of the URI, it
            ' signifies a change to that directory.  Needs a proper response from the server to tell whether it succeeded.
            objFtpWebRequest.Method = "NLST"
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Setting .Method=" & objFtpWebRequest.Method.ToString, intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_YELLOW, True, False)
            End If

            ' ###################################################################################################################
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "BEFORE calling .GetResponse().", intTRACE_INDENT, 0, False, Nothing, True, False)
            End If
            ' Success is judged only by whether GetResponse returns an object. If it throws, for
            ' example because the folder does not exist or the log on is refused, the error is
            ' skipped, objWebResponse stays Nothing and the method returns False without touching
            ' CurrentDirectory.
            objWebResponse = objFtpWebRequest.GetResponse ()
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "AFTER calling .GetResponse().", intTRACE_INDENT, 0, False, Nothing, True, False)
            End If

            If objWebResponse Is Nothing Then
                If Me.mobjDiagnostics IsNot Nothing Then
                    If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "objWebResponse is Nothing! -> LOG ON FAILED!", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_RED, True, False)
                End If

            Else
                If Me.mobjDiagnostics IsNot Nothing Then
                    If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "objWebResponse is NOT Nothing. -> LOG ON SUCCESSFUL!", intTRACE_INDENT, 0, False, genmTraceLineColor.GREEN, True, False)
                End If
                blnResult = True

                If blnResult Then
                    ' Stores the cleaned path, not the full URI; the setter adds a leading slash,
                    ' so "pub/files" is stored as "/pub/files" and later bare file names resolve
                    ' under it. strErrMsg is never written by this method.
                    Me.CurrentDirectory = strFolderPath

                    ' Raise the connection status event
                    RaiseEvent ConnectionStatusChanged ()
                End If

            End If
            ' ###################################################################################################################

        End If

ProcExit:
        On Error Resume Next
        FtpGoToFolder = blnResult
        ' The listing response is closed without being read, since only its existence mattered.
        If objWebResponse IsNot Nothing Then
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "BEFORE objWebResponse.Close().", intTRACE_INDENT, 0, False, Nothing, True, False)
            End If
            objWebResponse.Close ()
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "AFTER objWebResponse.Close().", intTRACE_INDENT, 0, False, Nothing, True, False)
            End If
        End If
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Returning -> (blnResult=" & blnResult & ")", intTRACE_INDENT, 0, False, Nothing, True, False)
                Me.mobjDiagnostics.AddTraceExit (System.Reflection.MethodBase.GetCurrentMethod, intTRACE_INDENT, Nothing)
            End If
        End If
        Exit Function

        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Error " & lngErrNumber & ": '" & strErrDescription, 0, 0, False, Nothing, True, False)
        End If
        GoTo ProcExit

    End Function

    ' ###################################################################################################################
    Public Function FtpLogOn (Optional ByVal intTRACE_INDENT As Integer = 0) As Boolean

        ' ###################################################################################################################
        ' 	Purpose:    The function returns True if a successful FTP Log On is performed.
        ' 	Inputs:     intTRACE_INDENT (# of spaces to indent tracing)
        ' 	Outputs:    None
        '   Rets:       Boolean (True if the log on succeeded, False if it did not)
        '	Calls:      CFtpEngine.GetRequest ()
        ' 	Date:       02/27/2006
        '               03/02/2006, Added in 7-line defensive code.
        ' ###################################################################################################################

        ' Preset the result
        Dim blnResult As Boolean = False
        Dim strURI As String = ""
        Dim objFtpWebRequest As FtpWebRequest
        Dim objWebResponse As WebResponse = Nothing

        On Error Resume Next
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceEnter (System.Reflection.MethodBase.GetCurrentMethod, intTRACE_INDENT, Nothing)
        End If
        ' Lists the host root with NLST; getting a response means the server accepted the
        ' connection and credentials. CurrentDirectory is left unchanged.
        strURI = Me.Host()

        ' ###################################################################################################################
        objFtpWebRequest = Nothing

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "BEFORE calling GetRequest().", intTRACE_INDENT, 0, False, Nothing, True, False)
        End If
        objFtpWebRequest = Me.GetRequest (strURI, intTRACE_INDENT + 1)
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "AFTER calling GetRequest().", intTRACE_INDENT, 0, False, Nothing, True, False)
        End If

        ' A Nothing request means FtpWebRequest.Create failed inside GetRequest, so no connection
        ' is attempted and False is returned.
        If objFtpWebRequest Is Nothing Then
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "objFtpWebRequest is Nothing!", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_RED, True, False)
            End If
        Else
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "objFtpWebRequest is NOT Nothing.", intTRACE_INDENT, 0, False, genmTraceLineColor.GREEN, True, False)
            End If
            ' Use the same method as you would to get a proper name listing.
            ' Needs a proper response from the server to tell whether it succeeded.
            objFtpWebRequest.Method = "NLST"
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Setting .Method=" & objFtpWebRequest.Method.ToString, intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_YELLOW, True, False)
            End If

            ' ###################################################################################################################
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "BEFORE calling .GetResponse().", intTRACE_INDENT, 0, False, Nothing, True, False)
            End If
            ' A thrown error is skipped under Resume Next and leaves objWebResponse Nothing, which
            ' is the failure signal tested below.
            objWebResponse = objFtpWebRequest.GetResponse ()
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "AFTER calling .GetResponse().", intTRACE_INDENT, 0, False, Nothing, True, False)
            End If

            If objWebResponse Is Nothing Then
                If Me.mobjDiagnostics IsNot Nothing Then
                    If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "objWebResponse is Nothing! -> LOG ON FAILED!", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_RED, True, False)
                End If

            Else
                If Me.mobjDiagnostics IsNot Nothing Then
                    If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "objWebResponse is NOT Nothing. -> LOG ON SUCCESSFUL!", intTRACE_INDENT, 0, False, genmTraceLineColor.GREEN, True, False)
                End If
                ' The event is raised only here, after a response was obtained, and before
                ' ProcExit closes that response.
                blnResult = True

                If blnResult Then

                    ' Raise the connection status event
                    RaiseEvent ConnectionStatusChanged ()
                End If

            End If
            ' ###################################################################################################################

        End If

ProcExit:
        On Error Resume Next
        FtpLogOn = blnResult
        If objWebResponse IsNot Nothing Then
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "BEFORE objWebResponse.Close().", intTRACE_INDENT, 0, False, Nothing, True, False)
            End If
            objWebResponse.Close ()
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "AFTER objWebResponse.Close().", intTRACE_INDENT, 0, False, Nothing, True, False)
            End If
        End If
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Returning -> (blnResult=" & blnResult & ")", intTRACE_INDENT, 0, False, Nothing, True, False)
                Me.mobjDiagnostics.AddTraceExit (System.Reflection.MethodBase.GetCurrentMethod, intTRACE_INDENT, Nothing)
            End If
        End If
        Exit Function

        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Error " & lngErrNumber & ": '" & strErrDescription, 0, 0, False, Nothing, True, False)
        End If
        GoTo ProcExit

    End Function

    ' ###################################################################################################################
    Public Function FtpRenameFile(ByVal strFileToRename As String,
                                  ByVal strNewFileName As String,
                                  ByRef strErrMsg As String,
                                  Optional ByVal intTRACE_INDENT As Integer = 2) As Boolean

        ' ###################################################################################################################
        ' 	Purpose:    Rename a file on an FTP Server
        ' 	Inputs:     strFileToRename (Name of the file we want to rename)
        '               strNewFileName (The new name of the file)
        '               intTRACE_INDENT (# of spaces to indent tracing)
        ' 	Outputs:    strErrMsg (Error message)
        '   Rets:       Boolean (True if the file was renamed, False if it was not)
        '	Calls:      CFtpEngine.FtpFileExists ()
        '               CFtpEngine.GetRequest ()
        '               CFtpEngine.GetStringResponse ()
        ' 	Date:       02/27/2006
        '               03/02/2006, Added in 7-line defensive code.
        ' ###################################################################################################################

        On Error Resume Next
        ' Preset the result
        Dim blnResult As Boolean = False
        ' Locals start empty or False so every skipped failure reaches ProcExit with blnResult
        ' False.
        Dim strFile As String = String.Empty
        Dim strURI As String = String.Empty
        Dim objFtpWebRequest As FtpWebRequest = Nothing
        Dim strResponse As String = String.Empty

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceEnter (System.Reflection.MethodBase.GetCurrentMethod, intTRACE_INDENT, genmTraceLineColor.DARK_YELLOW)
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Inbound param -> (strFileToRename='" & strFileToRename & "')", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_YELLOW, True, False)
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Inbound param -> (strNewFileName='" & strNewFileName & "')", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_YELLOW, True, False)
            End If
        End If

        ' Blank names are rejected before any request, and strErrMsg says which argument was
        ' missing.
        If strFileToRename.Trim = "" Then
            strErrMsg = "Unable to rename the file because no file was specified."
            GoTo ProcExit

        ElseIf strNewFileName.Trim = "" Then
            strErrMsg = "Unable to rename the file because no new file name was specified."
            GoTo ProcExit
        End If

        ' ###################################################################################################################
        strFile = Me.GetFullPath (strFileToRename)

        ' strFile already starts with a slash, so the slash rule inside GetFileSize leaves it
        ' unchanged and the SIZE probe targets the same path the rename will use. A missing file
        ' gives a specific message instead of a rejected RENAME reply.
        If Not Me.FtpFileExists (strFile, intTRACE_INDENT + 1) Then
            strErrMsg = "Unable to rename the file because the specified file could not be found."
            GoTo ProcExit
        End If

        ' The same path is used for the probe and the rename, so they always refer to one server
        ' file.
        strURI = Me.Host & strFile
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "URI -> (strURI='" & strURI & "')", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_YELLOW, True, False)
        End If
        objFtpWebRequest = Me.GetRequest (strURI, intTRACE_INDENT + 1)
        With objFtpWebRequest
            .Method = "RENAME"
            ' RenameTo receives the new name with every slash removed: "new.txt" is used as it is,
            ' while "sub/new.txt" becomes "subnew.txt".
            .RenameTo = strNewFileName.Replace ("/", "")
        End With

        ' The RENAME reply is read through GetStringResponse; a readable response counts as
        ' success.
        If Not Me.GetStringResponse (objFtpWebRequest, strResponse, intTRACE_INDENT + 1) Then
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "FAILED to obtain a Response.", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_YELLOW, True, False)
            End If
        Else
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Response -> strResponse='" & strResponse & "'", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_YELLOW, True, False)
            End If
            blnResult = True
        End If

ProcExit:
        On Error Resume Next
        objFtpWebRequest = Nothing

        ' A failure with no message of its own, for example a rejected RENAME, gets a generic
        ' text, which is also traced.
        If Not blnResult Then
            If strErrMsg.Trim = "" Then
                strErrMsg = "Unable to rename the file."
            End If
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, strErrMsg, intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_YELLOW, True, False)
            End If
        End If

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Returning " & blnResult.ToString & " -> (blnResult=" & blnResult.ToString & ")", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_YELLOW, True, False)
                Me.mobjDiagnostics.AddTraceExit (System.Reflection.MethodBase.GetCurrentMethod, intTRACE_INDENT, genmTraceLineColor.DARK_YELLOW)
            End If
        End If
        FtpRenameFile = blnResult
        Exit Function

        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Error " & lngErrNumber & ": '" & strErrDescription, 0, 0, False, Nothing, True, False)
        End If
        GoTo ProcExit

    End Function

    ' ###################################################################################################################
    Public Function FtpUploadFile(ByVal strSourceFilePath As String,
                                  ByVal strTargetFileName As String,
                                  ByVal blnOverwriteFile As Boolean,
                                  ByRef strErrMsg As String,
                                  Optional ByVal intTRACE_INDENT As Integer = 2) As Boolean

        ' ###################################################################################################################
        ' 	Purpose:    Upload a file to an FTP server.
        ' 	Inputs:     strSourceFilePath (Path to the file to be uploaded)
        '               strTargetFileName (Name of the file to be uploaded to the target FTP server)
        '               blnOverwriteFile (Boolean to determine what happens when the file that is currently being
        '                   uploaded already exists on the target FTP server)
        '               intTRACE_INDENT (# of spaces to indent tracing)
        ' 	Outputs:    strErrMsg (Error message to be attributed to the strErrMsg variable data member for CActResult)
        '   Rets:       Boolean (True if the file was uploaded, False if it was not)
        '	Calls:      CFtpEngine.FtpFileExists ()
        '               CFtpEngine.GetRequest ()
        ' 	Date:       02/27/2006
        '               03/02/2006, Added in 7-line defensive code.
        ' ###################################################################################################################

        On Error Resume Next
        Dim objFi As FileInfo = Nothing
        Dim strTargetPath As String = String.Empty
        ' Locals start empty or Nothing so early exits reach ProcExit with blnResult False.
        Dim strURI As String = String.Empty
        Dim objFtpWebRequest As FtpWebRequest = Nothing

        Dim objFs As FileStream = Nothing
        Dim objRequestStream As Stream = Nothing
        Dim objFtpWebResponse As FtpWebResponse = Nothing
        Dim buffer(2047) As Byte
        Dim bytesRead As Integer
        Dim blnResult As Boolean = False

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceEnter (System.Reflection.MethodBase.GetCurrentMethod, intTRACE_INDENT, genmTraceLineColor.GREEN_CYAN)
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Inbound param -> (strSourceFilePath='" & strSourceFilePath & "')", intTRACE_INDENT, 0, False, genmTraceLineColor.GREEN_CYAN, True, False)
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Inbound param -> (strTargetFileName='" & strTargetFileName & "')", intTRACE_INDENT, 0, False, genmTraceLineColor.GREEN_CYAN, True, False)
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Inbound param -> (blnOverwriteFile=" & blnOverwriteFile.ToString & ")", intTRACE_INDENT, 0, False, genmTraceLineColor.GREEN_CYAN, True, False)
            End If
        End If

        ' ###################################################################################################################
        If strSourceFilePath.Trim = "" Then
            ' A blank path or a local file that cannot be found stops the upload before any
            ' network call.
            strErrMsg = "Unable to upload the file because no source file was specified."
            GoTo ProcExit

        ElseIf Not (FileIO.FileSystem.FileExists (strSourceFilePath)) Then
            strErrMsg = "Unable to upload the file because the file does not exist:" & vbCrLf & """" & strSourceFilePath & """"
            GoTo ProcExit
        End If

        ' ###################################################################################################################
        If Not blnOverwriteFile Then
            ' With overwrite off, the target is probed with a SIZE request: success there blocks
            ' the upload, and a failed probe is taken as absence. With overwrite on, no probe is
            ' made and STOR is sent regardless.
            If Me.FtpFileExists (strTargetFileName, intTRACE_INDENT + 1) Then
                strErrMsg = "Unable to upload the file because the file already exists on the FTP host."
                If Me.mobjDiagnostics IsNot Nothing Then
                    If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "The file ALREADY EXISTS on the FTP host, so do NOT allow the upload!", intTRACE_INDENT, 0, False, genmTraceLineColor.GREEN_CYAN, True, False)
                End If
                GoTo ProcExit
            Else
                If Me.mobjDiagnostics IsNot Nothing Then
                    If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "The file does NOT exist on the FTP host, so ALLOW the upload.", intTRACE_INDENT, 0, False, genmTraceLineColor.GREEN_CYAN, True, False)
                End If
            End If
        End If

        ' Create a FileInfo object which represents the file to be uploaded
        objFi = New FileInfo (strSourceFilePath)

        ' Same slash rule as GetFileSize, so the existence probe above and the upload resolve
        ' strTargetFileName to the same server path.
        If strTargetFileName.Contains ("/") Then
            strTargetPath = Me.AdjustDir (strTargetFileName)
        Else
            strTargetPath = Me.CurrentDirectory & strTargetFileName
        End If

        strURI = Me.Host & strTargetPath

        ' ###################################################################################################################
        objFtpWebRequest = Me.GetRequest (strURI, intTRACE_INDENT + 1)

        With objFtpWebRequest
            .Method = "STOR"
            .UseBinary = True
            ' Method, transfer mode and ContentLength are all set before GetRequestStream, which
            ' starts the STOR; FtpWebRequest does not accept property changes once the request has
            ' started.
            .ContentLength = objFi.Length
        End With

        ' ###################################################################################################################
        objFs = objFi.OpenRead ()
        ' If GetRequestStream throws, the error is skipped and the Nothing check below ends the
        ' upload with the generic message.
        objRequestStream = objFtpWebRequest.GetRequestStream ()
        ' No request stream means the request could not be made or the server refused the store
        ' command, so nothing is sent.
        If objRequestStream Is Nothing Then
            GoTo ProcExit
        End If
        Do
            ' The loop stops after the first read shorter than the 2048-byte buffer. A 5000-byte
            ' file is sent as 2048, 2048 and 904 bytes; a file of exactly 4096 bytes takes a third
            ' read that returns 0 and writes nothing.
            bytesRead = objFs.Read (buffer, 0, 2048)
            objRequestStream.Write (buffer, 0, bytesRead)
        Loop While bytesRead >= 2048
        ' Closing the request stream ends the transfer, and the server's final reply is read.
        objRequestStream.Close ()
        ' If fetching the final reply fails, the error is skipped, objFtpWebResponse stays Nothing
        ' and the method returns False even though the bytes were sent.
        objFtpWebResponse = CType (objFtpWebRequest.GetResponse (), FtpWebResponse)
        If objFtpWebResponse Is Nothing Then
            GoTo ProcExit
        End If
        objFtpWebResponse.Close ()
        ' Success is recorded once the server has replied to the finished transfer.
        blnResult = True

ProcExit:
        ' Reached from the validation exits, the existence check, a missing request stream or
        ' reply, and normal success; all cleanup below runs under Resume Next.
        On Error Resume Next

        ' ###################################################################################################################
        ' If the boolean variable used to store that the transfer was successful is not true
        If Not blnResult Then

            ' ... and if the Error Message string contains no value...
            If strErrMsg.Trim = "" Then

                ' Then display a generic "something went wrong" Error Message
                strErrMsg = "Unable to upload the file."
            End If

            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "strErrMsg = '" & strErrMsg & "'", intTRACE_INDENT, 0, False, genmTraceLineColor.GREEN_CYAN, True, False)
            End If
        End If

        ' Close the File Stream object
        objFs.Close ()

        ' Set the File Stream object reference to Nothing
        objFs = Nothing

        ' Set the Ftp Web Request object reference to Nothing
        objFtpWebRequest = Nothing

        ' Close the Request Stream object
        objRequestStream.Close ()

        ' Set the Request Stream object reference to Nothing
        objRequestStream = Nothing

        ' Set the File Info object reference to Nothing
        objFi = Nothing

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Returning " & blnResult.ToString & " -> (blnResult=" & blnResult.ToString & ")", intTRACE_INDENT, 0, False, genmTraceLineColor.GREEN_CYAN, True, False)
                Me.mobjDiagnostics.AddTraceExit (System.Reflection.MethodBase.GetCurrentMethod, intTRACE_INDENT, genmTraceLineColor.GREEN_CYAN)
            End If
        End If
        ' strErrMsg is non-empty whenever this returns False, because ProcExit fills in the
        ' generic text when nothing more specific was set.
        FtpUploadFile = blnResult
        Exit Function

        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Error " & lngErrNumber & ": '" & strErrDescription, 0, 0, False, Nothing, True, False)
        End If
        Resume Next

    End Function

    ' ###################################################################################################################
    Private Function AdjustDir(ByVal strPath As String) As String

        ' ###################################################################################################################
        ' 	Purpose:    Takes a FTP server-relative path and adjusts it as needed. 
        ' 	Inputs:     strPath (Name/server location of the file to be acted upon)
        ' 	Outputs:    None
        '   Rets:       String
        '	Calls:      None
        ' 	Date:       02/27/2006
        '               03/02/2006, Added in 7-line defensive code.
        ' ###################################################################################################################

        Dim strResult As String = ""

        On Error Resume Next
        ' Only adds a leading slash; it neither prepends CurrentDirectory nor collapses doubled
        ' slashes, so "docs/a.txt" becomes "/docs/a.txt" and "/docs/a.txt" is returned unchanged.
        If Not strPath.StartsWith ("/") Then
            strResult = "/" & strPath
        Else
            strResult = strPath
        End If

        On Error Resume Next
        AdjustDir = strResult
        Exit Function

        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Error " & lngErrNumber & ": '" & strErrDescription, 0, 0, False, Nothing, True, False)
        End If
        Resume Next

    End Function

    ' ###################################################################################################################
    Private Function GetCredentials(Optional ByVal intTRACE_INDENT As Integer = 0) As ICredentials

        ' ###################################################################################################################
        ' 	Date:       02/27/2006
        '               03/02/2006, Added in 7-line defensive code.
        ' ###################################################################################################################

        Dim objResult As ICredentials = Nothing

        On Error Resume Next
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceEnter (System.Reflection.MethodBase.GetCurrentMethod, intTRACE_INDENT, genmTraceLineColor.RED_ORANGE)
        End If
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "BEFORE creating objCredentials -> (Username='" & Me.Username & "')", intTRACE_INDENT, 0, False, genmTraceLineColor.RED_ORANGE, True, False)
        End If
        ' Builds a NetworkCredential from the translated Username and Password getters, so an
        ' empty stored username logs on as anonymous. GetRequest attaches the result to every
        ' request it creates; the trace above shows the username only.
        objResult = New NetworkCredential (Me.Username, Me.Password)
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "AFTER creating objCredentials.", intTRACE_INDENT, 0, False, genmTraceLineColor.RED_ORANGE, True, False)
        End If
        If objResult Is Nothing Then
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "objCredentials is Nothing!", intTRACE_INDENT, 0, False, genmTraceLineColor.DARK_RED, True, False)
            End If
        Else
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "objCredentials is NOT Nothing.", intTRACE_INDENT, 0, False, genmTraceLineColor.RED_ORANGE, True, False)
            End If
        End If

        On Error Resume Next
        GetCredentials = objResult
        objResult = Nothing

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceExit (System.Reflection.MethodBase.GetCurrentMethod, intTRACE_INDENT, genmTraceLineColor.RED_ORANGE)
        End If
        Exit Function

        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Error " & lngErrNumber & ": '" & strErrDescription, 0, 0, False, Nothing, True, False)
        End If
        Resume Next

    End Function

    ' ###################################################################################################################
    Private Function GetDirectory(Optional ByVal strDirectory As String = "") As String

        ' ###################################################################################################################
        ' 	Date:       02/27/2006
        '               03/02/2006, Added in 7-line defensive code.
        ' ###################################################################################################################

        Dim strResult As String = ""

        On Error Resume Next
        If strDirectory = "" Then
            strResult = Me.Host & Me.CurrentDirectory

            Me.mstrLastDirectory = Me.CurrentDirectory

        Else
            If Not strDirectory.StartsWith ("/") Then
                strDirectory = "/" & strDirectory
            End If
            strResult = Me.Host & strDirectory

            ' Records the directory part that was used, never the host; both branches write it.
            Me.mstrLastDirectory = strDirectory

        End If

        On Error Resume Next
        GetDirectory = strResult
        Exit Function

        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Error " & lngErrNumber & ": '" & strErrDescription, 0, 0, False, Nothing, True, False)
        End If
        Resume Next

    End Function

    ' ###################################################################################################################
    Private Function GetFullPath(ByVal strFile As String) As String

        ' ###################################################################################################################
        ' 	Purpose:  Take an FTP server-relative file name and return its full path on the FTP server.
        ' 	Inputs:     strFile (string containing folder and file names separated by slashes)
        ' 	Outputs:    None
        '   Rets:       String
        '	Calls:      CFtpEngine.AdjustDir ()
        ' 	Date:       02/27/2006
        '               03/02/2006, Added in 7-line defensive code.
        ' ###################################################################################################################

        ' Create the result variable
        Dim strResult As String = ""

        On Error Resume Next
        ' Shared by FtpDeleteFile and FtpRenameFile, while GetFileSize, FtpDownload and
        ' FtpUploadFile apply the same rule inline. Changing the rule here alone would make those
        ' operations resolve the same name to different paths.
        If strFile.Contains ("/") Then
            strResult = Me.AdjustDir (strFile)

            ' If the file name does NOT contain a slash to signify a sub-folder
        Else
            strResult = Me.CurrentDirectory & strFile

        End If

        On Error Resume Next
        GetFullPath = strResult
        Exit Function

        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Error " & lngErrNumber & ": '" & strErrDescription, 0, 0, False, Nothing, True, False)
        End If
        Resume Next

    End Function

    ' ###################################################################################################################
    Private Function GetRequest(ByVal strURI As String,
                                Optional ByVal intTRACE_INDENT As Integer = 0) As FtpWebRequest

        ' ###################################################################################################################
        ' 	Date:       02/27/2006
        '               03/02/2006, Added in 7-line defensive code.
        ' ###################################################################################################################

        Dim objResult As FtpWebRequest = Nothing

        On Error Resume Next
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceEnter (System.Reflection.MethodBase.GetCurrentMethod, intTRACE_INDENT, genmTraceLineColor.RED_ORANGE)
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Inbound params -> strURI='" & strURI & "'", intTRACE_INDENT, 0, False, genmTraceLineColor.RED_ORANGE, True, False)
            End If
        End If
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "BEFORE FtpWebRequest.Create().", intTRACE_INDENT, 0, False, genmTraceLineColor.RED_ORANGE, True, False)
        End If
        objResult = CType (FtpWebRequest.Create (strURI), FtpWebRequest)
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "AFTER FtpWebRequest.Create().", intTRACE_INDENT, 0, False, genmTraceLineColor.RED_ORANGE, True, False)
        End If

        If objResult Is Nothing Then
            Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "objFtpWebRequest is Nothing! -> Aborting.", intTRACE_INDENT, 0, False, genmTraceLineColor.RED_ORANGE, True, False)
        Else
            Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "objFtpWebRequest is NOT Nothing.", intTRACE_INDENT, 0, False, genmTraceLineColor.RED_ORANGE, True, False)
            ' Credentials are rebuilt from the current Username and Password for each request, so
            ' property changes take effect on the next call.
            objResult.Credentials = Me.GetCredentials (intTRACE_INDENT + 1)
            ' Set the Keep-Alive behavior.
            ' If True, the connection to the Internet resource will not be closed after the request is completed.
            ' If False, the connection will be closed after the request is completed.
            objResult.KeepAlive = True
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, ".KeepAlive = " & objResult.KeepAlive.ToString, intTRACE_INDENT, 0, False, genmTraceLineColor.RED_ORANGE, True, False)
            End If
        End If

        On Error Resume Next
        ' The caller owns the returned request and must set Method before asking for a response or
        ' request stream.
        GetRequest = objResult
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceExit (System.Reflection.MethodBase.GetCurrentMethod, intTRACE_INDENT, genmTraceLineColor.RED_ORANGE)
        End If
        Exit Function

        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Error " & lngErrNumber & ": '" & strErrDescription, 0, 0, False, Nothing, True, False)
        End If
        Resume Next

    End Function

    ' ###################################################################################################################
    Private Function GetRequestSize(ByVal objFtpWebRequest As FtpWebRequest,
                                    Optional ByVal intTRACE_INDENT As Integer = 0) As Long

        ' ###################################################################################################################
        ' 	Date:       02/27/2006
        '               03/02/2006, Added in 7-line defensive code.
        ' ###################################################################################################################

        On Error Resume Next
        Dim objFtpWebResponse As FtpWebResponse = Nothing
        Dim lngResult As Long = 0
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceEnter (System.Reflection.MethodBase.GetCurrentMethod, intTRACE_INDENT, Nothing)
        End If
        ' Called by GetFileSize on a request whose SIZE reply GetStringResponse has already
        ' obtained. If GetResponse fails here, the error is skipped and the preset 0 is returned.
        objFtpWebResponse = CType (objFtpWebRequest.GetResponse (), FtpWebResponse)
        ' The response's ContentLength is taken as the file size; the response is closed before
        ' returning.
        lngResult = objFtpWebResponse.ContentLength

        On Error Resume Next
        If objFtpWebResponse IsNot Nothing Then
            objFtpWebResponse.Close ()
            objFtpWebResponse = Nothing
        End If
        GetRequestSize = lngResult
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Returning -> (lngRequestSize=" & lngResult.ToString & ")", intTRACE_INDENT, 0, False, Nothing, True, False)
                Me.mobjDiagnostics.AddTraceExit (System.Reflection.MethodBase.GetCurrentMethod, intTRACE_INDENT, Nothing)
            End If
        End If
        Exit Function

        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Error " & lngErrNumber & ": '" & strErrDescription, 0, 0, False, Nothing, True, False)
        End If
        Resume Next

    End Function

    ' ###################################################################################################################
    Private Function GetStringResponse(ByVal objFtpWebRequest As FtpWebRequest,
                                       ByRef strStringResponse As String,
                                       Optional ByVal intTRACE_INDENT As Integer = 0) As Boolean

        ' ###################################################################################################################
        ' 	Date:       02/27/2006
        '               03/02/2006, Added in 7-line defensive code.
        ' ###################################################################################################################

        Dim blnResult As Boolean = False
        Dim objFtpWebResponse As FtpWebResponse = Nothing
        Dim objDataStream As Stream = Nothing
        Dim objStreamReader As StreamReader = Nothing

        On Error Resume Next
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceEnter (System.Reflection.MethodBase.GetCurrentMethod, intTRACE_INDENT, Nothing)
        End If
        ' Asking for the response sends the request. A thrown error, such as an FTP error reply
        ' surfacing as a WebException, is skipped and leaves the response Nothing, which is the
        ' failure path.
        objFtpWebResponse = CType (objFtpWebRequest.GetResponse (), FtpWebResponse)

        If objFtpWebResponse Is Nothing Then
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "objFtpWebResponse is Nothing!", intTRACE_INDENT, 0, False, Nothing, True, False)
            End If
        Else
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "objFtpWebResponse is NOT Nothing.", intTRACE_INDENT, 0, False, Nothing, True, False)
            End If

            ' ###################################################################################################################
            Dim lngR As Long = objFtpWebResponse.ContentLength
            objDataStream = objFtpWebResponse.GetResponseStream ()

            If objDataStream Is Nothing Then
                If Me.mobjDiagnostics IsNot Nothing Then
                    If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "objDataStream is Nothing!", intTRACE_INDENT, 0, False, Nothing, True, False)
                End If
            Else
                If Me.mobjDiagnostics IsNot Nothing Then
                    If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "objDataStream is NOT Nothing.", intTRACE_INDENT, 0, False, Nothing, True, False)
                End If

                ' The reply body is read as text with the StreamReader's default encoding.
                objStreamReader = New StreamReader (objDataStream)

                If objStreamReader Is Nothing Then
                    If Me.mobjDiagnostics IsNot Nothing Then
                        If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "objStreamReader is Nothing!", intTRACE_INDENT, 0, False, Nothing, True, False)
                    End If
                Else
                    If Me.mobjDiagnostics IsNot Nothing Then
                        If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "objStreamReader is NOT Nothing.", intTRACE_INDENT, 0, False, Nothing, True, False)
                    End If
                    ' Success needs only that the stream and reader exist; an empty body still
                    ' returns True with an empty string.
                    strStringResponse = objStreamReader.ReadToEnd ()

                    ' Set the boolean result to True
                    blnResult = True
                End If
            End If

        End If

ProcExit:
        On Error Resume Next
        ' Close the Ftp Web Response object
        If objFtpWebResponse IsNot Nothing Then
            objFtpWebResponse.Close ()
            objFtpWebResponse = Nothing
        End If

        ' Close the Data Stream object
        If objDataStream IsNot Nothing Then
            objDataStream.Close ()
            objDataStream = Nothing
        End If

        ' Close the Stream Reader object
        If objStreamReader IsNot Nothing Then
            objStreamReader.Close ()
            objStreamReader = Nothing
        End If

        ' On failure the output string is reset to empty, so callers never receive partial text
        ' alongside False.
        If Not blnResult Then
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "FAILED to obtain a String Response!", intTRACE_INDENT, 0, False, Nothing, True, False)
            End If
            strStringResponse = String.Empty
        Else
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "SUCCESSFULLY obtained a String Response -> (strStringResponse='" & strStringResponse & "')", intTRACE_INDENT, 0, False, Nothing, True, False)
            End If
        End If
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Returning " & blnResult.ToString & " -> (strStringResponse='" & strStringResponse & "')", intTRACE_INDENT, 0, False, Nothing, True, False)
                Me.mobjDiagnostics.AddTraceExit (System.Reflection.MethodBase.GetCurrentMethod, intTRACE_INDENT, Nothing)
            End If
        End If

        GetStringResponse = blnResult
        Exit Function

        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem (System.Reflection.MethodBase.GetCurrentMethod, "Error " & lngErrNumber & ": '" & strErrDescription, 0, 0, False, Nothing, True, False)
        End If
        GoTo ProcExit

    End Function

#End Region

#Region "Member Variables"

    ''' <summary>
    ''' Optional trace sink; when Nothing, no trace lines are written and the FTP work is
    ''' unaffected.
    ''' </summary>
    Private mobjDiagnostics As CDiag = Nothing
    ''' <summary>
    ''' Required before Host, Username or Password are read, since each of those getters translates
    ''' through it.
    ''' </summary>
    Private mobjRunSettings As CRunSettings = Nothing
    ''' <summary>
    ''' Written by GetDirectory with the directory part it built.
    ''' </summary>
    Private mstrLastDirectory As String = ""
    ''' <summary>
    ''' Starts at the server root "/". The setter keeps a leading slash and the getter adds a
    ''' trailing one, so bare file names can be appended directly.
    ''' </summary>
    Private mstrCurrentDirectory As String = "/"
    ''' <summary>
    ''' Host and the two credential fields below hold values untranslated, exactly as given to the
    ''' constructors or setters; translation happens on each read.
    ''' </summary>
    Private mstrHost As String
    Private mstrPassword As String
    Private mstrUsername As String

#End Region

    ''' <summary>
    ''' Raised after a successful FtpLogOn or FtpGoToFolder, never on failure. Handlers run
    ''' synchronously inside those calls, before the listing response is closed and before the
    ''' method returns.
    ''' </summary>
    Public Event ConnectionStatusChanged()

End Class
