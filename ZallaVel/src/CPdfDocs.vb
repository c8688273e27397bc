Imports GalvoTra

''' <summary>
''' Collection of CPdfDoc objects, one per Acrobat or Reader page view, keyed by CStr of the
''' AVPageView window handle. Every add, lookup and removal by handle has to build the key the same
''' way, or lookups find nothing.
''' </summary>
<Microsoft.VisualBasic.ComClass()> _
Public Class CPdfDocs : Inherits FTCollection.CGeneric_Collection

    ' **********************************************************************
    ' INSTANCE VARIABLES
    ' **********************************************************************
    Private mobjDiagnostics As EvlaRo.CDiag
    ''' <summary>
    ''' Shared with every contained CPdfDoc. The setter pushes it to existing items, and
    ''' AddPdfDocByObject gives it to new ones.
    ''' </summary>
    Private mobjPdfConnections As CPdfConnections
    Private mobjFTWin32 As FTWin32.CWin32Helper

    ' **********************************************************************
    ' CUSTOM EVENTS
    ' **********************************************************************
    Public Shadows Event ClearPdfDocument()
    ''' <summary>
    ''' RefreshPdfDocsEvent is raised by RefreshPdfDocs and by OpenPDF after a viewer process has
    ''' been started. ClearPdfDocument is raised by ClearPdfDocuments before any item is removed.
    ''' </summary>
    Public Shadows Event RefreshPdfDocsEvent()

    ''' <summary>
    ''' Any failure creating the helper is swallowed, so construction never raises.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Try
            'Setup a CWin32Helper object to allow us to use it to get IPDDomDocuments becvause AcrobatAccessLib.dll has no oLE ClassId of its own(#DAMN).
            mobjFTWin32 = New FTWin32.CWin32Helper()
        Catch objException As Exception
            ' Ignore any errors here because the New() sub is not allowed to return an error code(# argh!).
        End Try
    End Sub

    Public Overrides ReadOnly Property Count() As Integer
        Get
            Return MyBase.Count
        End Get
    End Property

    ''' <summary>
    ''' Setting this pushes the same CDiag to every CPdfDoc already held and to the Win32 helper, so
    ''' all tracing goes to one place. Documents added later receive it in AddPdfDocByObject.
    ''' </summary>
    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Return Me.mobjDiagnostics
        End Get
        Set(ByVal value As EvlaRo.CDiag)
            Dim objItem As Object
            mobjDiagnostics = value
            'Loop through the collection and set the reference to the CDiag object for each PdfDoc object.
            For Each objItem In Me
                CType(objItem, CPdfDoc).Diagnostics = value
            Next objItem
            'Set the CDiag reference within FTWin32.dll so that it does its own tracing.
            mobjFTWin32.Diagnostics = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing for an unknown key instead of raising. PdfDoc(String) behaves the same way.
    ''' </summary>
    Public Shadows ReadOnly Property ItemByStrKey(ByVal strKey As String) As CPdfDoc
        Get
            If MyBase.ItemExists(strKey) Then
                Return CType(MyBase.ItemByKey(strKey), CPdfDoc)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Property PdfConnections() As CPdfConnections
        Get
            Return Me.mobjPdfConnections
        End Get
        Set(ByVal value As CPdfConnections)
            Dim objItem As Object
            mobjPdfConnections = value
            'Loop through the collection and set the reference to the CPdfConnections object for each PdfDoc object.
            For Each objItem In Me
                CType(objItem, CPdfDoc).PdfConnections = value
            Next objItem
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing when the position does not exist. Item(Integer) is identical.
    ''' </summary>
    Public Shadows ReadOnly Property PdfDoc(ByVal intPositionIndex As Integer) As CPdfDoc
        Get
            If MyBase.ItemExists(intPositionIndex) Then
                Return CType(MyBase.ItemByIndex(intPositionIndex), CPdfDoc)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Shadows ReadOnly Property PdfDoc(ByVal strKey As String) As CPdfDoc
        Get
            If MyBase.ItemExists(strKey) Then
                Return CType(MyBase.ItemByKey(strKey), CPdfDoc)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Shadows ReadOnly Property Item(ByVal intPositionIndex As Integer) As CPdfDoc
        Get
            If MyBase.ItemExists(intPositionIndex) Then
                Return CType(MyBase.ItemByIndex(intPositionIndex), CPdfDoc)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ' **********************************************************************
    ' SUBROUTINE: AddPdfDocByHwnd
    '
    ' DESCRIPTION:
    ' + This sub instantiates and populates a CPdfDoc Object then adds that
    '   object to the mcolCPdfDocs Collection.
    '
    ' + Before the CPdfDoc object is initialized, we need to first obtain
    '   a COM object reference to the IPDDomDocument object from within
    '   the current PDF file.
    '
    ' + We obtain a ref to the IPDDomDocument object by sending a Windows
    '   message to the AV window that we want to obtain an object ref to,
    '   after first getting the Window's message ID.  This is the proper way
    '   to get a live object ref from an EXE process (i.e. Acrobat.exe).    '
    ' **********************************************************************
    Public Function AddPdfDocByHwnd(ByVal hwndAVPageView As IntPtr, ByVal hwndAcrobatSDIWindow As IntPtr, Optional ByVal blnApplyDelay As Boolean = True, Optional ByVal intDelay_Milliseconds As Integer = 3000) As Boolean

        ' Gets the live IPDDomDocument for a page view window, waits for its DOM to fill, then
        ' hands it to AddPdfDocByObject. Returns True once AddPdfDocByObject has been called, even
        ' if the DOM was still empty. Returns False when the page view is already held or when no
        ' IPDDomDocument could be obtained.
        ' Errors from any step are traced, and execution resumes at the next statement.
        Dim objLiveIPDDomDoc As AcrobatAccessLib.IPDDomDocument = Nothing
        Dim objDelayTimer As FTTimer.CHighPerformanceTimer = Nothing
        Dim intRetryCount As Integer = 0
        Dim intTestChildCount As Integer = 0

        On Error GoTo AddPdfDocByHwnd_Error

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 1, genmTraceLineColor.genmTraceLineColor_Green)
                Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound params -> (hwndAVPageView=" & Hex(hwndAVPageView.ToInt32()) & ")(hwndAcrobatSDIWindow=" & Hex(hwndAcrobatSDIWindow.ToInt32()) & ")(blnApplyDelay=" & blnApplyDelay & ")(intDelay_Milliseconds=" & intDelay_Milliseconds.ToString() & ")", 1, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Green, True, False)
            End If
        End If

        AddPdfDocByHwnd = False
        If PdfDocExistsFromHwnd(hwndAVPageView) Then
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The PDF Document (hwndAVPageView = " & Hex(hwndAVPageView.ToInt32()) & ") ALREADY exists in our collection.", 1, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Green, True, False)
            End If
            GoTo clean_up
        Else
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "The PDF Document (hwndAVPageView = " & Hex(hwndAVPageView.ToInt32()) & ") does NOT yet exist in our collection. Will now attempt to add it to the collection.", 1, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Green, True, False)
            End If
        End If

        ' With the defaults, the first DOM request happens after 3000 ms. If every attempt finds
        ' no DOM nodes there are 5 more pauses of 750 ms, so the worst case waits 3000 + 5 × 750 =
        ' 6750 ms before adding.
        If blnApplyDelay Then
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Before retrieving PDF's IPDDomDocument, " &
                                                                                     "WAIT to allow PDF Document to FINISH loading.", 1, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Green, True, False)
            End If

            'Apply a delay after opening the PDF to allow enough time for the PDF's IPDDomDocument to fully load.
            objDelayTimer = New FTTimer.CHighPerformanceTimer()
            objDelayTimer.Pause(intDelay_Milliseconds, 0)
        End If

        'Use the CWin32Helper object to get an IPDDomDocument  from an Acrobat Window.
        Do
            ' Cleared first so that, if GetIPDDomDocFromHwnd raises, Resume Next leaves Nothing
            ' here. The check below then ends the method rather than keeping the reference from a
            ' previous attempt.
            objLiveIPDDomDoc = Nothing
            objLiveIPDDomDoc = mobjFTWin32.GetIPDDomDocFromHwnd(hwndAVPageView)


            'Set a test to check for a valid IPDDomDocument.
            If objLiveIPDDomDoc Is Nothing Then
                'Failed to get a reference to the IPDDomDocument object.
                If Me.mobjDiagnostics IsNot Nothing Then
                    If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "FAILED to obtain a reference to the IPDDomDocument object -> objLiveIPDDomDoc is NOTHING.", 1, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Green, True, False)
                End If
                'Dispense with the CPdfDoc object reference.
                GoTo clean_up
            End If

            'Successfully obtained a rerence to the IPDDomDocument object.
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "SUCCESSFULLY obtained a reference to the IPDDomDocument object -> objLiveIPDDomDoc is NOT Nothing.", 1, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Green, True, False)
            End If

            'Check that we have IPDDomNode objects in the IPDDomDocument.
            intTestChildCount = objLiveIPDDomDoc.GetChildCount()
            ' A document that comes back with no child nodes is treated as still loading, and the
            ' IPDDomDocument is fetched again after the pause.
            If intTestChildCount = 0 Then
                'NO IPDDomNode objects present in the IPDDomDocument that was returned inside the CPdfDoc object.
                If Me.mobjDiagnostics IsNot Nothing Then
                    If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "FAILED to detect DOM Nodes -> (intTestChildCount=" & intTestChildCount & ")", 1, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Green, True, False)
                End If

                'Check if we have already reached our limit for the number of retry attempts.
                If intRetryCount < 5 Then
                    'Apply a momentary delay of 750 ms before re-attempting to get the IPDDomDocuments and check for DOM Node presence again.
                    objDelayTimer = New FTTimer.CHighPerformanceTimer()
                    objDelayTimer.Pause(750, 0)
                    ' intRetryCount counts retries, not attempts. The check allows 5 retries,
                    ' which is 6 fetches in all.
                    intRetryCount += 1
                    If Me.mobjDiagnostics IsNot Nothing Then
                        If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Start retry attempt #" & intRetryCount & "...", 1, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Green, True, False)
                    End If
                Else
                    'The maximum number of retry attempts was reached.
                    Exit Do
                End If
            Else
                'DOM Nodes KNOWN Present.
                Exit Do
            End If
        Loop

        ' Reached with intTestChildCount still 0 once the retries run out. Only the trace differs;
        ' the document is added anyway.
        If intTestChildCount = 0 Then
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "FAILED to detect DOM Nodes after the maximum number of retry attempts!" & intRetryCount & "...", 1, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_DarkRed, True, False)
            End If
        Else
            'DOM Nodes KNOWN Present.
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "SUCCESSFULLY detected DOM Nodes!", 1, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Green, True, False)
            End If
        End If

        'Now call the AddPdfDocByObject() function to add the object to the collection.
        Call Me.AddPdfDocByObject(objLiveIPDDomDoc, hwndAVPageView, hwndAcrobatSDIWindow)

        AddPdfDocByHwnd = True

' Reached after a successful add, from the Nothing check in the loop, and for a page view
' already held. AddPdfDocByHwnd stays False on the latter two paths.
clean_up:
        ' Do this "On Error Resume Next" so we won't get a possible Error 91 - 'Object variable or With block variable not set'
        On Error Resume Next

        objLiveIPDDomDoc = Nothing
        objDelayTimer = Nothing

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 1, genmTraceLineColor.genmTraceLineColor_Green)
        End If

        ' If no error occurs, we exit normally.
        Exit Function

' Errors do not abort the method. After tracing, Resume Next continues after the failing
' statement, so later steps may run with variables left Nothing.
AddPdfDocByHwnd_Error:

        'Declare local variables.
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 1, genmTraceLineColor.genmTraceLineColor_Red)
        End If

        ' If an error occurs, we always try to continue execution with the next statement.
        Resume Next

    End Function

    ' **********************************************************************
    ' SUBROUTINE: AddPdfDocByObject
    '
    ' DESCRIPTION:
    ' + This sub instantiates and populate a CPdfDoc Object then
    '   adds that object to the mcolCPdfDocs Collection.
    ' **********************************************************************
    Public Sub AddPdfDocByObject(ByRef objLiveIPDDomDoc As AcrobatAccessLib.IPDDomDocument, ByVal hwndAVPageView As IntPtr, ByVal hwndAcrobatSDIWindow As IntPtr)
        '==========================================================================================================================
        'NOTE: Adobe's Document Object Model "master" or top-most "DOM/Document Object Model" object is called 'Acrobat.AcroAVDoc'.
        '       'Acrobat.AcroAVDoc' is known as the 'AcroAVDoc' window from the Window Visualizer's viewpoint.
        '      'Acrobat.AcroAVDoc' objects expose several useful properties and methods like:
        '         (a) gettign/setting the Bookmarks' window's open state (visible or hidden)...
        '         (b) getting/setting the displayed page number (in the AcroAVPageView window)...
        '         (c) a 'JS' method that allows script to be inserted into the PDF's 'JavaScript' window(!!)...
        '      The current 'Acrobat.AcroAVDoc' object equates to the 'AcroIPDDomDoc' title-bearing window.
        '==========================================================================================================================
        Dim objPdfDoc As CPdfDoc = Nothing

        ' Builds a CPdfDoc from an IPDDomDocument and its two window handles. It then looks up the
        ' matching AcroAVDoc and AcroPDDoc through the Acrobat automation object by file name, and
        ' adds the CPdfDoc under the key CStr(hwndAVPageView). The document is added even when no
        ' AVDoc matches; LiveAcroAVDoc and LiveAcroPDDoc are then Nothing.
        Dim objLiveAcroAVDoc As Acrobat.AcroAVDoc = Nothing
        Dim objLiveAcroPDDoc As Acrobat.AcroPDDoc = Nothing
        Dim objAcroApp As Acrobat.CAcroApp = Nothing
        Dim objTempAcroAVDoc As Acrobat.AcroAVDoc = Nothing
        Dim objTempAcroPDDoc As Acrobat.AcroPDDoc = Nothing
        Dim intNumOpenAVDocs As Integer = 0

        On Error GoTo AddPdfDocByObject_Error

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 2, genmTraceLineColor.genmTraceLineColor_Black)
                Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound params -> (objLiveIPDDomDoc=" & IIf(objLiveIPDDomDoc Is Nothing, "Nothing", "Something").ToString & ")(hwndAVPageView=" & Hex(hwndAVPageView.ToInt32()) & ")(hwndAcrobatSDIWindow=" & Hex(hwndAcrobatSDIWindow.ToInt32()) & ")", 2, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)
            End If
        End If

        'Instantiate the CPdfDoc Class object. This object will hold the IPDDocDomument.
        objPdfDoc = New CPdfDoc()
        'Set the IPDDocDomDocument Object into the CPdfDoc Class
        With objPdfDoc
            .AcrobatSDIWindowHwnd = hwndAcrobatSDIWindow
            .AVPageViewHwnd = hwndAVPageView
            .LiveIPDDomDoc = objLiveIPDDomDoc
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BEF setting .PdfConnections = mobjPdfConnections", 2, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)
            End If
            .PdfConnections = mobjPdfConnections
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "AFT setting .PdfConnections = mobjPdfConnections", 2, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)
            End If

            'Set the reference to the CDiag object so that this new CPdfDoc object can do it's own tracing.
            .Diagnostics = Me.mobjDiagnostics
        End With

        ' Get the PDF file name.
        Dim strPdfFileName As String = String.Empty
        ' This name is the only link between the accessibility document and an Acrobat AVDoc. It
        ' is compared as an exact string with AcroPDDoc.GetFileName below.
        strPdfFileName = objPdfDoc.GetFileName(True)

        'Iterate the AcroPDDoc objects collection to obtain a live AcroPDDoc window object reference so that we can get at its OM data.
        objAcroApp = CType(CreateObject("AcroExch.App"), Acrobat.CAcroApp)

        ' If CreateObject failed, this call raises and is resumed past, leaving the count at 0.
        ' The loop is then skipped and no AVDoc is attached.
        intNumOpenAVDocs = objAcroApp.GetNumAVDocs()
        For intLoopCounter As Integer = 1 To intNumOpenAVDocs

            ' GetAVDoc takes a zero-based index, while the loop counter starts at 1.
            objTempAcroAVDoc = CType(objAcroApp.GetAVDoc(intLoopCounter - 1), Acrobat.AcroAVDoc)
            ' A missing AVDoc or PDDoc moves on to the next window rather than ending the search.
            If objTempAcroAVDoc Is Nothing Then GoTo continue_loop
            objTempAcroPDDoc = CType(objTempAcroAVDoc.GetPDDoc(), Acrobat.AcroPDDoc)
            If objTempAcroPDDoc Is Nothing Then GoTo continue_loop

            ' Check if this objTempAcroPDDoc window's document matches the one we want.
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Comparing:", 2, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "   objTempAcroPDDoc.GetFileName='" & objTempAcroPDDoc.GetFileName & "'", 2, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "   strPdfFileName='" & strPdfFileName & "'", 2, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)
                End If
            End If
            ' The first open document whose file name matches wins. If two windows show files with
            ' the same name, the earlier one in Acrobat's list is used.
            If objTempAcroPDDoc.GetFileName() = strPdfFileName Then
                If Me.mobjDiagnostics IsNot Nothing Then
                    If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "   Result -> MATCH!", 2, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)
                End If
                ' Now we know we have acquired a live 'AcroAVDoc' object reference.
                objLiveAcroAVDoc = objTempAcroAVDoc
                ' Call AcroPDDoc property to obtain 'AcroPDDoc' object reference.
                If Not objLiveAcroAVDoc Is Nothing Then
                    objLiveAcroPDDoc = CType(objLiveAcroAVDoc.GetPDDoc(), Acrobat.AcroPDDoc)
                End If
                Exit For
                'Else, we have NOT acquired a live 'AcroAVDoc' object reference (so continue looping...
            Else
                If Me.mobjDiagnostics IsNot Nothing Then
                    If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "   Result -> NO Match!", 2, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)
                End If
            End If
continue_loop:
        Next

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                If objLiveAcroAVDoc Is Nothing Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "FAILED to obtain a ref to the 'Acrobat.AcroAVDoc' object! -> (objLiveAcroAVDoc Is Nothing!)", 2, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)
                Else
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "SUCCESSFULLY obtained a ref to the 'Acrobat.AcroAVDoc' object! -> (objLiveAcroAVDoc Is Not Nothing!)", 2, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)
                End If
                If objLiveAcroPDDoc Is Nothing Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "FAILED to obtain a ref to the 'Acrobat.AcroPDDoc' object! -> (objLiveAcroPDDoc Is Nothing!)", 2, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)
                Else
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "SUCCESSFULLY obtained a ref to the 'Acrobat.AcroPDDoc' object! -> (objLiveAcroPDDoc Is Not Nothing!)", 2, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)
                End If
            End If
        End If

        ' Set the live Acrobat.AcroAVDoc and Acrobat.AcroPDDoc into our CPdfDoc object.
        With objPdfDoc
            ' Both stay Nothing when no open document matched the file name.
            .LiveAcroAVDoc = objLiveAcroAVDoc
            .LiveAcroPDDoc = objLiveAcroPDDoc
        End With


        'Add the fully populated CPdfDoc object to the collection.
        ' Set the AVPageView Window handle value as the 'Key' for the CPdfDoc object.
        MyBase.Add(objPdfDoc, CStr(hwndAVPageView))
        With Me.mobjDiagnostics
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then
                    .AddTraceDivider("-", 2, 100, genmTraceLineColor.genmTraceLineColor_Black)
                    .AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Add objPdfDoc to collection -> 'mcolPdfDocuments.Add(objPdfDoc, CStr(hwndAVPageView = " & Hex(hwndAVPageView.ToInt32()) & ")'.", 2, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)
                    .AddTraceDivider("-", 2, 100, genmTraceLineColor.genmTraceLineColor_Black)
                End If
            End If
        End With


        ' Do this "On Error Resume Next" so we won't get a possible Error 91 - 'Object variable or With block variable not set'
        On Error Resume Next

        ' Only the local reference is dropped; the collection still holds the CPdfDoc.
        objPdfDoc = Nothing

        ' Release the live Acrobat.AcroAVDoc reference object.
        objTempAcroAVDoc = Nothing
        objTempAcroPDDoc = Nothing
        objLiveAcroAVDoc = Nothing
        objLiveAcroPDDoc = Nothing
        objAcroApp = Nothing


        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 2, genmTraceLineColor.genmTraceLineColor_Black)
        End If

        ' If no error occurs, we exit normally.
        Exit Sub

AddPdfDocByObject_Error:

        'Declare local variables.
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 2, genmTraceLineColor.genmTraceLineColor_Red)
        End If

        ' If an error occurs, we always try to continue execution with the next statement.
        Resume Next

    End Sub

    ' **********************************************************************
    ' SELF-DESCRIPTIVE OR MISC. FUNCTION(S) OR SUBROUTINE(S)
    ' **********************************************************************
    Public Overrides Sub Clear()

        ' Exceptions from the base Clear are swallowed. Unlike ClearPdfDocuments, this neither
        ' raises ClearPdfDocument nor clears any IPDDomDocRef in PdfConnections.
        Try : MyBase.Clear() : Catch oException As Exception : End Try

    End Sub

    ''' <summary>
    ''' Order matters here. Consumers are told first, while the items still exist. Then each
    ''' document's IPDDomDocRef is cleared in PdfConnections, and only after that are the items
    ''' removed. The connections step is skipped when PdfConnections is Nothing.
    ''' </summary>
    Public Sub ClearPdfDocuments()

        On Error GoTo ClearPdfDocuments_Error

        Dim objItem As CPdfDoc

        With Me.mobjDiagnostics
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then .AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.genmTraceLineColor_Black)
            End If

            ' Raise the ClearPdfDocument event to indicate to our Clients
            ' that we are about to clear the Collection. Our Event Consumers
            ' should respond and clear any screen or prop page content.
            RaiseEvent ClearPdfDocument()

            For Each objItem In Me
                'Peform the IPDDomDocRef reference clear code.
                If Me.mobjPdfConnections IsNot Nothing Then
                    ' Must run before MyBase.Clear below, because afterwards the LiveIPDDomDoc
                    ' references can no longer be reached through this collection.
                    Me.mobjPdfConnections.ClearIPDDomDocRef(objItem.LiveIPDDomDoc)
                End If
            Next objItem

            ' Remove all the objects in our Collection.
            MyBase.Clear()

            ' Do this "On Error Resume Next" so we won't get a possible Error 91 - 'Object variable or With block variable not set'
            On Error Resume Next

            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then .AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.genmTraceLineColor_Black)
            End If
        End With

        ' If no error occurs, we exit normally.
        Exit Sub

ClearPdfDocuments_Error:

        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.genmTraceLineColor_Red)
        End If

        ' If an error occurs, we always try to continue execution with the next statement.
        Resume Next

    End Sub

    ''' <summary>
    ''' Marks at most one document. The one whose page view handle matches becomes True and every
    ''' other one is set False, so a handle not in the collection clears all flags.
    ''' </summary>
    Public Sub FlagLastTargetedPdfDoc(ByVal hwndAVPageView As IntPtr)
        'Just incase we are REALLY fast and try to ProcessNodeFocus BEFORE the VirtualPDDomAugmentor
        'object has responded to a RefreshAllVirtualPDDocsEvent.
        'Flag the CPdfDoc object that the VirtualPDDomAugmentor object called a moment ago.
        'THIS step overcomes some kind of funky "LAG" condition!
        'NOTE: This flag is reque3sted by ProcessNodeFocus.
        '      When/if this flag is set, ProcessNodeFocus suppresses processing until we get the flag back here as 'False'(the 'normal' condition).
        '      That way, ProcessNodeFocus events cannot override the true location of the ScanPointAP after having been 'tugged' by the VirtualPDDomAugmentor.OpenMsgLoopRunAndDisplayDialog() call.

        On Error GoTo FlagLastTargetedPdfDoc_Error

        Dim objPdfDoc As CPdfDoc

        For Each objPdfDoc In Me
            If objPdfDoc.AVPageViewHwnd = hwndAVPageView Then
                objPdfDoc.LastTargeted = True
            Else
                objPdfDoc.LastTargeted = False
            End If
        Next objPdfDoc

        ' Do this "On Error Resume Next" so we won't get a possible Error 91 - 'Object variable or With block variable not set'
        On Error Resume Next

        ' If no error occurs, we exit normally.
        Exit Sub

FlagLastTargetedPdfDoc_Error:

        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.genmTraceLineColor_Red)
        End If

        ' If an error occurs, we always try to continue execution with the next statement.
        Resume Next

    End Sub

    ''' <summary>
    ''' Wraps IPDDomNode.GetIAccessible. On failure, including a Nothing node or a raised error, it
    ''' returns False and sets objIAccessible to Nothing, so the caller never keeps a stale value.
    ''' </summary>
    Public Function GetIAccessibleFromIPDDomNode(ByRef objIPDDomNode As AcrobatAccessLib.IPDDomNode, ByRef objIAccessible As Accessibility.IAccessible) As Boolean

        Dim blnResult As Boolean = False

        On Error GoTo GetIAccessibleFromIPDDomNode_Error

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.genmTraceLineColor_Black)
        End If

        blnResult = False
        Dim objAccIAccessible As AcrobatAccessLib.IAccessible
        ' A Nothing node raises here, and the handler jumps to the exit block and returns False.
        objAccIAccessible = objIPDDomNode.GetIAccessible()
        If objAccIAccessible Is Nothing Then
            'Do nothing.
            'The blnResult flag is already set to False.
        Else
            objIAccessible = objAccIAccessible
            blnResult = True
        End If

GetIAccessibleFromIPDDomNode_Exit:
        ' Do this "On Error Resume Next" so we won't get a possible Error 91 - 'Object variable or With block variable not set'
        On Error Resume Next
        If blnResult = False Then
            objIAccessible = Nothing
        End If

        GetIAccessibleFromIPDDomNode = blnResult

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.genmTraceLineColor_Black)
        End If

        Exit Function

GetIAccessibleFromIPDDomNode_Error:

        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.genmTraceLineColor_Red)
        End If

        ' Unlike most handlers in this class, this one goes to the exit block instead of using
        ' Resume Next, so a failure never runs the success branch.
        GoTo GetIAccessibleFromIPDDomNode_Exit

    End Function

    ''' <summary>
    ''' Looks up a document by page view handle and returns it, with its IPDDomDocument, through the
    ''' ByRef arguments. Both outputs are reset to Nothing first, so they are Nothing whenever the
    ''' result is False.
    ''' </summary>
    Public Function GetIPDDomDocByHwnd(ByVal hwndAVPageView As IntPtr, ByRef objPdfDoc As CPdfDoc, ByRef objLiveIPDDomDoc As AcrobatAccessLib.IPDDomDocument) As Boolean

        Dim blnResult As Boolean

        On Error GoTo GetIPDDomDocByHwnd_Error

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 4, genmTraceLineColor.genmTraceLineColor_Blue)
                Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound param -> (hwndAVPageView='" & Hex(hwndAVPageView.ToInt32()) & "')", 4, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Blue, True, False)
            End If
        End If

        blnResult = False
        objPdfDoc = Nothing
        objLiveIPDDomDoc = Nothing

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BEF attempting to get the PDF Doc.", 4, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Blue, True, False)
        End If

        Dim objLocalPdfDoc As CPdfDoc
        ' The key must be formed exactly as in AddPdfDocByObject. If the lookup raises for an
        ' unknown key, Resume Next leaves objLocalPdfDoc Nothing and the function returns False,
        ' just as when Nothing is returned.
        objLocalPdfDoc = CType(ItemByKey(CStr(hwndAVPageView)), CPdfDoc)

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "AFT attempting to get the PDF Doc.", 4, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Blue, True, False)
        End If

        If objLocalPdfDoc Is Nothing Then
            'The CPdfDoc object for the target node hasn't yet been created.
            'So don't try to look it up, just bail....
        Else
            'Found the matching CPdfDoc object.
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "FOUND the CPdfDoc object that MATCHES the Target Handle!", 4, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Blue, True, False)
            End If

            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BEF getting objLocalPdfDoc.", 4, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Blue, True, False)
            End If

            objPdfDoc = objLocalPdfDoc

            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "AFT getting objLocalPdfDoc.", 4, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Blue, True, False)
            End If

            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "BEF getting objLocalPdfDoc.PdfDocument.", 4, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Blue, True, False)
            End If

            objLiveIPDDomDoc = objLocalPdfDoc.LiveIPDDomDoc

            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "AFT getting objLocalPdfDoc.PdfDocument.", 4, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Blue, True, False)
            End If

            blnResult = True
        End If

        ' Do this "On Error Resume Next" so we won't get a possible Error 91 - 'Object variable or With block variable not set'
        On Error Resume Next

        objLocalPdfDoc = Nothing
        GetIPDDomDocByHwnd = blnResult

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 4, genmTraceLineColor.genmTraceLineColor_Blue)
        End If

        Exit Function

GetIPDDomDocByHwnd_Error:

        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 4, genmTraceLineColor.genmTraceLineColor_Red)
        End If

        ' If an error occurs, we always try to continue execution with the next statement.
        Resume Next

    End Function

    ''' <summary>
    ''' Finds the single accessibility node under a screen point in the given page view. Returns
    ''' False, with objIPDDomNode Nothing, when the page view is not in the collection or nothing is
    ''' hit.
    ''' </summary>
    Public Function GetIPDDomNodeAtPoint(ByVal hwndAVPageView As IntPtr,
                                         ByVal intScreenX As Integer, ByVal intScreenY As Integer,
                                         ByRef objIPDDomNode As AcrobatAccessLib.IPDDomNode,
                                         Optional ByRef intNodeLeft As Integer = 0, Optional ByRef intNodeTop As Integer = 0,
                                         Optional ByRef intNodeWidth As Integer = 0, Optional ByRef intNodeHeight As Integer = 0) As Boolean

        'PREP WORK:
        '1.	Declare our flags and local variables.
        Dim blnResult As Boolean = False

        On Error GoTo GetIPDDomNodeAtPoint_Error

        'Clean the AccIterm from before.
        objIPDDomNode = Nothing

        'Declare our object and the variables.
        Dim objPdfDoc As CPdfDoc = Nothing
        Dim objLiveIPDDomDoc As AcrobatAccessLib.IPDDomDocument = Nothing

        Dim objIPDDomNodeCandidate As AcrobatAccessLib.IPDDomNode = Nothing
        Dim intTestChildCount As Integer = 0
        Dim intLoopCounter As Integer
        Dim objCandidateNodes As CPdfNodes = Nothing

        'Now obtain an AcrobatAccessLib.IPDDomDocument object reference (which is part of the target Acrobat Reader VirtualPDDomAugmentor window).
        If Not Me.GetIPDDomDocByHwnd(hwndAVPageView, objPdfDoc, objLiveIPDDomDoc) Then

        Else
            '2.	Initialize our local node candidate collectioon.
            objCandidateNodes = New CPdfNodes()

            'Now check if we have any direct child nodes present within our container node.
            intTestChildCount = objLiveIPDDomDoc.GetChildCount()

            'Loop through the child nodes and check for 'HIT' conditions.
            For intLoopCounter = 1 To intTestChildCount
                'Get the current child node.
                objIPDDomNodeCandidate = objLiveIPDDomDoc.GetChild(intLoopCounter - 1)

                ' Only children of a hit node are searched, so a node lying outside the bounds of
                ' its parent is never found. Candidates are collected depth first, each parent
                ' before its children.
                If objIPDDomNodeCandidate IsNot Nothing Then
                    'Check if the child node is a hit for the screen coords.
                    If NodeHitTest(objIPDDomNodeCandidate, intScreenX, intScreenY) Then
                        'Node was HIT. So add the node to the collection.
                        objCandidateNodes.AddPdfNode(objIPDDomNodeCandidate)

                        'Call the routine to check for candidate nodes present beneath this 'HIT' (recursing).
                        GetChildNodeCandidates(objIPDDomNodeCandidate, intScreenX, intScreenY, objCandidateNodes)
                    End If
                End If
            Next

            '3.	After we perform all of the child node candidate processing, we pick the 'Top' node as the primary target (singular).
            'Trim the candidate nodes and get the 'ApPicked' top node (if any).
            objIPDDomNode = TrimCandidates(objCandidateNodes, intScreenX, intScreenY)

            'Check that we have a valid 'TopAppick' node object!
            If objIPDDomNode IsNot Nothing Then
                ' The optional bounds are filled only on success. On failure they keep whatever
                ' values the caller passed in.
                objIPDDomNode.GetLocation(intNodeLeft, intNodeTop, intNodeWidth, intNodeHeight)
                blnResult = True
            End If
        End If

        ' Do this "On Error Resume Next" so we won't get a possible Error 91 - 'Object variable or With block variable not set'
        On Error Resume Next

        'Exit this function.
        GetIPDDomNodeAtPoint = blnResult

        Exit Function

GetIPDDomNodeAtPoint_Error:

        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.genmTraceLineColor_Red)
        End If

        ' If an error occurs, we always try to continue execution with the next statement.
        Resume Next

    End Function

    ''' <summary>
    ''' Returns False if the base lookup raises, since the function result is never set on that
    ''' path.
    ''' </summary>
    Public Function ItemExistsByKey(ByVal strKey As String) As Boolean
        Try
            ItemExistsByKey = MyBase.ItemExists(strKey)
        Catch oException As Exception
        End Try
    End Function

    Public Function ItemExistsByPosIndex(ByVal intPositionIndex As Integer) As Boolean

        Try
            ItemExistsByPosIndex = MyBase.ItemExists(intPositionIndex)
        Catch oException As Exception
        End Try
    End Function

    ''' <summary>
    ''' Point-in-rectangle test against the node's screen bounds from GetLocation. Edges count as
    ''' inside: with left 100 and width 50, X from 100 through 150 hits and 151 misses. Returns
    ''' False for a Nothing node or when GetLocation raises.
    ''' </summary>
    Public Function NodeHitTest(ByVal objIPDDomNode As AcrobatAccessLib.IPDDomNode, ByVal intScreenX As Integer, ByVal intScreenY As Integer) As Boolean

        Dim blnResult As Boolean = False
        Dim intLeft As Integer = 0
        Dim intTop As Integer = 0
        Dim intWidth As Integer = 0
        Dim intHeight As Integer = 0
        Dim intRight As Integer = 0
        Dim intBottom As Integer = 0

        On Error GoTo NodeHitTest_Error

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.genmTraceLineColor_Black)
                Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Inbound params -> (intScreenX=" & intScreenX.ToString() & ")(intScreenY=" & intScreenY.ToString() & ")", 0, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)
            End If
        End If

        If objIPDDomNode Is Nothing Then
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "objIPDDomNode is NOTHING -> Exiting", 0, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)
            End If
        Else
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "objIPDDomNode is NOT Nothing.", 0, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)
            End If

            'Obtain the screen rectangle bounds of the node.
            objIPDDomNode.GetLocation(intLeft, intTop, intWidth, intHeight)

            ' Because right is left + width and the test is inclusive, a zero-width node still
            ' hits on its left edge.
            intRight = intLeft + intWidth
            intBottom = intTop + intHeight

            'IF test to check if the screen coords are within the bounds of the current node OR NOT.
            If intScreenX < intLeft Or intScreenX > intRight Or
                    intScreenY < intTop Or intScreenY > intBottom Then
                'No
            Else
                'Yes
                If Me.mobjDiagnostics IsNot Nothing Then
                    If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Node HIT! -> Set blnResult=True", 0, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)
                End If
                blnResult = True
            End If
        End If

NodeHitTest_Exit:
        ' Do this "On Error Resume Next" so we won't get a possible Error 91 - 'Object variable or With block variable not set'
        On Error Resume Next

        NodeHitTest = blnResult

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then
                Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Returning " & blnResult, 0, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)

                Me.mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.genmTraceLineColor_Black)
            End If
        End If

        Exit Function

NodeHitTest_Error:

        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.genmTraceLineColor_Red)
        End If

        GoTo NodeHitTest_Exit

    End Function

    ''' <summary>
    ''' Starts Acrobat or Reader on a file. Returns False with strErrMsg set when the viewer choice
    ''' is not one of the two, the file does not exist, or the process cannot be started. True means
    ''' only that the process was started; the new document is not added here.
    ''' </summary>
    Public Function OpenPDF(ByVal strPdfFilePath As String, ByVal venmPdfApp As genmPdfApp, ByRef strErrMsg As String) As Boolean

        Dim blnResult As Boolean = False

        On Error GoTo OpenPDF_Error

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.genmTraceLineColor_Black)
        End If

        'Validate our inbounds first...
        If Not venmPdfApp = genmPdfApp.genmPdfApp_Acrobat And Not venmPdfApp = genmPdfApp.genmPdfApp_AcroRead32 Then
            strErrMsg = "Please specify the application to use to open the PDF."
            GoTo OpenPDF_Exit
        End If

        'Check that the file exists?
        If FileIO.FileSystem.FileExists(strPdfFilePath) = False Then
            strErrMsg = "Unable to open the PDF file because the file does not exist."
            GoTo OpenPDF_Exit
        End If


        Select Case venmPdfApp
            Case genmPdfApp.genmPdfApp_Acrobat
                ' The handler is switched to OpenPDF_Error2 only around Process.Start, so a launch
                ' failure is reported as the viewer not being installed instead of being resumed
                ' past. The normal handler is restored right after.
                On Error GoTo OpenPDF_Error2
                ' The path is wrapped in double quotes so that a path containing spaces reaches
                ' the viewer as one argument. The executable is given by name, not by full path.
                Process.Start("acrobat", Chr(34) & strPdfFilePath & Chr(34))
                On Error GoTo OpenPDF_Error

            Case genmPdfApp.genmPdfApp_AcroRead32
                On Error GoTo OpenPDF_Error2
                Process.Start("AcroRd32", Chr(34) & strPdfFilePath & Chr(34))
                On Error GoTo OpenPDF_Error

        End Select

        ' Raised as soon as Process.Start returns, when the viewer may not have opened its window
        ' yet.
        RaiseEvent RefreshPdfDocsEvent()

        blnResult = True

OpenPDF_Exit:

        ' Do this "On Error Resume Next" so we won't get a possible Error 91 - 'Object variable or With block variable not set'
        On Error Resume Next

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.genmTraceLineColor_Black)
        End If

        OpenPDF = blnResult

        Exit Function

' Only reached from a failed Process.Start, and always returns False through OpenPDF_Exit.
OpenPDF_Error2:
        ' Do this "On Error Resume Next" so we won't get a possible Error 91 - 'Object variable or With block variable not set'
        On Error Resume Next
        Select Case venmPdfApp
            Case genmPdfApp.genmPdfApp_Acrobat
                strErrMsg = "Unable to open the PDF because Adobe Acrobat is not installed."
                GoTo OpenPDF_Exit

            Case genmPdfApp.genmPdfApp_AcroRead32
                strErrMsg = "Unable to open the PDF because Adobe Reader is not installed."
                GoTo OpenPDF_Exit

            Case Else
                strErrMsg = "Unable to open the PDF because a PDF viewer."
                GoTo OpenPDF_Exit
        End Select


OpenPDF_Error:

        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.genmTraceLineColor_Red)
        End If

        ' If an error occurs, we always try to continue execution with the next statement.
        Resume Next


    End Function

    ''' <summary>
    ''' Linear scan comparing AVPageViewHwnd on each document, not a key lookup. Returns False when
    ''' nothing matches, because the function result is never set on that path.
    ''' </summary>
    Public Shadows Function PdfDocExistsFromHwnd(ByVal hwndAVPageView As IntPtr) As Boolean

        On Error GoTo PdfDocExistsFromHwnd_Error

        Dim objPdfDoc As CPdfDoc

        For Each objPdfDoc In Me
            If objPdfDoc.AVPageViewHwnd = hwndAVPageView Then
                PdfDocExistsFromHwnd = True
                Exit For
            End If
        Next

        ' Do this "On Error Resume Next" so we won't get a possible Error 91 - 'Object variable or With block variable not set'
        On Error Resume Next

        Exit Function


        ' Set the error trap.
PdfDocExistsFromHwnd_Error:

        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.genmTraceLineColor_Red)
        End If

        ' If an error occurs, we always try to continue execution with the next statement.
        Resume Next


    End Function

    ''' <summary>
    ''' Only raises RefreshPdfDocsEvent. It does not rescan windows or change the collection.
    ''' </summary>
    Public Sub RefreshPdfDocs()
        'Raise the event to indicate to our Clients that we are about to update the properties
        'of the detail fields in our ListView object.

        On Error GoTo RefreshPdfDocs_Error

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.genmTraceLineColor_Black)
        End If

        RaiseEvent RefreshPdfDocsEvent()

        ' Do this "On Error Resume Next" so we won't get a possible Error 91 - 'Object variable or With block variable not set'
        On Error Resume Next

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.genmTraceLineColor_Black)
        End If

        ' If no error occurs, we exit normally.
        Exit Sub

RefreshPdfDocs_Error:

        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.genmTraceLineColor_Red)
        End If

        ' If an error occurs, we always try to continue execution with the next statement.
        Resume Next

    End Sub

    ''' <summary>
    ''' Removes the document keyed by the given page view handle, and returns False at once for a
    ''' zero handle. Tracing here, including the error trace, happens only when LogHookedMsgs is
    ''' also on. Only the collection entry is removed; PdfConnections is not told, unlike in
    ''' RemovePdfDocByObject.
    ''' </summary>
    Public Function RemovePdfDocByHwnd(ByVal hwndPdfDocument As IntPtr) As Boolean
        On Error GoTo RemovePdfDocByHwnd_Error

        RemovePdfDocByHwnd = False
        Dim objDiag As EvlaRo.CDiag = Me.mobjDiagnostics
        If hwndPdfDocument = IntPtr.Zero Then
            Exit Function
        Else
            ' The key is built with CStr, the same format used when adding.
            If ItemExistsByKey(CStr(hwndPdfDocument)) Then
                If objDiag IsNot Nothing AndAlso (objDiag.IsTraceOn And objDiag.LogHookedMsgs) Then
                    objDiag.AddTraceDivider("*", 2, 100, genmTraceLineColor.genmTraceLineColor_Black)
                    objDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "CPdfDoc obj (hwndPdfDocument=" & Hex(hwndPdfDocument.ToInt32()) & ") EXISTS in the collection -> " &
                                         "REMOVE the CPdfDoc object from the Collection!", 0, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)
                    objDiag.AddTraceDivider("*", 2, 100, genmTraceLineColor.genmTraceLineColor_Black)
                End If
                MyBase.Remove(CStr(hwndPdfDocument))
                RemovePdfDocByHwnd = True
            Else
                If objDiag IsNot Nothing AndAlso (objDiag.IsTraceOn And objDiag.LogHookedMsgs) Then
                    objDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "CPdfDoc obj (hwndPdfDocument=" & Hex(hwndPdfDocument.ToInt32()) & ") does NOT exist in the collection -> " &
                                         "NOTHING to remove!", 0, genmTraceInfo.genmTrace_NoProcessingInfo, False, genmTraceLineColor.genmTraceLineColor_Black, True, False)
                End If
            End If
            objDiag = Nothing
        End If

RemovePdfDocByHwnd_Exit:
        ' Do this "On Error Resume Next" so we won't get a possible Error 91 - 'Object variable or With block variable not set'
        On Error Resume Next
        Exit Function

RemovePdfDocByHwnd_Error:

        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn AndAlso Me.mobjDiagnostics.LogHookedMsgs Then Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 1, genmTraceLineColor.genmTraceLineColor_Red)
        End If

        GoTo RemovePdfDocByHwnd_Exit


    End Function

    ''' <summary>
    ''' Finds the document holding this exact IPDDomDocument instance (compared with Is, not by
    ''' value), removes it, then clears its reference in PdfConnections. Stops at the first match,
    ''' and returns False when none matches.
    ''' </summary>
    Public Function RemovePdfDocByObject(ByVal objIPDDomDoc As AcrobatAccessLib.IPDDomDocument) As Boolean
        On Error GoTo RemovePdfDocByObject_Error

        RemovePdfDocByObject = False
        Dim objPdfDoc As CPdfDoc
        Dim intArrayPosition As Integer

        'Iterate through the collection and totally delete all IPDDomNode (CPdfNode) objects and the IPDDomDocument object stored
        'within the PDF's various documents...
        For intArrayPosition = 1 To MyBase.Count
            ' Get a reference to the object.
            objPdfDoc = Me.PdfDoc(intArrayPosition)
            ' Check if the objIPDDomDoc is the same one in the Connection object
            'Only release this connection if the IPDDomDocRef matches the reference.
            If objIPDDomDoc Is objPdfDoc.LiveIPDDomDoc Then
                ' Remove the PdfDoc object entirely from the collection.
                MyBase.RemoveAt(intArrayPosition)
                ' Runs after the removal. The instance is still held by objIPDDomDoc, so it can
                ' still be passed here.
                mobjPdfConnections.ClearIPDDomDocRef(objIPDDomDoc)
                RemovePdfDocByObject = True
                Exit For
            End If
        Next intArrayPosition

        ' Do this "On Error Resume Next" so we won't get a possible Error 91 - 'Object variable or With block variable not set'
        On Error Resume Next

        objPdfDoc = Nothing

        Exit Function


RemovePdfDocByObject_Error:

        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.genmTraceLineColor_Red)
        End If

        ' If an error occurs, we always try to continue execution with the next statement.
        Resume Next


    End Function

    ' **********************************************************************
    ' PRIVATE UTILITY FUNCTIONS / SUBROUTINES
    ' **********************************************************************
    Private Function IsFormFieldNode(ByRef objIPDDomNode As AcrobatAccessLib.IPDDomNode) As Boolean

        ' True only for the eight form field node types listed below. A Nothing node or an error
        ' returns False.
        Dim blnResult As Boolean = False
        Dim enumNodeType As genmPDFDomNodeType = genmPDFDomNodeType.genmPDFDomNodeType_Invalid

        On Error GoTo IsFormFieldNode_Error

        If objIPDDomNode Is Nothing Then
            'Do nothing...
            'The blnResult flag is already set = False.
        Else
            'Cast the objIPDDomNode.GetType() value to an active genmPDFDomNodeType enumeration member.
            enumNodeType = CType(objIPDDomNode.GetType(), genmPDFDomNodeType)

            ' GetType above is the IPDDomNode member returning the node type code, not
            ' Object.GetType. The cast maps that code onto genmPDFDomNodeType.
            Select Case enumNodeType
                Case genmPDFDomNodeType.genmPDFDomNodeType_TextField,
                        genmPDFDomNodeType.genmPDFDomNodeType_Button,
                        genmPDFDomNodeType.genmPDFDomNodeType_Checkbox,
                        genmPDFDomNodeType.genmPDFDomNodeType_RadioButton,
                        genmPDFDomNodeType.genmPDFDomNodeType_RadioGroup,
                        genmPDFDomNodeType.genmPDFDomNodeType_ComboBox,
                        genmPDFDomNodeType.genmPDFDomNodeType_ListBox,
                        genmPDFDomNodeType.genmPDFDomNodeType_Signature
                    blnResult = True

            End Select

        End If


IsFormFieldNode_Exit:

        ' Do this "On Error Resume Next" so we won't get a possible Error 91 - 'Object variable or With block variable not set'
        On Error Resume Next

        IsFormFieldNode = blnResult

        Exit Function


IsFormFieldNode_Error:

        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.genmTraceLineColor_Red)
        End If

        GoTo IsFormFieldNode_Exit


    End Function

    ''' <summary>
    ''' Appends every descendant of objIPDDomNode that contains the point, recursing only into hit
    ''' children, so recursion depth follows tree depth. An error on one child is traced, and the
    ''' loop continues with the next child.
    ''' </summary>
    Private Sub GetChildNodeCandidates(ByVal objIPDDomNode As AcrobatAccessLib.IPDDomNode, ByVal intScreenX As Integer, ByVal intScreenY As Integer, ByRef objCandidateNodes As CPdfNodes)

        Dim intTestChildCount As Integer = 0
        Dim objIPDDomNodeCandidate As AcrobatAccessLib.IPDDomNode = Nothing
        Dim intLoopCounter As Integer = 0

        On Error GoTo GetChildNodeCandidates_Error

        If objIPDDomNode Is Nothing Then
            'Do nothing...
        Else
            'Get a count of the number of child nodes.
            intTestChildCount = objIPDDomNode.GetChildCount()

            'Loop through the child nodes and check for 'HIT' conditions.
            For intLoopCounter = 1 To intTestChildCount
                'Get the current child node.
                objIPDDomNodeCandidate = objIPDDomNode.GetChild(intLoopCounter - 1)

                If objIPDDomNodeCandidate IsNot Nothing Then
                    'Check if the child node is a hit for the screen coords.
                    If NodeHitTest(objIPDDomNodeCandidate, intScreenX, intScreenY) Then
                        'Node was HIT. So add the node to the collection.
                        objCandidateNodes.AddPdfNode(objIPDDomNodeCandidate)

                        'Call the routine itself (recursing) to check for more child objects beneath this 'HIT'.
                        GetChildNodeCandidates(objIPDDomNodeCandidate, intScreenX, intScreenY, objCandidateNodes)
                    End If
                End If
            Next

        End If


        ' Do this "On Error Resume Next" so we won't get a possible Error 91 - 'Object variable or With block variable not set'
        On Error Resume Next

        objIPDDomNodeCandidate = Nothing

        Exit Sub


GetChildNodeCandidates_Error:

        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.genmTraceLineColor_Red)
        End If

        ' If an error occurs, we always try to continue execution with the next statement.
        Resume Next

    End Sub

    ''' <summary>
    ''' Reduces the hit nodes to one. Only the highest class present survives: form fields, else
    ''' figures, else tables, else all hits remain. The remaining nodes are then narrowed by size.
    ''' Returns Nothing when the collection is Nothing or empty. The collection passed in is
    ''' modified.
    ''' </summary>
    Private Function TrimCandidates(ByRef objCandidateNodes As CPdfNodes, ByVal intScreenX As Integer, ByVal intScreenY As Integer) As AcrobatAccessLib.IPDDomNode

        'TRIMMING RULES:
        ' 1st TRIM rule: Form Field Objects are most important.
        '    We SPECIFICALLY look for the presence of any Form Field object within the collection.
        '    IF found, we trim all other object types out of the collection candidates EXCEPT the form field objects.
        ' 2nd TRIM rule: Figure objects are next most important.
        '    We SPECIFICALLY look for any presence of any Figure within the collection.
        '    IF found, we trim all other object types out of the collection candidates EXCEPT the figure object(s).
        ' 3rd TRIM rule: Table objects are next most important.
        '    We SPECIFICALLY look for any presence of any Table within the collection.
        '    IF found, we trim all other object types out of the collection candidates EXCEPT the table object(s).
        ' 4th TRIM rule: IF we have more than 1 item in the collection, we look for the 'SMALLEST' object that is still 'HIT'.
        '    We examine the dimensions of each object to check for which element has
        '    the smallest height or width dimensions.
        '    This is most likely the 'cell' or 'box' object that the user has selected.

        Dim blnResult As Boolean = False
        Dim objPdfNode As CPdfNode = Nothing
        Dim objItem As CPdfNode = Nothing
        Dim blnFoundFF As Boolean
        Dim blnFoundFG As Boolean
        Dim blnFoundTB As Boolean
        Dim i As Integer

        On Error GoTo TrimCandidates_Error

        If objCandidateNodes Is Nothing Then
            'Cannot process - the object is Nothing...
            'Keep the default return value of 'False' for the function.
        Else
            'Check for the presence of Form Field node objects.
            For Each objItem In objCandidateNodes
                If IsFormFieldNode(objItem.LiveIPDDomNode) Then
                    blnFoundFF = True
                    Exit For
                End If
            Next

            ' Removal walks from Count down to 1 so that deleting an item does not shift the items
            ' still to be visited.
            If blnFoundFF Then
                'Remove all nodes that are NOT Form Field objects.
                For i = objCandidateNodes.Count To 1 Step -1
                    objItem = objCandidateNodes.Item(i)
                    If IsFormFieldNode(objItem.LiveIPDDomNode) Then
                        'Keep the node where it is.
                        'NOTE: because it is already a FormField object.
                    Else
                        'Remove the node from the 'HIT TEST' candidate collection because it is NOT a FormField object.

                        objCandidateNodes.RemovePdfNodeByObject(objItem.LiveIPDDomNode)
                    End If
                Next
            End If

            'Now, if we have NOT found Form Field objects, we need to check for the presence of FIGURE objects.
            If Not blnFoundFF Then
                'Check for the presence of FIGURE node objects.
                For Each objItem In objCandidateNodes
                    ' Figures are considered only when no form field was hit. Once a class is
                    ' found, the later classes are not checked.
                    If objItem.LiveIPDDomNode.GetType = genmPDFDomNodeType.genmPDFDomNodeType_Figure Then
                        blnFoundFG = True
                        Exit For
                    End If
                Next

                If blnFoundFG Then
                    'Remove all nodes that are NOT FIGURE objects.
                    For i = objCandidateNodes.Count To 1 Step -1
                        objItem = objCandidateNodes.Item(i)
                        If objItem.LiveIPDDomNode.GetType = genmPDFDomNodeType.genmPDFDomNodeType_Figure Then
                            'Keep the node where it is.
                            'NOTE: because it is already a FIGURE object.
                        Else
                            'Remove the node from the 'HIT TEST' candidate collection because it is NOT a FIGURE object.

                            objCandidateNodes.RemovePdfNodeByObject(objItem.LiveIPDDomNode)
                        End If
                    Next
                End If
            End If

            'Now, if we have neither Form Field NOR FIGURE objects, we still need to check for the presence of TABLE objects.
            If Not blnFoundFF And Not blnFoundFG Then
                'Check for the presence of TABLE node objects.
                For Each objItem In objCandidateNodes
                    If objItem.LiveIPDDomNode.GetType = genmPDFDomNodeType.genmPDFDomNodeType_Table Then
                        blnFoundTB = True
                        Exit For
                    End If
                Next

                If blnFoundTB Then
                    'Remove all nodes that are NOT TABLE objects.
                    For i = objCandidateNodes.Count To 1 Step -1
                        objItem = objCandidateNodes.Item(i)
                        If objItem.LiveIPDDomNode.GetType = genmPDFDomNodeType.genmPDFDomNodeType_Table Then
                            'Keep the node where it is.
                            'NOTE: because it is already a TABLE object.
                        Else
                            'Remove the node from the 'HIT TEST' candidate collection because it is NOT a TABLE object.

                            objCandidateNodes.RemovePdfNodeByObject(objItem.LiveIPDDomNode)
                        End If
                    Next
                End If
            End If

            'Check the number of items remaining in the collection.
            Select Case objCandidateNodes.Count
                ' Leaves blnResult False, so the exit block returns Nothing.
                Case 0
                    'This case should never be possible!
                    GoTo TrimCandidates_Exit
                Case 1
                    'We only have 1 item in the collection.
                    'This is the 'closest' object to the manual accessibility selection underneath the cursor during the mouse click event.
                    'So select this element as the object to display.
                    objPdfNode = objCandidateNodes.Item(1)

                Case Is > 1
                    'We still have more than 1 item in the collection.
                    'We return the 'top' most (i.e. smallest square dimensions) of the remaining items in the collection.
                    Dim intLeftA As Integer = 0
                    Dim intTopA As Integer = 0
                    Dim intWidthA As Integer = 0
                    Dim intHeightA As Integer = 0
                    Dim intLeftB As Integer = 0
                    Dim intTopB As Integer = 0
                    Dim intWidthB As Integer = 0
                    Dim intHeightB As Integer = 0

                    For Each objItem In objCandidateNodes
                        'Obtain a ref to the 1st object in the collection.
                        If objPdfNode Is Nothing Then
                            objPdfNode = objItem
                        Else
                            objItem.LiveIPDDomNode.GetLocation(intLeftA, intTopA, intWidthA, intHeightA)
                            objPdfNode.LiveIPDDomNode.GetLocation(intLeftB, intTopB, intWidthB, intHeightB)
                            ' A candidate replaces the current pick if it is narrower or shorter,
                            ' not smaller in area. For example, with a current pick of 200 × 50, a
                            ' candidate of 100 × 80 wins. A later 150 × 40 candidate would then
                            ' win back on height, so the result can depend on collection order.
                            If intWidthA < intWidthB Or intHeightA < intHeightB Then
                                objPdfNode = objItem
                            End If
                        End If
                    Next
            End Select

            blnResult = True
        End If


TrimCandidates_Exit:

        ' Do this "On Error Resume Next" so we won't get a possible Error 91 - 'Object variable or With block variable not set'
        On Error Resume Next
        If blnResult = False Then
            objPdfNode = Nothing
        Else
            'Do nothing...
            'Keep the PDF Node object.
        End If
        objItem = Nothing

        ' When objPdfNode is Nothing this line raises. On Error Resume Next skips it, and the
        ' function returns Nothing.
        TrimCandidates = objPdfNode.LiveIPDDomNode

        Exit Function


TrimCandidates_Error:

        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn Then Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrNumber, strErrDescription, 0, genmTraceLineColor.genmTraceLineColor_Red)
        End If

        ' If an error occurs, we always try to continue execution with the next statement.
        Resume Next


    End Function

End Class
