Option Strict On
Option Explicit On

Imports GalvoTra

''' <summary>
''' A constant (plain text) parameter of a formula function, beside CFormula and CFunction.
''' GetStringValue gives the text as the formula writes it: AddQuote doubles embedded quotes so the
''' text can stand inside a quoted literal, RemoveQuote takes a surrounding pair of quotes off
''' (and undoubles the quotes inside), and blnQuote wraps the result in double quotes.
''' </summary>
<ComClass()>
Public Class CString

    Private mstrValue As String = ""

    Public Sub New()
    End Sub

    Public Property Value() As String
        Get
            Return mstrValue
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            mstrValue = Value
        End Set
    End Property

    Public Function GetStringValue(Optional ByVal blnQuote As Boolean = False, Optional ByVal venmStringAction As genmStringAction = genmStringAction.NoAction) As String
        Dim strResult As String = mstrValue
        Const strQUOTE As String = """"

        Select Case venmStringAction
            Case genmStringAction.AddQuote
                strResult = strResult.Replace(strQUOTE, strQUOTE & strQUOTE)
            Case genmStringAction.RemoveQuote
                If strResult.Length >= 2 AndAlso strResult.StartsWith(strQUOTE) AndAlso strResult.EndsWith(strQUOTE) Then
                    strResult = strResult.Substring(1, strResult.Length - 2).Replace(strQUOTE & strQUOTE, strQUOTE)
                End If
        End Select

        If blnQuote Then strResult = strQUOTE & strResult & strQUOTE
        Return strResult
    End Function

End Class
