' Maps an MSHTML element, or a tag name and type given as strings, to a genmHtmlElemType value. It
' upper-cases the tag name and, for INPUT and BUTTON only, the type attribute, then matches them
' against a fixed table. A live element takes priority: its own tagName and type attribute are
' read and the string parameters are ignored. When no case matches, nothing is assigned and the
' function returns the enum's zero value. Runtime errors are traced through mobjDiagnostics when
' tracing is on, and execution resumes at the next statement, so errors never reach the caller.
Option Strict Off
Option Explicit On

Imports GalvoTra

Partial Public Class CTargetBrowserHelper

    ''' <summary>
    ''' The strings are a fallback for callers that know the tag without holding an element.
    ''' strElemType is consulted only when strElemTagName is INPUT or BUTTON.
    ''' </summary>
    Public Function GetHTMLElemType(ByVal objHTMLElem As mshtml.IHTMLElement, Optional ByVal strElemTagName As String = "", Optional ByVal strElemType As String = "") As genmHtmlElemType

        ' Together with Resume Next at the handler's end, a failing statement is skipped rather
        ' than ending the call. For example, a failed tagName read leaves the local unassigned and
        ' the matching still runs.
        On Error GoTo Error_Renamed

        ' Holds the tag name and type that are actually matched, whichever source supplied them,
        ' so the single Select below serves both input paths.
        Dim strElemTagNameLoc As String
        Dim strElemTypeLoc As String

        ' The element path wins even when strElemTagName is also given.
        If objHTMLElem IsNot Nothing Then
            strElemTagNameLoc = objHTMLElem.tagName()
            ' Only INPUT and BUTTON have subtypes that depend on the type attribute. Every other
            ' tag gets an empty type, so its classification depends on the tag name alone. The
            ' comparison is case-insensitive because of UCase.
            If UCase(strElemTagNameLoc) = "INPUT" Or UCase(strElemTagNameLoc) = "BUTTON" Then
                ' Reads the type attribute through the class's GetElemAttribute helper, using the
                ' EAE_Type selector.
                strElemTypeLoc = GetElemAttribute(objHTMLElem, genmElemAttribute.EAE_Type)
            Else
                ' Cleared explicitly so a tag such as DIV is never matched against a stale or
                ' unassigned type.
                strElemTypeLoc = ""
            End If
        ElseIf objHTMLElem Is Nothing And strElemTagName <> "" Then
            strElemTagNameLoc = strElemTagName
            ' Taken as given and upper-cased only in the Select, so "checkbox" and "CheckBox" both
            ' match CHECKBOX.
            strElemTypeLoc = strElemType
        Else
            ' With no element and no tag name there is nothing to classify, and the caller gets
            ' the enum's zero value.
            Exit Function
        End If

        ' Example: tag "input" with type "Password" upper-cases to INPUT and PASSWORD and yields
        ' genmHTMLE_InputPassword.
        Select Case UCase(strElemTagNameLoc)
            Case "INPUT"
                ' An INPUT whose type is empty or not in this list, such as "email", matches no
                ' inner case and returns the zero value, not a generic input value.
                Select Case UCase(strElemTypeLoc)
                    Case "TEXT"
                        GetHTMLElemType = genmHtmlElemType.genmHTMLE_InputText
                    Case "PASSWORD"
                        GetHTMLElemType = genmHtmlElemType.genmHTMLE_InputPassword
                    Case "CHECKBOX"
                        GetHTMLElemType = genmHtmlElemType.genmHTMLE_InputCheckbox
                    Case "RADIO"
                        GetHTMLElemType = genmHtmlElemType.genmHTMLE_InputRadio
                    ' INPUT of type IMAGE gets its own value, separate from the IMG tag below.
                    Case "IMAGE"
                        GetHTMLElemType = genmHtmlElemType.genmHTMLE_InputImage
                    ' This is INPUT with type BUTTON. A BUTTON tag with type BUTTON gives the
                    ' separate genmHTMLE_ButtonButton.
                    Case "BUTTON"
                        GetHTMLElemType = genmHtmlElemType.genmHTMLE_InputButton
                    Case "RESET"
                        GetHTMLElemType = genmHtmlElemType.genmHTMLE_InputReset
                    Case "SUBMIT"
                        GetHTMLElemType = genmHtmlElemType.genmHTMLE_InputSubmit
                    Case "FILE"
                        GetHTMLElemType = genmHtmlElemType.genmHTMLE_InputFile
                    Case "HIDDEN"
                        GetHTMLElemType = genmHtmlElemType.genmHTMLE_InputHidden
                End Select
            ' Only the IMG tag reaches this value. Image-type inputs are handled in the INPUT
            ' branch.
            Case "IMG"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_IMG
            Case "SELECT"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_Select
            Case "OPTION"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_Option
            Case "A"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_A
            Case "ACRONYM"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_ACRONYM
            Case "ADDRESS"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_ADDRESS
            Case "APPLET"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_APPLET
            Case "AREA"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_AREA
            Case "B"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_B
            Case "BASE"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_BASE
            Case "BASEFONT"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_BASEFONT
            Case "BDO"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_BDO
            Case "BGSOUND"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_BGSOUND
            Case "BIG"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_BIG
            Case "BLOCKQUOTE"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_BLOCKQUOTE
            Case "BODY"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_BODY
            Case "BR"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_BR
            ' A BUTTON tag is classified by its type attribute. Only BUTTON, RESET and SUBMIT are
            ' recognised, so an empty or other type returns the zero value.
            Case "BUTTON"
                Select Case UCase(strElemTypeLoc)
                    Case "BUTTON"
                        GetHTMLElemType = genmHtmlElemType.genmHTMLE_ButtonButton
                    Case "RESET"
                        GetHTMLElemType = genmHtmlElemType.genmHTMLE_ButtonReset
                    Case "SUBMIT"
                        GetHTMLElemType = genmHtmlElemType.genmHTMLE_ButtonSubmit
                End Select
            Case "CAPTION"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_CAPTION
            Case "CENTER"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_CENTER
            Case "CITE"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_CITE
            Case "CODE"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_CODE
            Case "COL"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_COL
            Case "COLGROUP"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_COLGROUP
            Case "COMMENT"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_COMMENT
            Case "CUSTOM"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_CUSTOM
            Case "DD"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_DD
            Case "DEL"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_DEL
            Case "DFN"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_DFN
            Case "DIR"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_DIR
            Case "DIV"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_DIV
            Case "DL"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_DL
            Case "DT"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_DT
            Case "EM"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_EM
            Case "EMBED"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_EMBED
            Case "FIELDSET"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_FIELDSET
            Case "FONT"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_FONT
            Case "FORM"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_FORM
            Case "FRAME"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_FRAME
            Case "FRAMESET"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_FRAMESET

            Case "HEAD"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_HEAD
            ' All six heading levels, plus a literal "HN", collapse into one value. The caller
            ' cannot tell H1 from H6 from the result.
            Case "HN", "H1", "H2", "H3", "H4", "H5", "H6"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_HEADING
            Case "HR"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_HR
            Case "HTML"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_HTML
            Case "I"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_I
            Case "IFRAME"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_IFRAME
            Case "INS"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_INS
            Case "ISINDEX"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_ISINDEX
            Case "KBD"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_KBD
            Case "LABEL"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_LABEL
            Case "LEGEND"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_LEGEND
            Case "LI"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_LI
            Case "LINK"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_LINK
            Case "LISTING"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_LISTING
            Case "MAP"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_MAP
            Case "MARQUEE"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_MARQUEE
            Case "MENU"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_MENU
            Case "META"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_META
            Case "NOBR"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_NOBR
            Case "NOFRAMES"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_NOFRAMES
            Case "NOSCRIPT"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_NOSCRIPT
            Case "OBJECT"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_OBJECT
            Case "OL"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_OL
            Case "OPTGROUP"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_OPTGROUP
            Case "P"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_P
            Case "PARAM"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_PARAM
            Case "PLAINTEXT"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_PLAINTEXT
            Case "PRE"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_PRE
            Case "Q"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_Q
            Case "RT"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_RT
            Case "RUBY"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_RUBY
            Case "S"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_S
            Case "SAMP"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_SAMP
            Case "SCRIPT"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_SCRIPT
            Case "SMALL"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_SMALL
            Case "SPACER"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_SPACER
            Case "SPAN"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_SPAN
            Case "STRIKE"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_STRIKE
            Case "STRONG"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_STRONG
            Case "STYLE"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_STYLE
            Case "SUB"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_SUB
            Case "SUP"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_SUP

            Case "TABLE"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_TABLE
            Case "TBODY"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_TBODY
            Case "TD"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_TD
            ' TEXTAREA stays distinct from genmHTMLE_InputText, even though both accept typed
            ' text.
            Case "TEXTAREA"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_TEXTAREA
            Case "TFOOT"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_TFOOT
            Case "TH"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_TH
            Case "THEAD"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_THEAD
            Case "TITLE"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_TITLE
            Case "TR"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_TR
            Case "TT"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_TT

            Case "U"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_U
            Case "UL"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_UL

            Case "VAR"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_VAR

            Case "WBR"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_WBR

            ' Tags absent from this table, such as SECTION, fall out of the Select with no
            ' assignment and return the zero value.
            Case "XML"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_XML
            Case "XMP"
                GetHTMLElemType = genmHtmlElemType.genmHTMLE_XMP
        End Select

        ' Needed so the normal path does not fall through into the error handler below.
        Exit Function

' Reached for any runtime error in the method while On Error GoTo is active.
Error_Renamed:
        Dim lngErrNumber As Integer
        Dim strErrDescription As String

        ' Err is copied into locals first, so the values survive the diagnostics calls that
        ' follow.
        lngErrNumber = Err.Number
        strErrDescription = Err.Description

        ' A trace line is written only when a diagnostics object exists and its tracing is on.
        ' Otherwise the error is dropped without a record.
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                ' The message carries the error number and description.
                ' MethodBase.GetCurrentMethod identifies this method in the trace.
                mobjDiagnostics.AddTraceItem(
                    System.Reflection.MethodBase.GetCurrentMethod(),
                    "Error " & lngErrNumber & ": '" & strErrDescription,
                    0, 0, False, genmTraceLineColor.genmTLC_Default, True, False
                )
            End If
        End If

        ' Continues at the statement after the one that failed. If GetElemAttribute fails, for
        ' instance, the type local stays unassigned and classification goes on with the tag name
        ' alone.
        Resume Next
    End Function
End Class
