' Wraps one live AcrobatAccessLib IPDDomNode and answers questions about it: its screen rectangle,
' its one-based position among all siblings or among siblings of its own type, its node type, and
' a caption or text with line breaks removed. The LiveIPDDomNode setter also caches the node's
' IAccessible, which MySetFocus needs in order to move keyboard focus. PopulateFamilyTree walks
' GetParent upward and fills the ancestor collection that AncestorCount and Ancestors expose. It
' must therefore be called after the node is set, and again whenever the node is replaced. The
' members that read the node trap their errors and, when a diagnostics object is attached with
' tracing on, log them. They then fall back to zero, False, an empty string or the -1 type value
' rather than raising.
Option Strict On
Option Explicit On

Imports AcrobatAccessLib
Imports GalvoTra
Imports FTTimer

''' <summary>
''' ComClass exposes this class and its public members to COM clients as well as to .NET callers.
''' </summary>
<Microsoft.VisualBasic.ComClass()> Public Class CPdfNode
    '
    '   This class tries to correct any discrepancies in how the AcrobatAccessLib functions
    '   are organized or named. It also provides some convenience functions (i.e.,
    '   array-manipulating functions and text-reconstituting functions) to remove clutter
    '   from the modules that use this class.

    '   Finally, this class contains "native" (non-AcrobatAccessLib) PDF Node properties
    '   other than the .LiveIPDDomNode itself.

    '   This class's primary private const is a variable named "CHILDID_SELF" with a value
    '   of "0".

    '   The private member 'mobjLiveIAccessible' is initiated in the LiveIPDDomNode
    '   property setter.


    Private Const CHILDID_SELF As Integer = 0

    ''' <summary>
    ''' Selection flags for IAccessible.accSelect, each a separate bit so they can be combined with
    ''' Or; MySetFocus passes SELFLAG_TAKEFOCUS together with CHILDID_SELF, which targets the object
    ''' itself rather than one of its children.
    ''' </summary>
    Private Const SELFLAG_NONE As Integer = &H0
    Private Const SELFLAG_TAKEFOCUS As Integer = &H1
    Private Const SELFLAG_TAKESELECTION As Integer = &H2
    Private Const SELFLAG_EXTENDSELECTION As Integer = &H4
    Private Const SELFLAG_ADDSELECTION As Integer = &H8
    Private Const SELFLAG_REMOVESELECTION As Integer = &H10

    Private mobjAncestors As CPdfNodes '  Node which is an Array of AcrobatAccessLib
    '                             IPDDomNodes reflecting all ancestors above
    '                             the Node in question "LiveIPDDomNode". These
    '                             AcrobatAccessLib IPDDomNodes were returned by said
    '                             library via the IPDDomNode GetParent method.

    Private mobjDiagnostics As EvlaRo.CDiag
    Private mobjLiveIPDDomNode As IPDDomNode '           The reference to an instantiated
    '                             AcrobatAccessLib IPDDomNode object that was passed by the
    '                             calling module. The node represented by this library
    '                             object is indeed the LIVE / CURRENT-IN-MEMORY node.

    Private mobjLiveIAccessible As Accessibility.IAccessible

    ''' <summary>
    ''' Stored and returned by PdfDoc only; no member of this class reads it.
    ''' </summary>
    Private mobjPdfDoc As CPdfDoc

    ReadOnly Property AncestorCount As Integer '                            Node which will
    '                             calculate the number of Ancestors above
    '                             the live Node in question "LiveIPDDomNode".

    Get
        ' Returns 0 when no live node is set or the collection is Nothing (as after a failed
        ' constructor). Otherwise it reports however many parents the last PopulateFamilyTree
        ' collected, which is not updated by assigning a new live node.
        Dim lngAncestorCount As Integer

        lngAncestorCount = 0
        '
        On Error GoTo PROC_ERR
        '
        If mobjLiveIPDDomNode Is Nothing Then
            ' do nothing
        ElseIf mobjAncestors Is Nothing Then
            ' do nothing
        Else
            lngAncestorCount = mobjAncestors.Count
        End If
        '
        On Error Resume Next
        ' Trapping is switched to Resume Next before the result is assigned, so nothing after this
        ' point can jump back into PROC_ERR.
        AncestorCount = lngAncestorCount
        '
        Exit Property
        '
PROC_ERR:
        ' Shared handler pattern: the error is logged only when a diagnostics object is attached
        ' and its trace is on. Resume Next then continues with the statement after the one that
        ' failed, so the getter still returns the zero it started with.
        Dim objErr As ErrObject
        objErr = Err
        With objErr
            If (mobjDiagnostics IsNot Nothing) Then
                If (mobjDiagnostics.IsTraceOn) Then
                    mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, .Number, .Description)
                End If
            End If
        End With
        '
        Resume Next
    End Get
    End Property

    ''' <summary>
    ''' The setter replaces the held collection outright; a later PopulateFamilyTree empties and
    ''' refills whichever collection is held at that time.
    ''' </summary>
    Property Ancestors() As CPdfNodes '                     Node which is an Array of AcrobatAccessLib
    '                             IPDDomNodes reflecting all ancestors above
    '                             the Node in question "LiveIPDDomNode". These
    '                             AcrobatAccessLib IPDDomNodes were returned by said
    '                             library via the IPDDomNode GetParent method.

    Get
        Return mobjAncestors
    End Get
    Set(ByVal value As CPdfNodes)
        mobjAncestors = value
    End Set
    End Property

    ReadOnly Property Bottom As Integer

    Get
        Dim lngBottom As Integer
        Dim intX As Integer
        Dim intY As Integer
        Dim intW As Integer
        Dim intH As Integer

        lngBottom = 0
        '
        On Error GoTo PROC_ERR
        '
        If mobjLiveIPDDomNode Is Nothing Then
            ' do nothing
        Else
            ' GetLocation fills X, Y, width and height into the four locals; the bottom edge is Y
            ' plus height, so Y 100 and height 20 give 120.
            Call mobjLiveIPDDomNode.GetLocation(intX, intY, intW, intH)
            ' Integer addition is overflow-checked, so an overflow raises, is logged, and skips
            ' this assignment, leaving the result at 0.
            lngBottom = intY + intH
        End If
        '
        On Error Resume Next
        Bottom = lngBottom
        '
        Exit Property
        '
PROC_ERR:
        Dim objErr As ErrObject
        objErr = Err
        With objErr
            If (mobjDiagnostics IsNot Nothing) Then
                If (mobjDiagnostics.IsTraceOn) Then
                    mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, .Number, .Description)
                End If
            End If
        End With
        '
        Resume Next
    End Get
    End Property

    Property Diagnostics() As EvlaRo.CDiag

    Get
        Return mobjDiagnostics
    End Get
    Set(ByVal value As EvlaRo.CDiag)
        mobjDiagnostics = value
    End Set
    End Property

    ReadOnly Property Height As Integer

    Get
        Dim lngHeight As Integer
        Dim intX As Integer
        Dim intY As Integer
        Dim intW As Integer
        Dim intH As Integer

        lngHeight = 0
        '
        On Error GoTo PROC_ERR
        '
        If mobjLiveIPDDomNode Is Nothing Then
            ' do nothing
        Else
            ' Only the height from GetLocation is used. If the call fails, the handler resumes at
            ' the next line, which copies whatever intH holds, zero unless the call set it.
            Call mobjLiveIPDDomNode.GetLocation(intX, intY, intW, intH)
            lngHeight = intH
        End If
        '
        On Error Resume Next
        Height = lngHeight
        '
        Exit Property
        '
PROC_ERR:
        Dim objErr As ErrObject
        objErr = Err
        With objErr
            If (mobjDiagnostics IsNot Nothing) Then
                If (mobjDiagnostics.IsTraceOn) Then
                    mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, .Number, .Description)
                End If
            End If
        End With
        '
        Resume Next
    End Get
    End Property

    ReadOnly Property Left As Integer

    Get
        Dim lngLeft As Integer
        Dim intX As Integer
        Dim intY As Integer
        Dim intW As Integer
        Dim intH As Integer

        lngLeft = 0
        '
        On Error GoTo PROC_ERR
        '
        If mobjLiveIPDDomNode Is Nothing Then
            ' do nothing
        Else
            Call mobjLiveIPDDomNode.GetLocation(intX, intY, intW, intH)
            ' The left edge is the X value as GetLocation reports it, with no conversion between
            ' coordinate systems.
            lngLeft = intX
        End If
        '
        On Error Resume Next
        Left = lngLeft
        '
        Exit Property
        '
PROC_ERR:
        Dim objErr As ErrObject
        objErr = Err
        With objErr
            If (mobjDiagnostics IsNot Nothing) Then
                If (mobjDiagnostics.IsTraceOn) Then
                    mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, .Number, .Description)
                End If
            End If
        End With
        '
        Resume Next
    End Get
    End Property

    ReadOnly Property LikeSiblingNumber As Integer

    Get
        ' One-based rank of this node among the parent's children that share its node type,
        ' counted in child order. It is 0 when there is no live node, the node has no parent, or
        ' no like-typed child matches by IsSame.
        Dim lngAnswer As Integer
        '
        Dim objDomNodeParent As AcrobatAccessLib.IPDDomNode
        Dim objDomNodeSibling As AcrobatAccessLib.IPDDomNode
        Dim lngNumberOfSiblings As Integer
        Dim lngSelfSiblingOrdinal As Integer
        Dim objDomNodeTypeOfSelf As GalvoTra.genmPDFDomNodeType
        Dim lngLikeSiblingThatIsCountedOrderWise As Integer

        objDomNodeParent = Nothing
        objDomNodeSibling = Nothing
        lngNumberOfSiblings = 0
        lngSelfSiblingOrdinal = 0
        ' -1 cast to the enum is only a starting value; it is replaced by the live node's real
        ' type before any sibling is compared.
        objDomNodeTypeOfSelf = CType(-1, genmPDFDomNodeType)
        lngLikeSiblingThatIsCountedOrderWise = 0
        lngAnswer = 0
        '
        On Error GoTo PROC_ERR
        '
        If mobjLiveIPDDomNode Is Nothing Then
            ' do nothing
        Else
            objDomNodeTypeOfSelf = CType(mobjLiveIPDDomNode.GetType, genmPDFDomNodeType)
            objDomNodeParent = mobjLiveIPDDomNode.GetParent ' get parent
            If objDomNodeParent Is Nothing Then
                ' do nothing
            Else
                lngNumberOfSiblings = objDomNodeParent.GetChildCount ' Number of childern only
                For lngSelfSiblingOrdinal = 1 To lngNumberOfSiblings
                    ' GetChild takes a zero-based index while the loop counter runs from 1 to the
                    ' child count; with no children the loop body never runs.
                    objDomNodeSibling = objDomNodeParent.GetChild(lngSelfSiblingOrdinal - 1)
                    ' The type is tested before identity, so only like-typed children advance the
                    ' counter. For children typed P, Span, P, P with this node last, the counter
                    ' goes 1, 2, 3, and the answer is 3, while SiblingNumber gives 4.
                    If objDomNodeSibling.GetType = objDomNodeTypeOfSelf Then
                        lngLikeSiblingThatIsCountedOrderWise = lngLikeSiblingThatIsCountedOrderWise + 1
                        ' IsSame returns 1 when the sibling is the same underlying node as the
                        ' live one; the first match ends the search.
                        If objDomNodeSibling.IsSame(CType(mobjLiveIPDDomNode, AcrobatAccessLib.PDDom)) = 1 Then
                            lngAnswer = lngLikeSiblingThatIsCountedOrderWise
                            Exit For
                        End If
                    End If
                Next lngSelfSiblingOrdinal

            End If ' If objDomNodeParent Is Nothing Then
        End If ' If mobjLiveIPDDomNode Is Nothing Then
        '
        On Error Resume Next
        objDomNodeParent = Nothing ' Clear possibly allocated object reference variables.
        objDomNodeSibling = Nothing
        LikeSiblingNumber = lngAnswer
        '
        Exit Property
        '
PROC_ERR:
        Dim objErr As ErrObject
        objErr = Err
        With objErr
            If (mobjDiagnostics IsNot Nothing) Then
                If (mobjDiagnostics.IsTraceOn) Then
                    mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, .Number, .Description)
                End If
            End If
        End With
        '
        Resume Next
    End Get
    End Property

    Property LiveIPDDomNode() As AcrobatAccessLib.IPDDomNode
    '                             The reference to an instantiated AcrobatAccessLib
    '                             IPDDomNode object that was passed by the calling
    '                             module. The node represented by this library object is
    '                             indeed the LIVE / CURRENT-IN-MEMORY node.

    Get
        Return mobjLiveIPDDomNode
    End Get
    Set(ByVal value As AcrobatAccessLib.IPDDomNode)
        '
        On Error Resume Next
        '
        mobjLiveIPDDomNode = value
        ' The IAccessible is fetched once here and kept for MySetFocus. Errors in this setter are
        ' ignored without logging, and the ancestor collection is left as it was, so
        ' PopulateFamilyTree has to be called again afterwards.
        mobjLiveIAccessible = CType(mobjLiveIPDDomNode.GetIAccessible, Accessibility.IAccessible)
    End Set
    End Property

    Property PdfDoc() As CPdfDoc

    Get
        Return Me.mobjPdfDoc
    End Get
    Set(ByVal value As CPdfDoc)
        Me.mobjPdfDoc = value
    End Set
    End Property

    ReadOnly Property Right As Integer

    Get
        Dim lngRight As Integer
        Dim intX As Integer
        Dim intY As Integer
        Dim intW As Integer
        Dim intH As Integer

        lngRight = 0
        '
        On Error GoTo PROC_ERR
        '
        If mobjLiveIPDDomNode Is Nothing Then
            ' do nothing
        Else
            Call mobjLiveIPDDomNode.GetLocation(intX, intY, intW, intH)
            lngRight = intX + intW
        End If
        '
        On Error Resume Next
        Right = lngRight
        '
        Exit Property
        '
PROC_ERR:
        Dim objErr As ErrObject
        objErr = Err
        With objErr
            If (mobjDiagnostics IsNot Nothing) Then
                If (mobjDiagnostics.IsTraceOn) Then
                    mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, .Number, .Description)
                End If
            End If
        End With
        '
        Resume Next
    End Get
    End Property

    ReadOnly Property SiblingNumber As Integer

    Get
        ' One-based position among all of the parent's children regardless of type. A node without
        ' a parent, or one that no child matches, gets 0.
        Dim lngAnswer As Integer
        '
        Dim objDomNodeParent As AcrobatAccessLib.IPDDomNode
        Dim lngNumberOfSiblings As Integer
        Dim lngIndex As Integer

        objDomNodeParent = Nothing
        lngNumberOfSiblings = 0
        lngAnswer = 0
        '
        On Error GoTo PROC_ERR
        '
        If mobjLiveIPDDomNode Is Nothing Then
            ' do nothing
        Else
            '
            objDomNodeParent = mobjLiveIPDDomNode.GetParent ' get parent
            '
            If objDomNodeParent Is Nothing Then
                ' do nothing
            Else
                '
                lngNumberOfSiblings = objDomNodeParent.GetChildCount ' Number of childern only
                For lngIndex = 1 To lngNumberOfSiblings
                    ' The loop counter doubles as the answer, so the first child (index 0) yields
                    ' 1, and Exit For stops at the first child IsSame reports as identical.
                    If objDomNodeParent.GetChild(lngIndex - 1).IsSame(CType(mobjLiveIPDDomNode, AcrobatAccessLib.PDDom)) = 1 Then
                        lngAnswer = lngIndex
                        Exit For
                    End If
                Next lngIndex
                '
            End If ' If objDomNodeParent Is Nothing Then
        End If ' If mobjLiveIPDDomNode Is Nothing Then
        '
        On Error Resume Next
        SiblingNumber = lngAnswer
        '
        Exit Property
        '
PROC_ERR:
        Dim objErr As ErrObject
        objErr = Err
        With objErr
            If (mobjDiagnostics IsNot Nothing) Then
                If (mobjDiagnostics.IsTraceOn) Then
                    mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, .Number, .Description)
                End If
            End If
        End With
        '
        Resume Next
    End Get
    End Property

    ReadOnly Property Top As Integer

    Get
        Dim lngTop As Integer
        Dim intX As Integer
        Dim intY As Integer
        Dim intW As Integer
        Dim intH As Integer

        lngTop = 0
        '
        On Error GoTo PROC_ERR
        '
        If mobjLiveIPDDomNode Is Nothing Then
            ' do nothing
        Else
            Call mobjLiveIPDDomNode.GetLocation(intX, intY, intW, intH)
            lngTop = intY
        End If
        '
        On Error Resume Next
        Top = lngTop
        '
        Exit Property
        '
PROC_ERR:
        Dim objErr As ErrObject
        objErr = Err
        With objErr
            If (mobjDiagnostics IsNot Nothing) Then
                If (mobjDiagnostics.IsTraceOn) Then
                    mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, .Number, .Description)
                End If
            End If
        End With
        '
        Resume Next
    End Get
    End Property

    ReadOnly Property Width As Integer

    Get
        Dim lngWidth As Integer
        Dim intX As Integer
        Dim intY As Integer
        Dim intW As Integer
        Dim intH As Integer

        lngWidth = 0
        '
        On Error GoTo PROC_ERR
        '
        If mobjLiveIPDDomNode Is Nothing Then
            ' do nothing
        Else
            Call mobjLiveIPDDomNode.GetLocation(intX, intY, intW, intH)
            lngWidth = intW
        End If
        '
        On Error Resume Next
        Width = lngWidth
        '
        Exit Property
        '
PROC_ERR:
        Dim objErr As ErrObject
        objErr = Err
        With objErr
            If (mobjDiagnostics IsNot Nothing) Then
                If (mobjDiagnostics.IsTraceOn) Then
                    mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, .Number, .Description)
                End If
            End If
        End With
        '
        Resume Next
    End Get
    End Property

    Public Sub New()
        ' If creating the collection throws, the exception is swallowed and mobjAncestors stays
        ' Nothing. AncestorCount then returns 0, and Clear and PopulateFamilyTree log an error
        ' when they call Clear on it.
        Try
            mobjAncestors = New CPdfNodes
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Drops the live node and its cached IAccessible and empties the ancestor collection.
    ''' Diagnostics and PdfDoc are kept, so the object can be reused for another node.
    ''' </summary>
    Public Sub Clear()
        '
        On Error GoTo PROC_ERR
        '
        mobjLiveIPDDomNode = Nothing
        mobjLiveIAccessible = Nothing
        mobjAncestors.Clear()
        '
        On Error Resume Next
        '
        Exit Sub
        '
PROC_ERR:
        Dim objErr As ErrObject
        objErr = Err
        With objErr
            If (mobjDiagnostics IsNot Nothing) Then
                If (mobjDiagnostics.IsTraceOn) Then
                    mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, .Number, .Description)
                End If
            End If
        End With
        '
        Resume Next
    End Sub

    Public Function GetNodeType() As genmPDFDomNodeType
        Dim enmAnswer As genmPDFDomNodeType
        ' -1 cast to the enum is returned when no node is set or GetType fails, because the
        ' handler resumes past the assignment and leaves this value in place.
        enmAnswer = CType(-1, genmPDFDomNodeType)
        '
        On Error GoTo PROC_ERR
        If mobjLiveIPDDomNode Is Nothing Then
            ' do nothing
        Else
            ' The library's numeric type code is cast straight to the GalvoTra enum, so each
            ' comparison against enum members relies on the two using the same numbers.
            enmAnswer = CType(mobjLiveIPDDomNode.GetType, genmPDFDomNodeType)
        End If
        '
        On Error Resume Next
        GetNodeType = enmAnswer
        '
        Exit Function
        '
PROC_ERR:
        Dim objErr As ErrObject
        objErr = Err
        With objErr
            If (mobjDiagnostics IsNot Nothing) Then
                If (mobjDiagnostics.IsTraceOn) Then
                    mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, .Number, .Description)
                End If
            End If
        End With
        '
        Resume Next
    End Function

    ''' <summary>
    ''' Picks the text source by node type. Checkbox, radio button and paragraph nodes use
    ''' GetTextContent, and span nodes use MyGetTextContent, trimmed. Every other type, whether
    ''' listed below or falling to Case Else, uses GetValue.
    ''' </summary>
    Public Function MyGetCaption() As String
        Dim strInput As String
        Dim strAnswer As String
        Dim strTempChar2 As String
        Dim lngSubscript2 As Integer
        Dim enmNodeType As genmPDFDomNodeType

        strInput = ""
        strAnswer = ""
        strTempChar2 = ""
        enmNodeType = CType(-1, genmPDFDomNodeType)

        On Error GoTo PROC_ERR

        If mobjLiveIPDDomNode Is Nothing Then
            ' do nothing
        Else
            enmNodeType = GetNodeType()
            Select Case enmNodeType
                Case genmPDFDomNodeType.genmPDFDomNodeTypeActualText
                    strInput = mobjLiveIPDDomNode.GetValue()

                Case genmPDFDomNodeType.genmPDFDomNodeTypeCheckboxField
                    strInput = mobjLiveIPDDomNode.GetTextContent

                Case genmPDFDomNodeType.genmPDFDomNodeTypeDateField
                    strInput = mobjLiveIPDDomNode.GetValue()

                Case genmPDFDomNodeType.genmPDFDomNodeTypeEmailField
                    strInput = mobjLiveIPDDomNode.GetValue()

                Case genmPDFDomNodeType.genmPDFDomNodeTypeForm
                    strInput = mobjLiveIPDDomNode.GetValue()

                Case genmPDFDomNodeType.genmPDFDomNodeTypeHorizontalLayout
                    strInput = mobjLiveIPDDomNode.GetValue()

                Case genmPDFDomNodeType.genmPDFDomNodeTypeImageField
                    strInput = mobjLiveIPDDomNode.GetValue()

                Case genmPDFDomNodeType.genmPDFDomNodeTypeListField
                    strInput = mobjLiveIPDDomNode.GetValue()

                Case genmPDFDomNodeType.genmPDFDomNodeTypeNumericField
                    strInput = mobjLiveIPDDomNode.GetValue()

                Case genmPDFDomNodeType.genmPDFDomNodeTypeNumericTextBox
                    strInput = mobjLiveIPDDomNode.GetValue()

                Case genmPDFDomNodeType.genmPDFDomNodeTypespan
                    ' MyGetTextContent already removes carriage returns and line feeds; Trim here
                    ' also removes leading and trailing spaces, which MyGetTextContent keeps.
                    strInput = Trim(MyGetTextContent())

                Case genmPDFDomNodeType.genmPDFDomNodeTypeRadioButtonField
                    strInput = mobjLiveIPDDomNode.GetTextContent

                Case genmPDFDomNodeType.genmPDFDomNodeTypePath
                    strInput = mobjLiveIPDDomNode.GetValue()

                Case genmPDFDomNodeType.genmPDFDomNodeTypePhoneNumberField
                    strInput = mobjLiveIPDDomNode.GetValue()

                Case genmPDFDomNodeType.genmPDFDomNodeTypeParagraph
                    ' Paragraph text is taken raw, so unlike spans its line breaks and outer
                    ' spaces survive into the caption.
                    strInput = mobjLiveIPDDomNode.GetTextContent

                Case genmPDFDomNodeType.genmPDFDomNodeTypeSignature
                    strInput = mobjLiveIPDDomNode.GetValue()

                Case genmPDFDomNodeType.genmPDFDomNodeTypeTable
                    strInput = mobjLiveIPDDomNode.GetValue()

                Case genmPDFDomNodeType.genmPDFDomNodeTypeTextMultiline
                    strInput = mobjLiveIPDDomNode.GetValue()

                Case genmPDFDomNodeType.genmPDFDomNodeTypeTextField
                    strInput = mobjLiveIPDDomNode.GetValue()

                Case genmPDFDomNodeType.genmPDFDomNodeTypeTextRun
                    strInput = mobjLiveIPDDomNode.GetValue()

                Case Else
                    strInput = mobjLiveIPDDomNode.GetValue()

            End Select

            ' Checkbox and radio text is reduced to a Boolean word. Line breaks are removed, then
            ' the text is trimmed and upper-cased only for the comparison, so "Checked" followed
            ' by CR LF becomes "True" and " unchecked " becomes "False". Or evaluates both sides,
            ' which is harmless here.
            If enmNodeType = genmPDFDomNodeType.genmPDFDomNodeTypeCheckboxField Or
                enmNodeType = genmPDFDomNodeType.genmPDFDomNodeTypeRadioButtonField Then
                For lngSubscript2 = 1 To strInput.Length
                    strTempChar2 = Mid(strInput, lngSubscript2, 1)
                    ' Asc gives the character code; 10 is line feed and 13 is carriage return, and
                    ' each such character is dropped rather than replaced by a space.
                    If Asc(strTempChar2) <> 10 And Asc(strTempChar2) <> 13 Then
                        strAnswer = strAnswer & strTempChar2
                    End If
                Next lngSubscript2
                Select Case UCase(Trim(strAnswer))
                    Case "UNCHECKED"
                        strAnswer = "False"
                    Case "CHECKED"
                        strAnswer = "True"
                    ' Any other state text is logged and returned with its line breaks removed but
                    ' neither trimmed nor upper-cased.
                    Case Else
                        If mobjDiagnostics IsNot Nothing Then
                            If mobjDiagnostics.IsTraceOn Then
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Unexpected return CPDDomNode_CheckboxField or CPDDomNode_RadioButtonField value for ->[" & UCase(Trim(strAnswer)) & "].")
                            End If
                        End If
                End Select
            Else
                ' For all other node types the text from the Select Case is passed through
                ' unchanged, line breaks included.
                strAnswer = strInput
            End If ' If enmNodeType = genmPDFDomNodeType.genmPDFDomNodeTypeCheckboxField Or enmNodeType = genmPDFDomNodeType.genmPDFDomNodeTypeRadioButtonField Then
            '
        End If ' If mobjLiveIPDDomNode Is Nothing Then
        '
        On Error Resume Next
        MyGetCaption = strAnswer
        '
        Exit Function
        '
PROC_ERR:
        Dim objErr As ErrObject
        objErr = Err
        With objErr
            If (mobjDiagnostics IsNot Nothing) Then
                If (mobjDiagnostics.IsTraceOn) Then
                    mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, .Number, .Description)
                End If
            End If
        End With
        '
        Resume Next
    End Function

    ''' <summary>
    ''' Returns the node's text content with every carriage return and line feed deleted, not
    ''' replaced, so the words either side of a break run together. For example "ab" CR LF "cd"
    ''' becomes "abcd"; spaces and tabs, including those at the ends, are kept.
    ''' </summary>
    Public Function MyGetTextContent() As String
        Dim strUntrimmed As String
        Dim strAnswer As String
        Dim strTempChar As String
        Dim lngSubscript As Integer

        strUntrimmed = ""
        strAnswer = ""
        strTempChar = ""
        '
        On Error GoTo PROC_ERR
        If mobjLiveIPDDomNode Is Nothing Then
            ' do nothing
        Else
            strUntrimmed = mobjLiveIPDDomNode.GetTextContent
            ' The result is built one character at a time; an empty text content skips the loop
            ' and returns an empty string.
            For lngSubscript = 1 To strUntrimmed.Length
                strTempChar = Mid(strUntrimmed, lngSubscript, 1)
                If Asc(strTempChar) <> 10 And Asc(strTempChar) <> 13 Then
                    strAnswer = strAnswer & strTempChar
                End If
            Next lngSubscript

        End If ' If mobjLiveIPDDomNode Is Nothing Then
        '
        On Error Resume Next
        MyGetTextContent = strAnswer
        '
        Exit Function
        '
PROC_ERR:
        Dim objErr As ErrObject
        objErr = Err
        With objErr
            If (mobjDiagnostics IsNot Nothing) Then
                If (mobjDiagnostics.IsTraceOn) Then
                    mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, .Number, .Description)
                End If
            End If
        End With
        '
        Resume Next
    End Function

    ''' <summary>
    ''' Moves keyboard focus to the node through IAccessible.accSelect, then pauses for the given
    ''' number of milliseconds: 200 by default, none when the value is 0 or negative. It returns
    ''' True only when both steps finish, and False when no node or no cached IAccessible is held.
    ''' </summary>
    Public Function MySetFocus(Optional intMillisecondPauseAfterFocus As Integer = 200) As Boolean
        Dim blnAnswer As Boolean
        Dim objPause As CHighPerformanceTimer
        blnAnswer = False
        objPause = Nothing ' Initialize.
        '
        On Error GoTo PROC_ERR
        '
        If mobjLiveIPDDomNode Is Nothing Then
            ' do nothing
        ElseIf mobjLiveIAccessible Is Nothing Then
            ' do nothing
        Else
            '
            mobjLiveIAccessible.accSelect(SELFLAG_TAKEFOCUS, CHILDID_SELF) ' this portion of the
            '                                                        code works.

            If intMillisecondPauseAfterFocus > 0 Then
                ' A new timer is created per call and released at PROC_END, whether the pause
                ' finished or failed.
                objPause = New CHighPerformanceTimer
                objPause.Pause(intMillisecondPauseAfterFocus)
            End If
            blnAnswer = True
            '
        End If ' If mobjLiveIPDDomNode Is Nothing Then
        '
PROC_END:
        On Error Resume Next ' Needed to NOT generate an Error within this routine!!!
        objPause = Nothing
        MySetFocus = blnAnswer
        Exit Function
        '
PROC_ERR:
        ' Unlike the other handlers, this one jumps to PROC_END instead of resuming, so a failure
        ' in accSelect or in the pause skips setting True and the function returns False.
        Dim objErr As ErrObject
        objErr = Err
        With objErr
            If (mobjDiagnostics IsNot Nothing) Then
                If (mobjDiagnostics.IsTraceOn) Then
                    mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, .Number, .Description)
                End If
            End If
        End With
        '
        GoTo PROC_END
    End Function

    ''' <summary>
    ''' Rebuilds the ancestor collection by following GetParent from the live node until it returns
    ''' Nothing, adding the nearest parent first and the topmost last. A node two levels below a
    ''' parentless node yields two entries, its parent and then its grandparent. Without a live node
    ''' the existing collection is left untouched.
    ''' </summary>
    Public Sub PopulateFamilyTree()
        Dim objNextIPDDomNode As AcrobatAccessLib.IPDDomNode
        Dim objCurrentIPDDomNode As AcrobatAccessLib.IPDDomNode
        '
        objCurrentIPDDomNode = Nothing
        objNextIPDDomNode = Nothing
        '
        On Error GoTo PROC_ERR
        '
        If mobjLiveIPDDomNode Is Nothing Then
            ' do nothing
        Else
            '
            mobjAncestors.Clear()
            '
            objCurrentIPDDomNode = mobjLiveIPDDomNode
            Do
                ' Reset before each call: if GetParent fails, the handler resumes at the Nothing
                ' test with this still Nothing, which ends the walk. Otherwise it would hold the
                ' previous parent, which equals the current node, and re-add it endlessly.
                objNextIPDDomNode = Nothing
                objNextIPDDomNode = objCurrentIPDDomNode.GetParent
                If objNextIPDDomNode Is Nothing Then
                    '
                    Exit Do
                    '
                Else
                    Call mobjAncestors.AddPdfNode(objNextIPDDomNode)
                    objCurrentIPDDomNode = objNextIPDDomNode
                End If
            Loop Until objNextIPDDomNode Is Nothing
            '
        End If
        '
        On Error Resume Next
        objNextIPDDomNode = Nothing
        Exit Sub
        '
PROC_ERR:
        Dim objErr As ErrObject
        objErr = Err
        With objErr
            If (mobjDiagnostics IsNot Nothing) Then
                If (mobjDiagnostics.IsTraceOn) Then
                    mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, .Number, .Description)
                End If
            End If
        End With
        '
        Resume Next
    End Sub

    ''' <summary>
    ''' Returns True only for actual text, text field, span and text run nodes. Every other type
    ''' gives False, as does the case with no live node or a failing GetNodeType.
    ''' </summary>
    Public Function TrimByDefault() As Boolean
        Dim blnAnswer As Boolean
        blnAnswer = False

        On Error GoTo PROC_ERR
        If mobjLiveIPDDomNode Is Nothing Then
            ' do nothing
        Else
            Select Case GetNodeType()
                Case genmPDFDomNodeType.genmPDFDomNodeTypeActualText,
                     genmPDFDomNodeType.genmPDFDomNodeTypeTextField,
                     genmPDFDomNodeType.genmPDFDomNodeTypespan,
                     genmPDFDomNodeType.genmPDFDomNodeTypeTextRun
                    blnAnswer = True
                Case Else
                    ' do nothing
            End Select
        End If
        '
        On Error Resume Next
        TrimByDefault = blnAnswer
        '
        Exit Function
        '
PROC_ERR:
        Dim objErr As ErrObject
        objErr = Err
        With objErr
            If (mobjDiagnostics IsNot Nothing) Then
                If (mobjDiagnostics.IsTraceOn) Then
                    mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, .Number, .Description)
                End If
            End If
        End With
        '
        Resume Next
    End Function

End Class
