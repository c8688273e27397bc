Imports EvlaRo
Imports GalvoTra

''' <summary>
''' Finds the Internet Explorer browser object, and its document, that owns an IE window
''' (the "Internet Explorer_Server" page window, or the frame windows above it). Shared by the
''' CBrowsers collection and each of its CBrowser objects.
''' </summary>
Public Class CInternetExplorer

    Private mobjDiagnostics As CDiag

    Public Property Diagnostics() As CDiag
        Get
            Return mobjDiagnostics
        End Get
        Set(ByVal value As CDiag)
            mobjDiagnostics = value
        End Set
    End Property

    ''' <summary>
    ''' Fills the browser (as InternetExplorer, WebBrowser and WebBrowser_V1) and its current
    ''' HTML document for the window hwndIEServer. Returns False, leaving the outputs Nothing, when
    ''' no browser owns the window. objHTMLDoc stays Nothing when the browser shows no HTML page.
    ''' </summary>
    Public Function GetSHDocVwBrowserFromHandle(ByVal hwndIEServer As IntPtr,
                                                ByRef objIE As SHDocVw.InternetExplorer,
                                                ByRef objWebBrowser As SHDocVw.WebBrowser,
                                                ByRef objWebBrowserV1 As SHDocVw.WebBrowser_V1,
                                                Optional ByRef objHTMLDoc As mshtml.HTMLDocument = Nothing) As Boolean

        Dim objBrowser As SHDocVw.InternetExplorer

        Try
            objIE = Nothing
            objWebBrowser = Nothing
            objWebBrowserV1 = Nothing
            objHTMLDoc = Nothing

            If hwndIEServer = IntPtr.Zero Then
                Return False
            End If

            ' The window's own browser object (on Windows: WM_HTML_GETOBJECT on the window, then
            ' the document's service provider).
            objBrowser = SHDocVw.InternetExplorer.FromWindowHandle(hwndIEServer)
            If objBrowser Is Nothing Then
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "No browser object for window (" & Hex(hwndIEServer.ToInt64) & ") -> Return False", 1)
                End If
                Return False
            End If

            objIE = objBrowser
            objWebBrowser = objBrowser
            objWebBrowserV1 = objBrowser
            objHTMLDoc = TryCast(objBrowser.Document, mshtml.HTMLDocument)
            Return True

        Catch ex As Exception
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = [" & ex.ToString & "]", 1, 0, True)
            End If
            Return False
        End Try

    End Function

End Class
