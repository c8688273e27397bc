' Holds the descriptive data for one file or folder and turns it into display strings. Callers
' fill it through property setters and the Set* methods: path and name parts, one FileAttributes
' value, version parts, three timestamps and a byte count. Readers then get formatted text back.
' The date and time properties format the stored Date values with fixed patterns. The Is* flags
' test bits of the stored attributes. The size properties divide the byte count by powers of 1024
' and return blank text whenever IsFolder is True at the moment of reading. Drive and DriveClean
' are derived from FullPath, ParentFolderName from ParentFolderPath, and FileExtClean is refreshed
' only when FileExt is assigned.
Option Strict On
Imports System.DirectoryServices
Imports FTCollection
Imports MiraRex
Imports EvlaRo
Imports FTEncryption
Imports GalvoTra
Imports FTTimer
Imports System.IO
Imports System.Runtime.InteropServices

<ComClass()>
Public Class CFileFolderItem

    ''' <summary>
    ''' Divisor used only by SizeInKBs; the MB, GB and TB properties repeat the literal 1024
    ''' instead.
    ''' </summary>
    Private Const mintKBYTES As Integer = 1024

    ''' <summary>
    ''' In .NET custom formats "/" and ":" are replaced by the current culture's date and time
    ''' separators, so the output is not always slash- and colon-delimited.
    ''' </summary>
    Private Const mintFORMATSTRING_DATEONLY As String = "MM/dd/yyyy"
    Private Const mintFORMATSTRING_TIMEONLY As String = "HH:mm:ss"
    Private Const mintFORMATSTRING_DATETIME As String = "MM/dd/yyyy HH:mm:ss"
    Private mdatAccessedDateTime As Date
    Private mdatCreateDateTime As Date
    Private mstrComments As String
    Private mstrCompanyName As String
    ''' <summary>
    ''' Single source for every Is* flag except IsReadOnly; it is written only through the
    ''' FileAttributes property.
    ''' </summary>
    Private mtFileAttributes As FileAttributes
    Private mstrFileDescription As String
    Private mblnFileExists As Boolean
    Private mstrFileExt As String
    ''' <summary>
    ''' Derived copy of mstrFileExt with every "." removed; it stays in step only while the
    ''' extension is set through the FileExt property.
    ''' </summary>
    Private mstrFileExtClean As String
    Private mstrFileNameOnly As String
    Private mstrFileVersion As String
    Private mstrFileVersionMajor As String
    Private mstrFileVersionMinor As String
    Private mstrFileVersionBuild As String
    Private mstrFileVersionPrivate As String
    ''' <summary>
    ''' Starts at 1 in the constructor and is otherwise only stored and returned.
    ''' </summary>
    Private mintFolderLevel As Integer
    Private mstrFullPath As String
    Private mblnIsFolder As Boolean
    ''' <summary>
    ''' Kept apart from mtFileAttributes, so it can disagree with the ReadOnly attribute bit.
    ''' </summary>
    Private mblnIsReadOnly As Boolean
    Private mdatModifiedDateTime As Date
    Private mstrName As String
    Private mstrOriginalFileName As String
    Private mstrParentFolderPath As String
    Private mstrProductName As String
    Private mstrProductVersion As String
    ''' <summary>
    ''' A Double, so the size getters can divide without integer truncation; SizeInBytes prints it
    ''' with Double.ToString.
    ''' </summary>
    Private mdblSizeInBytes As Double

    Public Sub SetAccessedDateTime(ByVal datAccessedDateTime As Date)
        mdatAccessedDateTime = datAccessedDateTime
    End Sub


    Public Sub SetCreateDateTime(ByVal datCreateDateTime As Date)
        mdatCreateDateTime = datCreateDateTime
    End Sub


    ''' <summary>
    ''' Stores the four parts and the dotted FileVersion only when every part is non-empty and not
    ''' all are "0"; otherwise all five fields are cleared, so readers never see a partial version.
    ''' </summary>
    Public Sub SetFileVersion(ByVal strFileMajorPart As String, ByVal strFileMinorPart As String, ByVal strFileBuildPart As String, ByVal strFilePrivatePart As String)
        Dim blnShowVersion As Boolean

        blnShowVersion = False
        ' One blank part is enough to suppress the version, e.g. "1","2","","4" leaves FileVersion
        ' as "".
        If strFileMajorPart = "" Or strFileMinorPart = "" Or strFileBuildPart = "" Or strFilePrivatePart = "" Then
            blnShowVersion = False
        ElseIf strFileMajorPart = "0" And strFileMinorPart = "0" And strFileBuildPart = "0" And strFilePrivatePart = "0" Then
            blnShowVersion = False
        Else
            blnShowVersion = True
        End If

        If blnShowVersion = False Then
            mstrFileVersionMajor = ""
            mstrFileVersionMinor = ""
            mstrFileVersionBuild = ""
            mstrFileVersionPrivate = ""

            mstrFileVersion = ""
        Else
            mstrFileVersionMajor = strFileMajorPart
            mstrFileVersionMinor = strFileMinorPart
            mstrFileVersionBuild = strFileBuildPart
            mstrFileVersionPrivate = strFilePrivatePart

            ' Example: "6","1","7601","17514" gives "6.1.7601.17514".
            mstrFileVersion = strFileMajorPart & "." & strFileMinorPart & "." & strFileBuildPart & "." & strFilePrivatePart
        End If
    End Sub


    Public Sub SetModifiedDateTime(ByVal datModifiedDateTime As Date)
        mdatModifiedDateTime = datModifiedDateTime
    End Sub


    Public Sub SetSizeInBytes(ByVal dblSizeInBytes As Double)
        mdblSizeInBytes = dblSizeInBytes
    End Sub


    ''' <summary>
    ''' Returns a folder's size as "", otherwise the size in kilobytes as text. By default it is
    ''' rounded to 4 decimals; with blnForceRoundUp any fraction bumps it to the next whole KB; with
    ''' blnShowCommas it is regrouped with separators. Size calls it with both options set.
    ''' </summary>
    Public Function SizeInKBs(Optional ByVal blnForceRoundUp As Boolean = False, Optional ByVal blnShowCommas As Boolean = False) As String
        Dim strRtn As String = String.Empty

        ' Folders skip the whole calculation and return the initial empty string.
        If IsFolder = True Then
        Else
            Dim strTempNumber As String = String.Empty
            Dim intDecimalPt As Integer = 0

            ' Example: 1500 bytes gives 1.46484375 KB in current-culture text.
            strTempNumber = (mdblSizeInBytes / mintKBYTES).ToString
            If blnForceRoundUp = False Then
                ' The string is parsed back with CDbl and rounded to 4 places, e.g. 1.46484375
                ' becomes 1.4648.
                strTempNumber = Math.Round(CDbl(strTempNumber), 4, MidpointRounding.AwayFromZero).ToString
            Else
                ' InStr is 1-based, so Left(..., intDecimalPt - 1) keeps exactly the integer
                ' digits. The separator is looked up in the current culture because
                ' Double.ToString above used that culture.
                intDecimalPt = InStr(strTempNumber, System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
                If intDecimalPt > 0 Then
                    strTempNumber = Left(strTempNumber, intDecimalPt - 1)

                    ' Example: "1.46484375" becomes "1" and then "2"; an exact multiple such as
                    ' 2048 bytes has no separator, stays "2" and is not bumped.
                    strTempNumber = CStr(CLng(strTempNumber) + 1)
                End If
            End If

            If blnShowCommas = True Then
                ' The "#" pattern drops a zero integer part and any trailing zero decimals, so 0
                ' formats as "" and 0.5 as ".5".
                strTempNumber = CDbl(strTempNumber).ToString("###,###,###,###,###,###,###,###,###.####")
            End If

            strRtn = strTempNumber
            ' Restores a visible zero: 0 bytes formatted with commas comes out "" and is returned
            ' as "0".
            If strRtn = "" Then
                strRtn = "0"
            End If
        End If

        Return strRtn
    End Function

#Region "Class Events"

    ''' <summary>
    ''' Puts every field in a known state. Dates become Date.MinValue, and mblnIsFolder is left at
    ''' its default False, so a new item counts as a file for the size properties.
    ''' </summary>
    Public Sub New()
        Try
            mdatAccessedDateTime = Nothing
            mdatCreateDateTime = Nothing
            mstrComments = String.Empty
            mstrCompanyName = String.Empty
            ' Normal shares no bit with Archive, Compressed, Encrypted, Hidden, ReparsePoint,
            ' SparseFile, System or Temporary, so every Is* flag reads False until FileAttributes
            ' is set.
            mtFileAttributes = System.IO.FileAttributes.Normal
            mstrFileDescription = String.Empty
            mblnFileExists = False
            mstrFileExt = String.Empty
            mstrFileExtClean = String.Empty
            mstrFileNameOnly = String.Empty
            mstrFileVersion = String.Empty
            mstrFileVersionMajor = String.Empty
            mstrFileVersionMinor = String.Empty
            mstrFileVersionBuild = String.Empty
            mstrFileVersionPrivate = String.Empty
            mintFolderLevel = 1
            mstrFullPath = String.Empty
            mblnIsReadOnly = False
            mstrName = String.Empty
            mdatModifiedDateTime = Nothing
            mstrOriginalFileName = String.Empty
            mstrParentFolderPath = String.Empty
            mstrProductName = String.Empty
            mstrProductVersion = String.Empty
            mdblSizeInBytes = 0
        Catch ex As System.Exception
            ' Leave the exception blank (it is intentional).
        End Try

    End Sub


#End Region    'Class Events

#Region "Class Properties"

    ''' <summary>
    ''' Uses .Date to drop the time part. An unset timestamp (Date.MinValue) yields 01/01/0001 in
    ''' the culture's separator.
    ''' </summary>
    Public ReadOnly Property AccessedDate() As String
        Get
            Dim strRtn As String
            strRtn = mdatAccessedDateTime.Date.ToString(mintFORMATSTRING_DATEONLY)
            Return strRtn
        End Get
    End Property

    Public ReadOnly Property AccessedDateTime() As String
        Get
            Return CStr(mdatAccessedDateTime.ToString(mintFORMATSTRING_DATETIME))
        End Get
    End Property

    Public ReadOnly Property AccessedTime() As String
        Get
            Dim strRtn As String
            strRtn = mdatAccessedDateTime.ToString(mintFORMATSTRING_TIMEONLY)
            Return strRtn
        End Get
    End Property

    Public Property Comments() As String
        Get
            Dim strRtn As String = mstrComments
            Return strRtn
        End Get
#If Not CLS_COMPLIANT Then
        Set(ByVal Value As String)
#Else
        Set(ByVal Value As String)
#End If
            mstrComments = Value
        End Set
    End Property

    Public Property CompanyName() As String
        Get
            Return mstrCompanyName
        End Get
#If Not CLS_COMPLIANT Then
        Set(ByVal Value As String)
#Else
        Set(ByVal Value As String)
#End If
            mstrCompanyName = Value
        End Set
    End Property

    Public ReadOnly Property CreateDate() As String
        Get
            Dim strRtn As String
            strRtn = mdatCreateDateTime.Date.ToString(mintFORMATSTRING_DATEONLY)
            Return strRtn
        End Get
    End Property

    Public ReadOnly Property CreateDateTime() As String
        Get
            Return CStr(mdatCreateDateTime.ToString(mintFORMATSTRING_DATETIME))
        End Get
    End Property

    Public ReadOnly Property CreateTime() As String
        Get
            Dim strRtn As String
            strRtn = mdatCreateDateTime.ToString(mintFORMATSTRING_TIMEONLY)
            Return strRtn
        End Get
    End Property

    ''' <summary>
    ''' Write-only; the value can be read back only through the individual Is* flag properties.
    ''' </summary>
    Public WriteOnly Property FileAttributes() As FileAttributes
        Set(ByVal Value As FileAttributes)
            mtFileAttributes = Value
        End Set
    End Property

    Public Property FileDescription() As String
        Get
            Return mstrFileDescription
        End Get
#If Not CLS_COMPLIANT Then
        Set(ByVal Value As String)
#Else
        Set(ByVal Value As String)
#End If
            mstrFileDescription = Value
        End Set
    End Property

    Public ReadOnly Property Drive() As String
        Get
            Dim strRtn As String = String.Empty

            ' A path shorter than three characters, or one that is neither drive-rooted nor UNC,
            ' yields "".
            If mstrFullPath.Length > 2 AndAlso mstrFullPath.Substring(1, 2) = ":\" Then
                ' Example: "C:\Temp\a.txt" has ":\" at index 1, so Substring(0, 3) returns "C:\".
                strRtn = mstrFullPath.Substring(0, mstrFullPath.IndexOf(":\") + 2)
            ElseIf mstrFullPath.Length > 1 AndAlso mstrFullPath.Substring(0, 2) = "\\" Then
                strRtn = String.Empty
            End If

            Return strRtn
        End Get
    End Property 'Drive

    Public ReadOnly Property DriveClean() As String
        Get
            Dim strRtn As String = String.Empty

            If mstrFullPath.Length > 2 AndAlso mstrFullPath.Substring(1, 2) = ":\" Then
                ' Same test as Drive, but returns only the drive letter, e.g. "C" for
                ' "C:\Temp\a.txt".
                strRtn = mstrFullPath.Substring(0, 1)
            ElseIf mstrFullPath.Length > 1 AndAlso mstrFullPath.Substring(0, 2) = "\\" Then
                strRtn = String.Empty
            End If

            Return strRtn
        End Get
    End Property 'DriveClean



    Public Property FileExists() As Boolean
        Get
            Return mblnFileExists
        End Get
#If Not CLS_COMPLIANT Then
        Set(ByVal Value As Boolean)
#Else
        Set(ByVal Value As Boolean)
#End If
            mblnFileExists = Value
        End Set
    End Property 'FileExists

    Public Property FileExt() As String
        Get
            Return mstrFileExt
        End Get
#If Not CLS_COMPLIANT Then
        Set(ByVal Value As String)
#Else
        Set(ByVal Value As String)
#End If
            mstrFileExt = Value
            ' Removes every dot, not just a leading one, e.g. ".txt" becomes "txt" and ".tar.gz"
            ' becomes "targz".
            mstrFileExtClean = Value.Replace(".", "")
        End Set
    End Property 'FileExt

    ''' <summary>
    ''' No setter of its own; it changes only as a side effect of assigning FileExt.
    ''' </summary>
    Public ReadOnly Property FileExtClean() As String
        Get
            Return mstrFileExtClean
        End Get
    End Property

    Public Property FileNameOnly() As String
        Get
            Return mstrFileNameOnly
        End Get
#If Not CLS_COMPLIANT Then
        Set(ByVal Value As String)
#Else
        Set(ByVal Value As String)
#End If
            mstrFileNameOnly = Value
        End Set
    End Property 'FileNameOnly


    Public Property FolderLevel() As Integer
        Get
            Return mintFolderLevel
        End Get
#If Not CLS_COMPLIANT Then
        Set(ByVal Value As Integer)
#Else
        Set(ByVal Value As Integer)
#End If
            mintFolderLevel = Value
        End Set
    End Property 'FolderLevel


    Public Property FullPath() As String
        Get
            Return mstrFullPath
        End Get
#If Not CLS_COMPLIANT Then
        Set(ByVal Value As String)
#Else
        Set(ByVal Value As String)
#End If
            mstrFullPath = Value
        End Set
    End Property 'FullPath

    Public ReadOnly Property FileVersion() As String
        Get
            Return mstrFileVersion
        End Get
    End Property

    Public ReadOnly Property FileVersionBuild() As String
        Get
            Return mstrFileVersionBuild
        End Get
    End Property

    Public ReadOnly Property FileVersionMajor() As String
        Get
            Return mstrFileVersionMajor
        End Get
    End Property

    Public ReadOnly Property FileVersionMinor() As String
        Get
            Return mstrFileVersionMinor
        End Get
    End Property


    Public ReadOnly Property FileVersionPrivate() As String
        Get
            Return mstrFileVersionPrivate
        End Get
    End Property

    ''' <summary>
    ''' Each Is* property masks mtFileAttributes with one flag and reports whether that bit is set,
    ''' e.g. Archive Or Hidden makes both IsArchived and IsHidden True.
    ''' </summary>
    Public ReadOnly Property IsArchived() As Boolean
        Get
            Dim blnRtn As Boolean = False

            If (mtFileAttributes And System.IO.FileAttributes.Archive) <> 0 Then
                blnRtn = True
            End If

            Return blnRtn
        End Get
    End Property 'IsArchived

    Public ReadOnly Property IsCompressed() As Boolean
        Get
            Dim blnRtn As Boolean = False

            If (mtFileAttributes And System.IO.FileAttributes.Compressed) <> 0 Then
                blnRtn = True
            End If

            Return blnRtn
        End Get
    End Property 'IsCompressed

    Public ReadOnly Property IsEncrypted() As Boolean
        Get
            Dim blnRtn As Boolean = False

            If (mtFileAttributes And System.IO.FileAttributes.Encrypted) <> 0 Then
                blnRtn = True
            End If

            Return blnRtn
        End Get
    End Property 'IsEncrypted

    Public Property IsFolder() As Boolean
        Get
            Return mblnIsFolder
        End Get
#If Not CLS_COMPLIANT Then
        Set(ByVal Value As Boolean)
#Else
        Set(ByVal Value As Boolean)
#End If
            mblnIsFolder = Value
        End Set
    End Property 'IsFolder

    Public ReadOnly Property IsHidden() As Boolean
        Get
            Dim blnRtn As Boolean = False

            If (mtFileAttributes And System.IO.FileAttributes.Hidden) <> 0 Then
                blnRtn = True
            End If

            Return blnRtn
        End Get
    End Property 'IsHidden

    ''' <summary>
    ''' Plain stored flag; setting FileAttributes does not change it.
    ''' </summary>
    Public Property IsReadOnly() As Boolean
        Get
            Return mblnIsReadOnly
        End Get
#If Not CLS_COMPLIANT Then
        Set(ByVal blnIsReadOnly As Boolean)
#Else
        Set(ByVal blnIsReadOnly As Boolean)
#End If
            mblnIsReadOnly = blnIsReadOnly
        End Set
    End Property 'IsReadOnly

    Public ReadOnly Property IsReparsePoint() As Boolean
        Get
            Dim blnRtn As Boolean = False

            If (mtFileAttributes And System.IO.FileAttributes.ReparsePoint) <> 0 Then
                blnRtn = True
            End If

            Return blnRtn
        End Get
    End Property 'IsReparsePoint


    Public ReadOnly Property IsSparse() As Boolean
        Get
            Dim blnRtn As Boolean = False

            If (mtFileAttributes And System.IO.FileAttributes.SparseFile) <> 0 Then
                blnRtn = True
            End If

            Return blnRtn
        End Get
    End Property 'IsSparse

    Public ReadOnly Property IsSystem() As Boolean
        Get
            Dim blnRtn As Boolean = False

            If (mtFileAttributes And System.IO.FileAttributes.System) <> 0 Then
                blnRtn = True
            End If

            Return blnRtn
        End Get
    End Property 'IsSystem

    Public ReadOnly Property IsTemp() As Boolean
        Get
            Dim blnRtn As Boolean = False

            If (mtFileAttributes And System.IO.FileAttributes.Temporary) <> 0 Then
                blnRtn = True
            End If

            Return blnRtn
        End Get
    End Property 'IsTemp


    Public ReadOnly Property ModifiedDate() As String
        Get
            Dim strRtn As String
            Dim datModified As Date
            ' Truncates to midnight before formatting, so the result has no time component.
            datModified = mdatModifiedDateTime.Date
            strRtn = datModified.ToString(mintFORMATSTRING_DATEONLY)
            Return strRtn
        End Get
    End Property

    Public ReadOnly Property ModifiedDateTime() As String
        Get
            Return CStr(mdatModifiedDateTime.ToString(mintFORMATSTRING_DATETIME))
        End Get
    End Property

    Public ReadOnly Property ModifiedTime() As String
        Get
            Dim strRtn As String
            strRtn = mdatModifiedDateTime.ToString(mintFORMATSTRING_TIMEONLY)
            Return strRtn
        End Get
    End Property


    Public Property Name() As String
        Get
            Return mstrName
        End Get
#If Not CLS_COMPLIANT Then
        Set(ByVal sName As String)
#Else
        Set(ByVal sName As String)
#End If
            mstrName = sName
        End Set
    End Property 'Name


    Public Property OriginalFileName() As String
        Get
            Return mstrOriginalFileName
        End Get
#If Not CLS_COMPLIANT Then
        Set(ByVal Value As String)
#Else
        Set(ByVal Value As String)
#End If
            mstrOriginalFileName = Value
        End Set
    End Property 'OriginalFileName

    ''' <summary>
    ''' Returns the last segment of ParentFolderPath, ignoring trailing backslashes.
    ''' </summary>
    Public ReadOnly Property ParentFolderName() As String
        Get
            Dim strRtn As String
            Dim strTemp As String
            Dim intLen As Integer
            Dim intPos As Integer

            strTemp = mstrParentFolderPath.TrimEnd("\"c)
            intLen = strTemp.Length
            ' Example: "C:\Data\Reports\" is trimmed to "C:\Data\Reports", the last "\" sits at
            ' index 7 and "Reports" is returned. A path with no "\" gives -1 here, so the whole
            ' string is returned.
            intPos = strTemp.LastIndexOf("\", intLen - 1)
            strRtn = strTemp.Substring(intPos + 1)
            strRtn = strRtn.Replace("\", "")

            Return strRtn
        End Get
    End Property


    Public Property ParentFolderPath() As String
        Get
            Return mstrParentFolderPath
        End Get
#If Not CLS_COMPLIANT Then
        Set(ByVal Value As String)
#Else
        Set(ByVal Value As String)
#End If
            mstrParentFolderPath = Value
        End Set
    End Property

    Public Property ProductName() As String
        Get
            Return mstrProductName
        End Get
#If Not CLS_COMPLIANT Then
        Set(ByVal Value As String)
#Else
        Set(ByVal Value As String)
#End If
            mstrProductName = Value
        End Set
    End Property

    Public Property ProductVersion() As String
        Get
            Return mstrProductVersion
        End Get
#If Not CLS_COMPLIANT Then
        Set(ByVal Value As String)
#Else
        Set(ByVal Value As String)
#End If
            mstrProductVersion = Value
        End Set
    End Property

    ''' <summary>
    ''' Display size rounded up to whole KB with separators plus " KB", e.g. 1500 bytes gives "2
    ''' KB". For a folder SizeInKBs returns "", so no suffix is added and the result stays "".
    ''' </summary>
    Public ReadOnly Property Size() As String
        Get
            Dim strRtn As String = String.Empty

            strRtn = SizeInKBs(True, True)

            If strRtn <> "" Then
                strRtn = strRtn & " KB"
            End If

            Return strRtn
        End Get
    End Property 'Size

    Public ReadOnly Property SizeInBytes() As String
        Get
            Dim strRtn As String

            If IsFolder = True Then
                strRtn = ""
            Else
                ' Raw byte count, e.g. 1500 gives "1500" with no grouping or unit.
                strRtn = mdblSizeInBytes.ToString
            End If

            Return strRtn
        End Get
    End Property 'SizeInBytes

    Public ReadOnly Property SizeInGBs() As String
        Get
            Dim strRtn As String

            If IsFolder = True Then
                strRtn = ""
            Else
                ' Divides by 1024 three times and converts to Single before rounding to 4 places,
                ' so only about seven significant digits survive; 1610612736 bytes gives "1.5".
                strRtn = Math.Round(CSng(mdblSizeInBytes / 1024 / 1024 / 1024), 4, MidpointRounding.AwayFromZero).ToString
            End If

            Return strRtn
        End Get
    End Property 'SizeInGBs

    Public ReadOnly Property SizeInMBs() As String
        Get
            Dim strRtn As String

            If IsFolder = True Then
                strRtn = ""
            Else
                ' Example: 1572864 bytes / 1024 / 1024 gives "1.5".
                strRtn = Math.Round(CSng(mdblSizeInBytes / 1024 / 1024), 4, MidpointRounding.AwayFromZero).ToString
            End If

            Return strRtn
        End Get
    End Property 'SizeInMBs

    Public ReadOnly Property SizeinTBs() As String
        Get
            Dim strRtn As String

            If IsFolder = True Then
                strRtn = ""
            Else
                ' Example: 1099511627776 bytes gives "1". Smaller files round to "0" once the
                ' value is below 0.00005 TB.
                strRtn = Math.Round(CSng(mdblSizeInBytes / 1024 / 1024 / 1024 / 1024), 4, MidpointRounding.AwayFromZero).ToString
            End If

            Return strRtn
        End Get
    End Property 'SizeinTBs


#End Region 'Class Properties

End Class
