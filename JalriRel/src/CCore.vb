Option Explicit On

''' <summary>
''' The core services one session shares: history log, application security, environment and
''' helper functions, constants and encryption. TranslateEntireString hands text to the token
''' engine the host registers in TokenEngine (the engine lives in a part above this one); with
''' no engine registered the text comes back unchanged.
''' </summary>
<ComClass()>
Public Class CCore

    Private mobjHistoryLogger As CHistoryLogger
    Private mobjAppSecurity As CAppSecurity
    Private mobjGeneric_Environment As CGeneric_Environment
    Private mobjGeneric_Helpers As CGeneric_Helpers
    Private mobjConstants As MiraRex.CConstants
    Private mobjEncryption As FTEncryption.CEncryption
    Private mstrAppFolderPath As String
    Private mobjTokenEngine As Object

    Public Sub New()
        mobjHistoryLogger = New CHistoryLogger
        mobjAppSecurity = New CAppSecurity
        mobjAppSecurity.Core = Me
        mobjGeneric_Environment = New CGeneric_Environment
        mobjGeneric_Helpers = New CGeneric_Helpers
        mobjConstants = New MiraRex.CConstants
        mobjEncryption = New FTEncryption.CEncryption
        ' The folder of the running program, without a trailing separator.
        mstrAppFolderPath = System.AppDomain.CurrentDomain.BaseDirectory.TrimEnd("\"c, "/"c)
    End Sub

#Region "Properties"
    Public ReadOnly Property HistoryLogger() As CHistoryLogger
        Get
            Return mobjHistoryLogger
        End Get
    End Property

    Public ReadOnly Property AppSecurity() As CAppSecurity
        Get
            Return mobjAppSecurity
        End Get
    End Property

    Public ReadOnly Property Generic_Environment() As CGeneric_Environment
        Get
            Return mobjGeneric_Environment
        End Get
    End Property

    Public ReadOnly Property Generic_Helpers() As CGeneric_Helpers
        Get
            Return mobjGeneric_Helpers
        End Get
    End Property

    Public ReadOnly Property Constants() As MiraRex.CConstants
        Get
            Return mobjConstants
        End Get
    End Property

    Public ReadOnly Property Encryption() As FTEncryption.CEncryption
        Get
            Return mobjEncryption
        End Get
    End Property

    ''' <summary>The program folder, without a trailing separator; the globals defaults append "\Trace.txt".</summary>
    Public Property AppFolderPath() As String
        Get
            Return mstrAppFolderPath
        End Get
        Set(ByVal Value As String)
            mstrAppFolderPath = Value
        End Set
    End Property

    ''' <summary>The token engine (an object with TranslateEntireString and TranslateNextTokenOnly).</summary>
    Public Property TokenEngine() As Object
        Get
            Return mobjTokenEngine
        End Get
        Set(ByVal Value As Object)
            mobjTokenEngine = Value
        End Set
    End Property
#End Region

#Region "Methods"
    Public Function TranslateEntireString(ByVal strStringToTranslate As String, Optional ByVal blnReplaceDoubleQuotes As Boolean = False) As String
        If mobjTokenEngine Is Nothing Then Return strStringToTranslate
        Return CStr(mobjTokenEngine.TranslateEntireString(strStringToTranslate, blnReplaceDoubleQuotes))
    End Function

    ''' <summary>
    ''' Finds the next token in the text and gives its raw text, its value and where it stands
    ''' (1-based start, length). False when there is none, or no token engine is registered.
    ''' </summary>
    Public Function TranslateNextTokenOnly(ByVal strStringToTranslate As String, ByRef strRawToken As String, ByRef strTokenValue As String, ByRef intTokenStartIndex As Integer, ByRef intTokenLength As Integer) As Boolean
        If mobjTokenEngine Is Nothing Then Return False
        Return CBool(mobjTokenEngine.TranslateNextTokenOnly(strStringToTranslate, strRawToken, strTokenValue, intTokenStartIndex, intTokenLength))
    End Function
#End Region

End Class
