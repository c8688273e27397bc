' Builds a fixed catalogue of file types when constructed. New calls SetupFileTypes, which hands
' each enum value, display name and pattern string to AddFileType. AddFileType wraps them in a
' CFileType and stores it under CStr of the enum value. Lookups by position or by that key return
' Nothing when nothing matches. Copy can replace the list with copies of another collection's
' entries, or extend it with them. Diagnostics cannot be assigned until New returns, so errors
' while the list is first built go untraced.
Imports FTCollection

<ComClass()> _
Public Class CFileTypes
    Inherits CGeneric_Collection

    Dim mobjDiagnostics As EvlaRo.CDiag

    Public Overrides ReadOnly Property Count() As Integer
        Get
            Return MyBase.Count()
        End Get
    End Property
    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(ByVal Value As EvlaRo.CDiag)
            mobjDiagnostics = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing instead of raising when the position has no entry.
    ''' </summary>
    Default ReadOnly Property FileType(ByVal intPositionIndex As Integer) As CFileType
        Get
            If Me.ItemExists(intPositionIndex) Then
                FileType = CType(Me.ItemByIndex(intPositionIndex), CFileType)
            Else
                FileType = Nothing
            End If
            Exit Property
        End Get
    End Property
    ''' <summary>
    ''' strKey must be CStr of a genmFileType value, the form AddFileType used as the key; any other
    ''' string yields Nothing.
    ''' </summary>
    Default ReadOnly Property FileType(ByVal strKey As String) As CFileType
        Get

            If Me.ItemExists(strKey) Then
                FileType = CType(Me.ItemByKey(strKey), CFileType)
            Else
                FileType = Nothing
            End If
            Exit Property
        End Get
    End Property

    ReadOnly Property Item(ByVal intPositionIndex As Integer) As CFileType
        Get
            If Me.ItemExists(intPositionIndex) Then
                Item = CType(Me.ItemByIndex(intPositionIndex), CFileType)
            Else
                Item = Nothing
            End If
            Exit Property
        End Get
    End Property
    ReadOnly Property ItemByStrKey(ByVal strKey As String) As CFileType
        Get
            If Me.ItemExists(strKey) Then
                ItemByStrKey = CType(Me.ItemByKey(strKey), CFileType)
            Else
                ItemByStrKey = Nothing
            End If
            Exit Property
        End Get
    End Property

    ReadOnly Property ItemExistsByKey(ByVal strKey As String) As Boolean
        Get
            Return MyBase.ItemExists(strKey)
        End Get
    End Property
    ReadOnly Property ItemExistsByPosIndex(ByVal intPositionIndex As Integer) As Boolean
        Get
            Return MyBase.ItemExists(intPositionIndex)
        End Get
    End Property

    Public Sub New()
        Try
            SetupFileTypes()
        Catch Excep As Exception

        End Try
    End Sub

    Public Overrides Sub Clear()
        'Clear The Collectionn
        Try
            MyBase.Clear()
        Catch Excep As Exception

        End Try
    End Sub

    Public Sub Copy(ByRef objSourceObjects As CFileTypes, ByVal blnClearDestinationBefCopy As Boolean)
        'Purpose		:	Copies This object to another.
        On Error GoTo PROC_ERR

        Dim objDest As CFileType

        ' A Nothing source is checked before any clearing, so the current entries survive in that
        ' case.
        If objSourceObjects Is Nothing Then
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Incoming objSourceObjects (CFileTypes) is NOTHING -> Exit Funct")
            End If
            Exit Sub
        Else
            ' With False, the copies are appended after the entries already present.
            If blnClearDestinationBefCopy = True Then
                Clear()
            End If

            For Each objSource As CFileType In objSourceObjects
                ' Each source entry is copied into a new CFileType through CFileType.Copy rather
                ' than the source object itself being stored.
                objDest = New CFileType
                With objDest
                    .Copy(objSource)
                End With

                ' Added with no key argument, unlike AddFileType, which keys each entry by CStr of
                ' its enum value.
                Me.Add(objDest)
            Next objSource
        End If

PROC_EXIT:
        On Error Resume Next
        objDest = Nothing
        Exit Sub

PROC_ERR:
        ' Resume Next carries on after the failing statement, so one failed Add does not stop the
        ' rest of the loop.
        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), intErrNum, strErrDesc)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Wraps the three values in a new CFileType and stores it keyed by CStr(venmFileType), so a
    ''' later string lookup must use the same conversion of the enum.
    ''' </summary>
    Private Sub AddFileType(ByVal venmFileType As GalvoTra.genmFileType, ByVal strFileTypeName As String, ByVal strFileExtensions As String)
        On Error GoTo PROC_ERR

        Dim objFileType As New CFileType

        objFileType.FileType = venmFileType
        objFileType.FileTypeName = strFileTypeName
        objFileType.FileExtensions = strFileExtensions

        MyBase.Add(objFileType, CStr(venmFileType))

PROC_EXIT:
        On Error Resume Next
        Exit Sub
PROC_ERR:
        ' An error here, such as from Add, is traced and swallowed, so it never reaches
        ' SetupFileTypes, which goes on to the next entry.
        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), intErrNum, strErrDesc)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' The order of these calls sets the position order of the entries. Each call uses a different
    ''' enum value, which keeps every key unique. The last entry, genmCustom, has an empty pattern
    ''' string.
    ''' </summary>
    Private Sub SetupFileTypes()
        On Error GoTo PROC_ERR

        AddFileType(GalvoTra.genmFileType.genmAllFiles, "All Files  (*.*)", "*.*")
        AddFileType(GalvoTra.genmFileType.genmAccessFiles, "Access Files  (*.accdb, *.mdb)", "*.accdb;*.mdb")
        AddFileType(GalvoTra.genmFileType.genmCommaDelimitedFiles, "Comma-Delimited Text  (*.csv)", "*.csv")
        AddFileType(GalvoTra.genmFileType.genmExcelFiles, "Excel Files  (*.xlsx, *.xls)", "*.xlsx;*.xls")
        AddFileType(GalvoTra.genmFileType.genmPDFFiles, "PDF  (*.pdf)", "*.pdf")
        AddFileType(GalvoTra.genmFileType.genmPowerPointFiles, "Powerpoint Presentation  (*.ppt)", "*.ppt")
        AddFileType(GalvoTra.genmFileType.genmTextFiles, "Text Files  (*.txt)", "*.txt")
        AddFileType(GalvoTra.genmFileType.genmWordFiles, "Word Documents  (*.docx, *.doc)", "*.docx;*.doc")
        AddFileType(GalvoTra.genmFileType.genmZipFiles, "Zip Files  (*.zip, *.rar)", "*.zip;*.rar")
        'Picture Types
        AddFileType(GalvoTra.genmFileType.genmBMP, "Bitmap Files  (*.bmp)", "*.bmp")
        AddFileType(GalvoTra.genmFileType.genmJPEG, "JPEG  (*.jpg, *.jpeg)", "*.jpg;*.jpeg")
        AddFileType(GalvoTra.genmFileType.genmGIF, "GIF  (*.gif)", "*.gif")
        AddFileType(GalvoTra.genmFileType.genmTIFF, "TIFF  (*.tif, *.tiff)", "*.tif;*.tiff")
        AddFileType(GalvoTra.genmFileType.genmPNG, "PNG  (*.png)", "*.png")
        ' Joins the patterns of the five picture entries above into one semicolon-separated list.
        AddFileType(GalvoTra.genmFileType.genmAllPictures, "All Picture Files  (*.bmp, *.jpg, *.jpeg, *.gif, *.tif, *.tiff, *.png)", "*.bmp;*.jpg;*.jpeg;*.gif;*.tif;*.tiff;*.png")
        'Add 'Custom' FileType - The Catch-All...

        AddFileType(GalvoTra.genmFileType.genmCustom, "[Custom]", "")

PROC_EXIT:
        On Error Resume Next
        Exit Sub
PROC_ERR:
        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), intErrNum, strErrDesc)
        End If
        Resume Next
    End Sub

End Class
