' Decides whether a stored CBrowser wraps the same live browser as a given SHDocVw.WebBrowser,
' refreshes the Internet Explorer_Server handle kept on a CBrowser keyed by its Frame Tab handle,
' and runs a full refresh of the browser collection. IsSameWebBrowser tests reference identity
' first, then a fixed chain of window, location and host-application properties, and finally the
' loaded documents. RefindHwndIEServer either hands off to the full frame-tab/server update or
' polls for one tab's server window for up to three seconds. RefreshBrowserCollection calls four
' category refreshers in sequence. All three write their steps to the shared mobjDiagnostics
' tracer only when it exists and tracing is on, and each traps errors with a handler that logs
' them and resumes at the next statement instead of raising to the caller.
Option Strict Off
Option Explicit On

Imports FTTimer

Partial Public Class CBrowsers
    Inherits FTCollection.CGeneric_Collection

    ''' <summary>
    ''' ADDED v2.5.6.0
    ''' Compares the WebBrowser properties of objBrowser with those of objWebBrowser.
    ''' Returns a BOOLEAN that is True if the objBrowser.WebBrowser is taken to be objWebBrowser, and False if NOT.
    ''' </summary>
    Private Function IsSameWebBrowser(ByRef objBrowser As CBrowser, ByRef objWebBrowser As SHDocVw.WebBrowser) As Boolean

        ' Errors go to ErrorHandler, which traces them and resumes at the next statement, so a
        ' failing property read does not reach the caller; the two document probes further down
        ' switch to Resume Next for a while and then restore this routing.
        On Error GoTo ErrorHandler

        '---outputs---
        IsSameWebBrowser = False

        '---locals---
        Dim blnDoc1Accessible As Boolean
        ' The Accessible flags record whether reading each browser's Document succeeded at all.
        ' The IsNothing flags record whether the read returned Nothing, and they are forced True
        ' when the read failed.
        Dim blnDoc2Accessible As Boolean
        Dim blnDoc1IsNothing As Boolean
        Dim blnDoc2IsNothing As Boolean
        ' True only when both documents exist, are different objects, and their HTML first child
        ' nodes are the same object.
        Dim blnFirstChildSame As Boolean

        ' Err.Number and Err.Description are copied into these locals before any trace call, so
        ' the values written to the trace are the ones from the failing statement.
        Dim lngErrNum As Integer
        Dim strErrDesc As String

        ' The entry trace needs both a diagnostics object and tracing switched on. The same
        ' two-level guard wraps every trace call in this file, so a missing tracer never causes a
        ' null reference.
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then _
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), 0, GalvoTra.genmTraceLineColor.Black)
        End If

        ' A missing CBrowser, a CBrowser with no wrapped WebBrowser, or a missing candidate all
        ' yield False before anything is compared. OrElse short-circuits, so objBrowser.WebBrowser
        ' is read only once objBrowser is known to exist.
        If objBrowser Is Nothing OrElse objBrowser.WebBrowser Is Nothing OrElse objWebBrowser Is Nothing Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    ' The ElseIf chain traces only the first missing reference, in the same order
                    ' as the OrElse test above, so a call with both arguments Nothing logs only
                    ' the objBrowser message.
                    If objBrowser Is Nothing Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "objBrowser Is Nothing -> Abort -> Return False", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                    ElseIf objBrowser.WebBrowser Is Nothing Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "objBrowser.WebBrowser Is Nothing -> Abort -> Return False", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                    ElseIf objWebBrowser Is Nothing Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "objWebBrowser Is Nothing -> Abort -> Return False", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                    End If
                End If
            End If
            ' Jumping to ErrorExit rather than returning directly keeps the exit trace paired with
            ' the entry trace; the result stays False.
            GoTo ErrorExit
        End If

        ' Fast path: when both variables point to the same COM wrapper, the match is settled at
        ' once and none of the property or document reads below run.
        If objBrowser.WebBrowser Is objWebBrowser Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then _
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "objBrowser.WebBrowser IS objWebBrowser = True -> Return True", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
            End If
            ' True is set before the jump, so ErrorExit only writes the exit trace and returns.
            IsSameWebBrowser = True
            GoTo ErrorExit
        End If

        ' The references differ, so properties are compared in a fixed order: HWND, LocationURL,
        ' LocationName, Left, Top, Width, Height, FullScreen, AddressBar, Name, Path, FullName.
        ' Each test sits in the Else branch of the one before it, so the first mismatch ends the
        ' chain with the result still False. The documents are examined only after all twelve
        ' agree.
        With objBrowser.WebBrowser

            ' The window handle is checked first and is the cheapest test, so browsers in
            ' different host windows never reach the string and document reads. Hex only formats
            ' the trace text; for example, handle 6699 is logged as 1A2B.
            If .HWND <> objWebBrowser.HWND Then
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then _
                        mobjDiagnostics.AddTraceItem(
                            System.Reflection.MethodInfo.GetCurrentMethod(),
                            "objBrowser.WebBrowser.HWND(" & Hex(.HWND) & ") <> objWebBrowser.HWND(" & Hex(objWebBrowser.HWND) & ") -> Return False", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                End If
            Else
                If mobjDiagnostics IsNot Nothing Then
                    If mobjDiagnostics.IsTraceOn Then _
                        mobjDiagnostics.AddTraceItem(
                            System.Reflection.MethodInfo.GetCurrentMethod(),
                            "objBrowser.WebBrowser.HWND(" & Hex(.HWND) & ") = objWebBrowser.HWND", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                End If

                ' Browsers that share a host window can still be told apart by the address they
                ' show. Any difference in the URL text, including an empty string against a filled
                ' one, gives False here.
                If .LocationURL <> objWebBrowser.LocationURL Then
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then _
                            mobjDiagnostics.AddTraceItem(
                                System.Reflection.MethodInfo.GetCurrentMethod(),
                                "objBrowser.WebBrowser.LocationURL(" & .LocationURL & ") <> objWebBrowser.LocationURL(" & objWebBrowser.LocationURL & ") -> Return False", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                    End If
                Else
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then _
                            mobjDiagnostics.AddTraceItem(
                                System.Reflection.MethodInfo.GetCurrentMethod(),
                                "objBrowser.WebBrowser.LocationURL(" & .LocationURL & ") = objWebBrowser.LocationURL", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                    End If
                    ' LocationName, the title of the current page, must also agree before position
                    ' and size are considered.
                    If .LocationName <> objWebBrowser.LocationName Then
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then _
                                mobjDiagnostics.AddTraceItem(
                                    System.Reflection.MethodInfo.GetCurrentMethod(),
                                    "objBrowser.WebBrowser.LocationName(" & .LocationName & ") <> objWebBrowser.LocationName(" & objWebBrowser.LocationName & ") -> Return False", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                        End If
                    Else
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then _
                                mobjDiagnostics.AddTraceItem(
                                    System.Reflection.MethodInfo.GetCurrentMethod(),
                                    "objBrowser.WebBrowser.LocationName(" & .LocationName & ") = objWebBrowser.LocationName", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                        End If
                        ' Left, Top, Width and Height must all be equal, so two browsers in the
                        ' same host at the same address but laid out differently are not matched.
                        If .Left <> objWebBrowser.Left Then
                            If mobjDiagnostics IsNot Nothing Then
                                If mobjDiagnostics.IsTraceOn Then _
                                    mobjDiagnostics.AddTraceItem(
                                        System.Reflection.MethodInfo.GetCurrentMethod(),
                                        "objBrowser.WebBrowser.Left(" & .Left & ") <> objWebBrowser.Left(" & objWebBrowser.Left & ") -> Return False", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                            End If
                        Else
                            If mobjDiagnostics IsNot Nothing Then
                                If mobjDiagnostics.IsTraceOn Then _
                                    mobjDiagnostics.AddTraceItem(
                                        System.Reflection.MethodInfo.GetCurrentMethod(),
                                        "objBrowser.WebBrowser.Left(" & .Left & ") = objWebBrowser.Left", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                            End If
                            If .Top <> objWebBrowser.Top Then
                                If mobjDiagnostics IsNot Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then _
                                        mobjDiagnostics.AddTraceItem(
                                            System.Reflection.MethodInfo.GetCurrentMethod(),
                                            "objBrowser.WebBrowser.Top(" & .Top & ") <> objWebBrowser.Top(" & objWebBrowser.Top & ") -> Return False", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                End If
                            Else
                                If mobjDiagnostics IsNot Nothing Then
                                    If mobjDiagnostics.IsTraceOn Then _
                                        mobjDiagnostics.AddTraceItem(
                                            System.Reflection.MethodInfo.GetCurrentMethod(),
                                            "objBrowser.WebBrowser.Top(" & .Top & ") = objWebBrowser.Top", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                End If
                                ' Example: two browsers share HWND, URL, title, Left and Top, but
                                ' their Width values are 800 and 1024. The chain stops here, the
                                ' trace shows both widths, and False is returned without reading
                                ' the documents.
                                If .Width <> objWebBrowser.Width Then
                                    If mobjDiagnostics IsNot Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then _
                                            mobjDiagnostics.AddTraceItem(
                                                System.Reflection.MethodInfo.GetCurrentMethod(),
                                                "objBrowser.WebBrowser.Width(" & .Width & ") <> objWebBrowser.Width(" & objWebBrowser.Width & ") -> Return False", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                    End If
                                Else
                                    If mobjDiagnostics IsNot Nothing Then
                                        If mobjDiagnostics.IsTraceOn Then _
                                            mobjDiagnostics.AddTraceItem(
                                                System.Reflection.MethodInfo.GetCurrentMethod(),
                                                "objBrowser.WebBrowser.Width(" & .Width & ") = objWebBrowser.Width", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                    End If
                                    ' Height is the last geometry test; it works exactly like
                                    ' Width.
                                    If .Height <> objWebBrowser.Height Then
                                        If mobjDiagnostics IsNot Nothing Then
                                            If mobjDiagnostics.IsTraceOn Then _
                                                mobjDiagnostics.AddTraceItem(
                                                    System.Reflection.MethodInfo.GetCurrentMethod(),
                                                    "objBrowser.WebBrowser.Height(" & .Height & ") <> objWebBrowser.Height(" & objWebBrowser.Height & ") -> Return False", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                        End If
                                    Else
                                        If mobjDiagnostics IsNot Nothing Then
                                            If mobjDiagnostics.IsTraceOn Then _
                                                mobjDiagnostics.AddTraceItem(
                                                    System.Reflection.MethodInfo.GetCurrentMethod(),
                                                    "objBrowser.WebBrowser.Height(" & .Height & ") = objWebBrowser.Height", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                        End If
                                        ' FullScreen and AddressBar are Boolean states. Joining
                                        ' them into the trace text prints True or False, which
                                        ' shows which flag differed.
                                        If .FullScreen <> objWebBrowser.FullScreen Then
                                            If mobjDiagnostics IsNot Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then _
                                                    mobjDiagnostics.AddTraceItem(
                                                        System.Reflection.MethodInfo.GetCurrentMethod(),
                                                        "objBrowser.WebBrowser.FullScreen(" & .FullScreen & ") <> objWebBrowser.FullScreen(" & objWebBrowser.FullScreen & ") -> Return False", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                            End If
                                        Else
                                            If mobjDiagnostics IsNot Nothing Then
                                                If mobjDiagnostics.IsTraceOn Then _
                                                    mobjDiagnostics.AddTraceItem(
                                                        System.Reflection.MethodInfo.GetCurrentMethod(),
                                                        "objBrowser.WebBrowser.FullScreen(" & .FullScreen & ") = objWebBrowser.FullScreen", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                            End If
                                            ' AddressBar is compared only after FullScreen agrees,
                                            ' keeping the one-mismatch-ends-the-chain pattern.
                                            If .AddressBar <> objWebBrowser.AddressBar Then
                                                If mobjDiagnostics IsNot Nothing Then
                                                    If mobjDiagnostics.IsTraceOn Then _
                                                        mobjDiagnostics.AddTraceItem(
                                                            System.Reflection.MethodInfo.GetCurrentMethod(),
                                                            "objBrowser.WebBrowser.AddressBar(" & .AddressBar & ") <> objWebBrowser.AddressBar(" & objWebBrowser.AddressBar & ") -> Return False", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                                End If
                                            Else
                                                If mobjDiagnostics IsNot Nothing Then
                                                    If mobjDiagnostics.IsTraceOn Then _
                                                        mobjDiagnostics.AddTraceItem(
                                                            System.Reflection.MethodInfo.GetCurrentMethod(),
                                                            "objBrowser.WebBrowser.AddressBar(" & .AddressBar & ") = objWebBrowser.AddressBar", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                                End If
                                                ' Name, Path and FullName describe the hosting
                                                ' application rather than the page, so these three
                                                ' tests separate browsers that run in different
                                                ' executables but otherwise look alike.
                                                If .Name <> objWebBrowser.Name Then
                                                    If mobjDiagnostics IsNot Nothing Then
                                                        If mobjDiagnostics.IsTraceOn Then _
                                                            mobjDiagnostics.AddTraceItem(
                                                                System.Reflection.MethodInfo.GetCurrentMethod(),
                                                                "objBrowser.WebBrowser.Name(" & .Name & ") <> objWebBrowser.Name(" & objWebBrowser.Name & ") -> Return False", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                                    End If
                                                Else
                                                    If mobjDiagnostics IsNot Nothing Then
                                                        If mobjDiagnostics.IsTraceOn Then _
                                                            mobjDiagnostics.AddTraceItem(
                                                                System.Reflection.MethodInfo.GetCurrentMethod(),
                                                                "objBrowser.WebBrowser.Name(" & .Name & ") = objWebBrowser.Name", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                                    End If
                                                    ' Path is compared as text, just like Name before it
                                                    ' and FullName after it.
                                                    If .Path <> objWebBrowser.Path Then
                                                        If mobjDiagnostics IsNot Nothing Then
                                                            If mobjDiagnostics.IsTraceOn Then _
                                                                mobjDiagnostics.AddTraceItem(
                                                                    System.Reflection.MethodInfo.GetCurrentMethod(),
                                                                    "objBrowser.WebBrowser.Path(" & .Path & ") <> objWebBrowser.Path(" & objWebBrowser.Path & ") -> Return False", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                                        End If
                                                    Else
                                                        If mobjDiagnostics IsNot Nothing Then
                                                            If mobjDiagnostics.IsTraceOn Then
                                                                mobjDiagnostics.AddTraceItem(
                                                                    System.Reflection.MethodInfo.GetCurrentMethod(),
                                                                    "objBrowser.WebBrowser.Path(" & .Path & ") = objWebBrowser.Path", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                                            End If
                                                        End If
                                                        ' FullName is the last property test. Once it
                                                        ' matches, the decision rests entirely on the loaded
                                                        ' documents.
                                                        If .FullName <> objWebBrowser.FullName Then
                                                            If mobjDiagnostics IsNot Nothing Then
                                                                If mobjDiagnostics.IsTraceOn Then _
                                                                    mobjDiagnostics.AddTraceItem(
                                                                        System.Reflection.MethodInfo.GetCurrentMethod(),
                                                                        "objBrowser.WebBrowser.FullName(" & .FullName & ") <> objWebBrowser.FullName(" & objWebBrowser.FullName & ") -> Return False", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                                            End If
                                                        Else
                                                            If mobjDiagnostics IsNot Nothing Then
                                                                If mobjDiagnostics.IsTraceOn Then _
                                                                    mobjDiagnostics.AddTraceItem(
                                                                        System.Reflection.MethodInfo.GetCurrentMethod(),
                                                                        "objBrowser.WebBrowser.FullName(" & .FullName & ") = objWebBrowser.FullName", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                                            End If

                                                            '---First test document availability and test...
                                                            blnDoc1Accessible = False
                                                            ' Reading Document can raise a COM error. Resume
                                                            ' Next lets Err be checked right after the read, so
                                                            ' a failure is recorded as an inaccessible document
                                                            ' instead of jumping to ErrorHandler, which would
                                                            ' resume past this logic.
                                                            On Error Resume Next
                                                            ' Is Nothing gives True when the read works but the
                                                            ' browser has no document loaded.
                                                            blnDoc1IsNothing = (objBrowser.WebBrowser.Document Is Nothing)
                                                            ' Any nonzero Err.Number counts as True here, so
                                                            ' every kind of read failure is handled the same
                                                            ' way.
                                                            If Err.Number Then
                                                                '*** If cannot access this doc, treat as doc does not exist and move on with eval...
                                                                lngErrNum = Err.Number
                                                                strErrDesc = Err.Description
                                                                If mobjDiagnostics IsNot Nothing Then
                                                                    If mobjDiagnostics.IsTraceOn Then _
                                                                        mobjDiagnostics.AddTraceItem(
                                                                            System.Reflection.MethodInfo.GetCurrentMethod(),
                                                                            "objBrowser.WebBrowser.Document Is NOT accessible -> Error " & lngErrNum & ": '" & strErrDesc & "'", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                                                End If
                                                                ' A failed read is recorded as both inaccessible and
                                                                ' empty. Err.Clear then resets the error state so
                                                                ' the second probe's Err check sees only its own
                                                                ' outcome.
                                                                blnDoc1Accessible = False
                                                                blnDoc1IsNothing = True
                                                                Err.Clear()
                                                            Else
                                                                If mobjDiagnostics IsNot Nothing Then
                                                                    If mobjDiagnostics.IsTraceOn Then _
                                                                        mobjDiagnostics.AddTraceItem(
                                                                            System.Reflection.MethodInfo.GetCurrentMethod(),
                                                                            "objBrowser.WebBrowser.Document IS accessible -> blnDoc1IsNothing = " & blnDoc1IsNothing, 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                                                End If
                                                                ' The read succeeded. blnDoc1IsNothing keeps the
                                                                ' value actually read, so an accessible browser can
                                                                ' still have no document.
                                                                blnDoc1Accessible = True
                                                            End If

                                                            ' The candidate's Document is probed the same way,
                                                            ' independently of how the first probe turned out.
                                                            blnDoc2Accessible = False
                                                            On Error Resume Next
                                                            blnDoc2IsNothing = (objWebBrowser.Document Is Nothing)
                                                            ' As with the first probe, any error means the
                                                            ' candidate's document is treated as unreadable.
                                                            If Err.Number Then
                                                                '*** If cannot access this doc, treat as doc does not exist and move on with eval...
                                                                lngErrNum = Err.Number
                                                                strErrDesc = Err.Description
                                                                If mobjDiagnostics IsNot Nothing Then
                                                                    If mobjDiagnostics.IsTraceOn Then _
                                                                        mobjDiagnostics.AddTraceItem(
                                                                            System.Reflection.MethodInfo.GetCurrentMethod(),
                                                                            "objWebBrowser.Document Is NOT accessible -> Error " & lngErrNum & ": '" & strErrDesc & "'", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                                                End If
                                                                ' Same fallback for the candidate: a failure means
                                                                ' inaccessible and empty, and Err is cleared before
                                                                ' normal routing returns.
                                                                blnDoc2Accessible = False
                                                                blnDoc2IsNothing = True
                                                                Err.Clear()
                                                            Else
                                                                If mobjDiagnostics IsNot Nothing Then
                                                                    If mobjDiagnostics.IsTraceOn Then _
                                                                        mobjDiagnostics.AddTraceItem(
                                                                            System.Reflection.MethodInfo.GetCurrentMethod(),
                                                                            "objWebBrowser.Document IS accessible -> blnDoc2IsNothing = " & blnDoc2IsNothing, 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                                                End If
                                                                ' The accessibility result is final for the
                                                                ' candidate; blnDoc2IsNothing holds what the read
                                                                ' returned.
                                                                blnDoc2Accessible = True
                                                            End If
                                                            ' Normal error routing is restored before the
                                                            ' decision, so errors in the reads and casts below
                                                            ' go to ErrorHandler again. Decision order: if
                                                            ' exactly one document is readable, the result is
                                                            ' False. If neither is readable, the result is True.
                                                            ' Otherwise both are readable, and the live Document
                                                            ' properties are compared.
                                                            On Error GoTo ErrorHandler

                                                            '---Now for the eval

                                                            If blnDoc1Accessible <> blnDoc2Accessible Then
                                                                ' Only one of the two documents could be read, so
                                                                ' the browsers are judged different and the result
                                                                ' stays False.
                                                                If mobjDiagnostics IsNot Nothing Then
                                                                    If mobjDiagnostics.IsTraceOn Then _
                                                                        mobjDiagnostics.AddTraceItem(
                                                                            System.Reflection.MethodInfo.GetCurrentMethod(),
                                                                            "objBrowser.WebBrowser.Document Is NOTHING -> objWebBrowser.Document IsNot Nothing-> Not a Match -> Return False", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                                                End If
                                                            ElseIf Not blnDoc1Accessible Then
                                                                '---Both documents are NOT ACCESSIBLE - Consider them a Match...
                                                                If mobjDiagnostics IsNot Nothing Then
                                                                    If mobjDiagnostics.IsTraceOn Then _
                                                                        mobjDiagnostics.AddTraceItem(
                                                                            System.Reflection.MethodInfo.GetCurrentMethod(),
                                                                            "objBrowser.WebBrowser.Document And objWebBrowser.Document are BOTH INACCESSIBLE -> Consider a MATCH - Return True!", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                                                End If
                                                                ' Two unreadable documents give no evidence against
                                                                ' a match, so the agreement of all twelve properties
                                                                ' decides, and the result is True.
                                                                IsSameWebBrowser = True
                                                            ' Both documents were readable. The Document
                                                            ' properties are read again here rather than reusing
                                                            ' the stored IsNothing flags, so these tests reflect
                                                            ' the documents as they are now.
                                                            ElseIf .Document IsNot Nothing Then
                                                                ' The first browser has a document and the candidate
                                                                ' has none: different, so the result stays False.
                                                                If objWebBrowser.Document Is Nothing Then
                                                                    If mobjDiagnostics IsNot Nothing Then
                                                                        If mobjDiagnostics.IsTraceOn Then _
                                                                            mobjDiagnostics.AddTraceItem(
                                                                                System.Reflection.MethodInfo.GetCurrentMethod(),
                                                                                "objBrowser.WebBrowser.Document Is SOMETHING -> objWebBrowser.Document Is NOTHING -> Return False", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                                                    End If

                                                                ' The same document object means the same browser.
                                                                ElseIf .Document Is objWebBrowser.Document Then
                                                                    ' This branch sets True without comparing first
                                                                    ' children.
                                                                    If mobjDiagnostics IsNot Nothing Then
                                                                        If mobjDiagnostics.IsTraceOn Then _
                                                                            mobjDiagnostics.AddTraceItem(
                                                                                System.Reflection.MethodInfo.GetCurrentMethod(),
                                                                                "objBrowser.WebBrowser.Document IS objWebBrowser.Document = True -> Return True", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                                                    End If
                                                                    IsSameWebBrowser = True
                                                                Else
                                                                    If mobjDiagnostics IsNot Nothing Then
                                                                        If mobjDiagnostics.IsTraceOn Then
                                                                            mobjDiagnostics.AddTraceItem(
                                                                                System.Reflection.MethodInfo.GetCurrentMethod(),
                                                                                "objBrowser.WebBrowser.Document IS objWebBrowser.Document = False -> Cont Eval", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                                                        End If
                                                                    End If

                                                                    '----- NOW test the firstchild
                                                                    blnFirstChildSame = (CType(.Document, mshtml.HTMLDocument).firstChild Is CType(objWebBrowser.Document, mshtml.HTMLDocument).firstChild)
                                                                    ' Different document wrappers can still stand for
                                                                    ' one page, so the two HTML documents' first child
                                                                    ' nodes are compared by reference. Both documents
                                                                    ' are cast to mshtml.HTMLDocument. If a cast or
                                                                    ' firstChild read fails, ErrorHandler resumes at
                                                                    ' this If, and blnFirstChildSame keeps its default
                                                                    ' False.
                                                                    If blnFirstChildSame Then
                                                                        If mobjDiagnostics IsNot Nothing Then
                                                                            If mobjDiagnostics.IsTraceOn Then _
                                                                                mobjDiagnostics.AddTraceItem(
                                                                                    System.Reflection.MethodInfo.GetCurrentMethod(),
                                                                                    "objBrowser.WebBrowser.Document.firstChild IS objWebBrowser.Document.firstChild = True -> Return True", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                                                        End If
                                                                        ' Matching first children are accepted as proof of
                                                                        ' the same page, so the result is True.
                                                                        IsSameWebBrowser = True
                                                                    Else
                                                                        ' The first children differ, so the result stays
                                                                        ' False.
                                                                        If mobjDiagnostics IsNot Nothing Then
                                                                            If mobjDiagnostics.IsTraceOn Then _
                                                                                mobjDiagnostics.AddTraceItem(
                                                                                    System.Reflection.MethodInfo.GetCurrentMethod(),
                                                                                    "objBrowser.WebBrowser.Document.firstChild IS objWebBrowser.Document.firstChild = False -> Return False", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                                                        End If
                                                                    End If
                                                                End If
                                                            ElseIf objWebBrowser.Document IsNot Nothing Then
                                                                ' The first browser has no document while the
                                                                ' candidate has one: different, so the result stays
                                                                ' False.
                                                                If mobjDiagnostics IsNot Nothing Then
                                                                    If mobjDiagnostics.IsTraceOn Then _
                                                                        mobjDiagnostics.AddTraceItem(
                                                                            System.Reflection.MethodInfo.GetCurrentMethod(),
                                                                            "objBrowser.WebBrowser.Document Is NOTHING -> objWebBrowser.Document Is SOMETHING -> Return False", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                                                End If
                                                            Else
                                                                If mobjDiagnostics IsNot Nothing Then
                                                                    ' Both documents were readable and both are empty,
                                                                    ' which is treated like the both-unreadable case.
                                                                    If mobjDiagnostics.IsTraceOn Then _
                                                                        mobjDiagnostics.AddTraceItem(
                                                                            System.Reflection.MethodInfo.GetCurrentMethod(),
                                                                            "objBrowser.WebBrowser.Document And objWebBrowser.Document are BOTH NOTHING -> Consider a MATCH -> Return True!", 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                                                                End If
                                                                ' True is set here, and the explicit jump below
                                                                ' leads to the same exit as every other path.
                                                                IsSameWebBrowser = True

                                                                '*** Matched so exit and return True
                                                                GoTo ErrorExit
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

        End With

' Common exit for every path, including the early guards. Resume Next means a failing exit trace
' is ignored rather than passed to ErrorHandler.
ErrorExit:
        On Error Resume Next
        ' Without a diagnostics object there is nothing to trace, so the function returns with the
        ' result already set.
        If mobjDiagnostics Is Nothing Then
            Exit Function
        Else
            If mobjDiagnostics.IsTraceOn Then _
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), 0, GalvoTra.genmTraceLineColor.Black)
        End If
        ' Keeps control from falling into ErrorHandler after a normal exit.
        Exit Function

' Logs the error number and text in red when tracing is on. Resume Next then continues at the
' statement after the one that failed, so the comparison carries on rather than returning. The
' result is whatever the remaining code sets, or the default False.
ErrorHandler:
        lngErrNum = Err.Number
        strErrDesc = Err.Description
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(
                    System.Reflection.MethodInfo.GetCurrentMethod(),
                    lngErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End If
        Resume Next

    End Function

    ''' <summary>
    ''' ADDED v2.6.9.0  (Extract of code from UpdateShellBrowsersWithFrameTabAndIEServerHandles)
    ''' A custom CBrowser refresh function that uses a known Frame Tab window to find and update the hwndIEServer.
    ''' If Param 'hwndFrameTab' = 0 then ALL 'Frame Tab'/'Internet Explorer_Server' handles are refreshed at once
    ''' </summary>
    ''' <param name="hwndFrameTab">The 'Frame Tab' window handle that keys an existing CBrowser object</param>
    ''' <remarks>
    ''' PURPOSE: To provide a FASTER ability to refresh IE Server handles (without enuming windows EVERYTIME)
    ''' Allowing quicker way to re-establish direct connection between FT and the IE document. For events and performance!
    ''' </remarks>
    Private Sub RefindHwndIEServer(ByVal hwndFrameTab As IntPtr)

        ' Errors are logged by ErrorHandler, and execution resumes at the next statement, so a
        ' failure never reaches the caller.
        On Error GoTo ErrorHandler

        '---locals---
        Dim objBrowser As CBrowser
        ' The handle returned by each search attempt. Zero means the child server window was not
        ' found on that attempt.
        Dim hWndNewIEServer As IntPtr
        ' objTimer1 measures the total time of the search. objTimer2 is used only for the pause
        ' between attempts.
        Dim objTimer1 As CHighPerformanceTimer
        Dim objTimer2 As CHighPerformanceTimer

        ' These are filled only by ErrorHandler.
        Dim lngErrNum As Integer
        Dim strErrDesc As String

        ' A zero handle names no single tab, so every Frame Tab and server handle is rebuilt by
        ' the full update instead of a targeted search. In that case no CBrowser is looked up
        ' here.
        If hwndFrameTab = 0 Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then _
                    mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodInfo.GetCurrentMethod(),
                        "hwndFrameTab = 0 -> Bef Call -> UpdateShellBrowsersWithFrameTabAndIEServerHandles", 1, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
            End If
            UpdateShellBrowsersWithFrameTabAndIEServerHandles()
            ' The full update's own results are not checked here; the sub goes straight to
            ' cleanup.
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then _
                    mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodInfo.GetCurrentMethod(),
                        "hwndFrameTab = 0 -> Aft Call -> UpdateShellBrowsersWithFrameTabAndIEServerHandles", 1, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
            End If

        ElseIf ItemExists(CStr(CInt(hwndFrameTab))) Then
            ' Collection keys are the handle's value as a decimal string: CInt and then CStr turn
            ' handle &H1A2B into the key "6699". A non-zero handle without a CBrowser under that
            ' key falls to the final Else.
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then _
                    mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodInfo.GetCurrentMethod(),
                        "Have a VALID 'Frame Tab' Window (hwndFrameTab(" & Hex(hwndFrameTab.ToInt32()).ToString() & ")) for an EXISTING CBrowser object", 1, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
            End If
            '---if you are here, get the CBrowser object
            objBrowser = Browser(CStr(CInt(hwndFrameTab)))

            '***** Init Timers *****
            objTimer1 = New CHighPerformanceTimer

            '***** Timer 2 (local) purpose:  timer to wait/delay between searches
            objTimer2 = New CHighPerformanceTimer

            '---start the high performance timer
            objTimer1.StartTimer()

            '*** Allot time (3 seconds) for IE Server to be created
            While objTimer1.CalculateElapsedTime(False, "") <= 3000
                '---get the handle for above 'Frame Tab' Window's CHILD 'Internet Explorer_Server' Window via direct enum of windows process ptr
                hWndNewIEServer = GetFrameTabsIEServerHwnd(hwndFrameTab)
                ' The enclosing loop keeps polling until objTimer1 reports more than 3000 ms,
                ' giving the child Internet Explorer_Server window time to appear. With a 20 ms
                ' pause after each miss, that is on the order of 150 attempts when each search is
                ' quick. If the window never appears, the loop ends on time and HwndIEServer keeps
                ' its old value.
                If hWndNewIEServer <> 0 Then
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then
                            ' Divider lines frame the found handle and the old stored handle, so
                            ' the replacement stands out in the trace.
                            mobjDiagnostics.AddTraceDivider("*", 1, 100, GalvoTra.genmTraceLineColor.Black)
                            mobjDiagnostics.AddTraceItem(
                                System.Reflection.MethodInfo.GetCurrentMethod(),
                                "FOUND 'Frame Tab' Window's CHILD 'Internet Explorer_Server' Window -> hwndIEServer = " & Hex(hWndNewIEServer.ToInt32()).ToString() &
                                " -> Bef UPDATING -> objBrowser.hwndIEServer = " & Hex(objBrowser.HwndIEServer.ToInt32()).ToString(), 1, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                            mobjDiagnostics.AddTraceDivider("*", 1, 100, GalvoTra.genmTraceLineColor.Black)
                        End If
                    End If

                    ' This assignment is the only change made to the CBrowser. It happens at most
                    ' once per call, because Exit While follows.
                    objBrowser.HwndIEServer = hWndNewIEServer
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then _
                            mobjDiagnostics.AddTraceItem(
                                System.Reflection.MethodInfo.GetCurrentMethod(),
                                "Aft UPDATING -> objBrowser.hwndIEServer = " & Hex(objBrowser.HwndIEServer.ToInt32()).ToString(), 1, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                    End If
                    ' Leaving the loop here skips the pause, so a found handle returns without the
                    ' 20 ms delay.
                    Exit While
                Else
                    ' A miss is only traced; the loop condition decides whether another attempt is
                    ' made.
                    If mobjDiagnostics IsNot Nothing Then
                        If mobjDiagnostics.IsTraceOn Then _
                            mobjDiagnostics.AddTraceItem(
                                System.Reflection.MethodInfo.GetCurrentMethod(),
                                "Did NOT find 'Frame Tab' Window's CHILD 'Internet Explorer_Server' Window -> WAIT and RETRY Search", 1, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
                    End If
                End If

                '---pause 20 msec before searching again
                objTimer2.Pause(20, 0)
            End While

        Else
            ' A handle with no matching CBrowser: only a trace entry is written, and nothing is
            ' searched or updated.
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then _
                    mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodInfo.GetCurrentMethod(),
                        "No CBrowser object is associated with the specified 'Frame Tab' Window Handle (hwndFrameTab(" & Hex(hwndFrameTab.ToInt32()).ToString() & ")) -> Function Failed", 1, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
            End If
        End If

' Shared cleanup, reached by falling through from every branch, including after ErrorHandler
' resumes. Resume Next keeps a failure during cleanup from re-entering ErrorHandler.
ErrorExit:
        '---destroy local objects
        On Error Resume Next
        objTimer1 = Nothing
        objTimer2 = Nothing
        ' objBrowser is only a local reference to the collection's item. Clearing it leaves the
        ' item, and its updated handle, in the collection.
        objBrowser = Nothing
        Exit Sub

' After logging, Resume Next continues from the statement after the failing one. Inside the
' polling loop, this means the loop can keep trying until the time limit.
ErrorHandler:
        lngErrNum = Err.Number
        strErrDesc = Err.Description

        ' Errors are traced in red, like the other handlers in this class.
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(
                    System.Reflection.MethodInfo.GetCurrentMethod(),
                    lngErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End If

        Resume Next

    End Sub

    ''' <summary>
    ''' Refreshes the browser collection for every kind of browser window.
    ''' </summary>
    Public Sub RefreshBrowserCollection()

        ' An error that reaches this sub from one of the refreshers is logged, and Resume Next
        ' moves on to the next call, so one failing category does not stop the others.
        On Error GoTo ErrorHandler

        '---locals---
        Dim lngErrNum As Integer
        Dim strErrDesc As String

        ' The entry trace is paired with the exit trace below.
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then _
                mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), 0, GalvoTra.genmTraceLineColor.Black)
        End If

        ' The four refreshers run in this fixed order on every call. None of them returns a value,
        ' and nothing here checks what they did.
        RefreshBrowserCol_IE()
        RefreshBrowserCol_TridentDlgFrame()
        RefreshBrowserCol_EmbeddedBrowsers()
        RefreshBrowserCol_HTA()

        ' The exit trace is written only when tracing is on; with no diagnostics object the sub
        ' simply returns.
        If mobjDiagnostics Is Nothing Then
            Exit Sub
        Else
            If mobjDiagnostics.IsTraceOn Then _
                mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), 0, GalvoTra.genmTraceLineColor.Black)
        End If
        ' Keeps a normal exit from falling into ErrorHandler.
        Exit Sub

' Records the error number and text. If the failure came from the last refresher, Resume Next
' continues to the exit trace.
ErrorHandler:
        lngErrNum = Err.Number
        strErrDesc = Err.Description

        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(
                    System.Reflection.MethodInfo.GetCurrentMethod(),
                    lngErrNum, strErrDesc, 0, GalvoTra.genmTraceLineColor.Red)
            End If
        End If

        ' Resumes after the failing statement instead of leaving, so the remaining refreshers
        ' still run.
        Resume Next

    End Sub

End Class
