Option Explicit On

Imports System.IO

Namespace Global.FOXLanguage

    ''' <summary>
    ''' The language engine: Lang("KEY") gives the text of a key in the current language. Each
    ''' language is a plain text file "Languages\&lt;Name&gt;.lang" beside the program, one
    ''' "KEY=Text" line per key (";" starts a comment, "\n" is a line break). A key the file lacks
    ''' comes back as the key itself, so a missing text shows where it is used. Testing marks every
    ''' text (to find texts that bypass the engine); TestingNumbered also shows each key's line.
    ''' </summary>
    Public Class CLang
        Implements IDisposable

        ''' <summary>A language was loaded: the main form shows its texts (frmMain.ApplyLang).</summary>
        Public Event LanguageChanged()

        Public Const DEFAULT_LANGUAGE As String = "English"
        Public Const LANGUAGE_FOLDER As String = "Languages"
        Public Const LANGUAGE_FILE_EXTENSION As String = ".lang"

        Private mobjDiag As CDiag
        Private mstrCurrentLanguage As String = String.Empty
        Private mstrFolder As String
        Private ReadOnly mobjTexts As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly mobjFirstTexts As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly mobjLineNumbers As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly mobjLanguageDefs As New List(Of CLanguageDef)
        Private mblnTesting As Boolean
        Private mblnTestingNumbered As Boolean

        Public Sub New()
            Me.New(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, LANGUAGE_FOLDER))
        End Sub

        ''' <summary>strFolder: the folder of the language files.</summary>
        Public Sub New(ByVal strFolder As String)
            mstrFolder = strFolder
            ReadLanguageDefs()
            SetLanguage(DEFAULT_LANGUAGE, True)
        End Sub

        Public Property Diag As CDiag
            Get
                Return mobjDiag
            End Get
            Set(value As CDiag)
                mobjDiag = value
            End Set
        End Property

        Public ReadOnly Property CurrentLanguage As String
            Get
                Return mstrCurrentLanguage
            End Get
        End Property

        ''' <summary>The languages there are files for.</summary>
        Public ReadOnly Property LanguageDefs As List(Of CLanguageDef)
            Get
                Return mobjLanguageDefs
            End Get
        End Property

        Public Property Testing As Boolean
            Get
                Return mblnTesting
            End Get
            Set(value As Boolean)
                mblnTesting = value
            End Set
        End Property

        Public Property TestingNumbered As Boolean
            Get
                Return mblnTestingNumbered
            End Get
            Set(value As Boolean)
                mblnTestingNumbered = value
            End Set
        End Property

        ''' <summary>
        ''' Loads the file of strLanguage (when it is another language, or blnReload). Returns False
        ''' and keeps the current texts when there is no such file.
        ''' </summary>
        Public Function SetLanguage(ByVal strLanguage As String, ByVal blnReload As Boolean) As Boolean
            If String.IsNullOrEmpty(strLanguage) Then strLanguage = DEFAULT_LANGUAGE
            If Not blnReload AndAlso String.Equals(strLanguage, mstrCurrentLanguage, StringComparison.OrdinalIgnoreCase) Then Return True

            Dim strFile As String = Path.Combine(mstrFolder, strLanguage & LANGUAGE_FILE_EXTENSION)
            If Not File.Exists(strFile) Then
                If mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "No language file '" & strFile & "'", 0, 0, True)
                Return False
            End If

            mobjTexts.Clear()
            mobjLineNumbers.Clear()
            Dim intLine As Integer = 0
            For Each strLine As String In File.ReadAllLines(strFile, System.Text.Encoding.UTF8)
                intLine += 1
                Dim strTrimmed As String = strLine.Trim()
                If strTrimmed.Length = 0 OrElse strTrimmed.StartsWith(";") Then Continue For
                Dim intEquals As Integer = strTrimmed.IndexOf("="c)
                If intEquals <= 0 Then Continue For
                Dim strKey As String = strTrimmed.Substring(0, intEquals).Trim()
                mobjTexts(strKey) = strTrimmed.Substring(intEquals + 1).Trim().Replace("\n", vbCrLf)
                mobjLineNumbers(strKey) = intLine
            Next
            mstrCurrentLanguage = strLanguage
            If mobjFirstTexts.Count = 0 AndAlso String.Equals(strLanguage, DEFAULT_LANGUAGE, StringComparison.OrdinalIgnoreCase) Then
                For Each objPair As KeyValuePair(Of String, String) In mobjTexts
                    mobjFirstTexts(objPair.Key) = objPair.Value
                Next
            End If
            RaiseEvent LanguageChanged()
            Return True
        End Function

        ''' <summary>
        ''' The text of strKey in the current language (genmLanguage.First: in the first language,
        ''' English, whatever the current one is).
        ''' </summary>
        Public Function Lang(ByVal strKey As String, Optional ByVal venmLanguage As genmLanguage = genmLanguage.Current) As String
            Dim strText As String = Nothing
            If strKey Is Nothing Then Return String.Empty
            Dim objTexts As Dictionary(Of String, String) = If(venmLanguage = genmLanguage.First, mobjFirstTexts, mobjTexts)
            If Not objTexts.TryGetValue(strKey, strText) Then strText = strKey
            If mblnTestingNumbered Then
                Dim intLine As Integer = 0
                mobjLineNumbers.TryGetValue(strKey, intLine)
                strText = "#" & intLine & " " & strText
            End If
            If mblnTesting Then strText = "[" & strText & "]"
            Return strText
        End Function

        Private Sub ReadLanguageDefs()
            mobjLanguageDefs.Clear()
            If Not Directory.Exists(mstrFolder) Then Exit Sub
            For Each strFile As String In Directory.GetFiles(mstrFolder, "*" & LANGUAGE_FILE_EXTENSION)
                mobjLanguageDefs.Add(New CLanguageDef(Path.GetFileNameWithoutExtension(strFile), genmFeatureID.Unknown))
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            mobjTexts.Clear()
            mobjLanguageDefs.Clear()
        End Sub

    End Class

    ''' <summary>FOXLanguage.CLanguage: the language engine the main form creates.</summary>
    Public Class CLanguage
        Inherits CLang

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal strFolder As String)
            MyBase.New(strFolder)
        End Sub

    End Class

    ''' <summary>
    ''' One language there is a file for. A language tied to a licence feature is enabled by the
    ''' edition; one with FeatureID Unknown (English) is always on.
    ''' </summary>
    Public Class CLanguageDef

        Private ReadOnly mstrName As String
        Private ReadOnly mvenmLangFeatureID As genmFeatureID
        Private mblnEnabled As Boolean = True

        Public Sub New(ByVal strName As String, ByVal venmLangFeatureID As genmFeatureID)
            mstrName = strName
            mvenmLangFeatureID = venmLangFeatureID
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return mstrName
            End Get
        End Property

        Public ReadOnly Property LangFeatureID As genmFeatureID
            Get
                Return mvenmLangFeatureID
            End Get
        End Property

        Public Property Enabled As Boolean
            Get
                Return mblnEnabled
            End Get
            Set(value As Boolean)
                mblnEnabled = value
            End Set
        End Property

    End Class

End Namespace
