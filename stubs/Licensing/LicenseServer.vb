Option Strict On
Option Explicit On

''' <summary>
''' STAND-IN for the licence activation server that the main program asks to activate a product
''' key, check for a newer version and register published botflows. The server cannot be had (and
''' a licence server is not rebuilt): every request is refused with the reason a server gives
''' for an unknown key. The address the program would call comes from its own settings and is
''' only recorded here.
''' </summary>
Public Class CLicenseServer

    Public Const REFUSED_ERROR_NUMBER As Integer = 403
    Public Const REFUSED_TEXT As String = "The licence server refused the request: no valid licence is registered for this computer."

    Private ReadOnly mstrUrl As String

    Public Sub New(ByVal strUrl As String)
        mstrUrl = strUrl
    End Sub

    Public ReadOnly Property Url As String
        Get
            Return mstrUrl
        End Get
    End Property

    ''' <summary>Sends one command; always refused.</summary>
    Public Function Request(ByVal strCommand As String, ByVal objArgs As IDictionary(Of String, String), ByRef intErrorNumber As Integer, ByRef strErrorDescription As String) As Boolean
        intErrorNumber = REFUSED_ERROR_NUMBER
        strErrorDescription = REFUSED_TEXT
        Return False
    End Function

    ''' <summary>Sends one command whose answer would carry rows (lists, new IDs); always refused, no rows.</summary>
    Public Function Query(ByVal strCommand As String, ByVal objArgs As IDictionary(Of String, String), ByRef lstRows As List(Of IDictionary(Of String, String)),
                          ByRef intErrorNumber As Integer, ByRef strErrorDescription As String) As Boolean
        lstRows = New List(Of IDictionary(Of String, String))
        Return Request(strCommand, objArgs, intErrorNumber, strErrorDescription)
    End Function

End Class
