' Translates an HTML character entity name into the character it stands for, and reports through
' the Boolean result whether the name was recognised. The lookup is a single Select Case over
' named string constants. The character is handed back through a ByRef argument, so a caller can
' test and read it in one call. Unknown names and runtime errors both yield False. On an error, a
' trace line is also written through the class's diagnostics object when that object exists and
' tracing is on.
Option Strict On
Option Explicit On
Option Infer Off


Imports FTCollection
Imports EvlaRo

Imports VB = Microsoft.VisualBasic

Partial Public Class CTargetBrowserHelper

#Region "Helper Functions"

    '*************************************************************************************************************
    'Name: IsSpecialHTMLCharCode
    '
    'Purpose: This function accepts a Special HTML string code as in input, and will return the equivalent
    '       character.  If the incoming string code is not recognized as a Special HTML character it will
    '       return False, otherwise it will return True.
    '
    'Date    Time    By      Reason
    'Oct. 27/00
    '*************************************************************************************************************
    Private Function IsSpecialHTMLCharCode(ByVal strSpecialHTMLCode As String, ByRef strEquivalentChar As String) As Boolean

        ' The handler is armed before anything else runs, so any runtime error in the body jumps
        ' to ErrHandler below, and the function returns False instead of raising to the caller.
        On Error GoTo ErrHandler

        ' The codes are bare entity names without the leading "&" or trailing ";", so a caller
        ' passing "&amp;" gets False rather than "&". Names not listed here, such as "copy", also
        ' return False even though HTML defines them.
        Const cstrNOBREAK_SPACE As String = "nbsp"
        ' These constants serve only as Case labels below. What matters is the exact entity text
        ' each holds, because the input must equal it character for character to match.
        Const cstrQUOTE As String = "quot"
        Const cstrAMPERSAND As String = "amp"
        Const cstrLESS_THAN As String = "lt"
        Const cstrGREATER_THAN As String = "gt"
        Const cstrLEFT_ANGLE_QUOTE As String = "laquo"
        Const cstrRIGHT_ANGLE_QUOTE As String = "raquo"
        Const cstrBROKEN_VERTICAL_BAR As String = "brvbar"
        Const cstrDEGREES As String = "deg"
        Const cstrREGISTERED_TRADEMARK As String = "reg"
        Const cstrCENT As String = "cent"
        Const cstrPOUND As String = "pound"
        Const cstrYEN As String = "yen"
        Const cstrPLUS_OR_MINUS As String = "plusmn"
        Const cstrPARAGRAPH As String = "para"
        Const cstrMIDDOT As String = "middot"
        Const cstrFRACTION_ONE_QUARTER As String = "frac14"
        Const cstrFRACTION_ONE_HALF As String = "frac12"
        Const cstrFRACTION_THREE_QUARTER As String = "frac34"
        Const cstrSUPERSCRIPT_ONE As String = "sup1"
        Const cstrSUPERSCRIPT_TWO As String = "sup2"
        Const cstrSUPERSCRIPT_THREE As String = "sup3"
        Const cstrMICRO As String = "micro"
        ' Upper and lower case forms such as "Ccedil" and "ccedil" are separate Case labels.
        ' Select Case takes the first label that compares equal, so the two are told apart only
        ' when string comparison is case-sensitive (binary).
        Const cstrC_CEDILLA_CAP As String = "Ccedil"
        Const cstrC_CEDILLA_LOWER As String = "ccedil"
        Const cstrN_TILDE_UPPER As String = "Ntilde"
        Const cstrN_TILDE_LOWER As String = "ntilde"
        ' Some entity names are all capitals ("THORN", "ETH"), and some begin with a capital
        ' ("AElig"). Input must reproduce that casing to reach these labels.
        Const cstrTHORN_UPPER As String = "THORN"
        Const cstrTHORN_LOWER As String = "thorn"
        Const cstrY_ACUTE_UPPER As String = "Yacute"
        Const cstrY_ACUTE_LOWER As String = "yacute"
        Const cstrY_UMLAUT_LOWER As String = "yuml"
        Const cstrBETA As String = "szlig"
        Const cstrAE_UPPER As String = "AElig"
        Const cstrA_ACUTE_UPPER As String = "Aacute"
        Const cstrA_CARET_UPPER As String = "Acirc"
        Const cstrA_GRAVE_UPPER As String = "Agrave"
        Const cstrA_CIRCLE_UPPER As String = "Aring"
        Const cstrA_TILDE_UPPER As String = "Atilde"
        Const cstrA_UMLAUT_UPPER As String = "Auml"
        Const cstrAE_LOWER As String = "aelig"
        Const cstrA_ACUTE_LOWER As String = "aacute"
        Const cstrA_CARET_LOWER As String = "acirc"
        Const cstrA_GRAVE_LOWER As String = "agrave"
        Const cstrA_CIRCLE_LOWER As String = "aring"
        Const cstrA_TILDE_LOWER As String = "atilde"
        Const cstrA_UMLAUT_LOWER As String = "auml"
        Const cstrETH_UPPER As String = "ETH"
        Const cstrE_ACUTE_UPPER As String = "Eacute"
        Const cstrE_CARET_UPPER As String = "Ecirc"
        Const cstrE_GRAVE_UPPER As String = "Egrave"
        Const cstrE_UMLAUT_UPPER As String = "Euml"
        Const cstrETH_LOWER As String = "eth"
        Const cstrE_ACUTE_LOWER As String = "eacute"
        Const cstrE_CARET_LOWER As String = "ecirc"
        Const cstrE_GRAVE_LOWER As String = "egrave"
        Const cstrE_UMLAUT_LOWER As String = "euml"
        Const cstrI_ACUTE_UPPER As String = "Iacute"
        Const cstrI_CARET_UPPER As String = "Icirc"
        Const cstrI_GRAVE_UPPER As String = "Igrave"
        Const cstrI_UMLAUT_UPPER As String = "Iuml"
        Const cstrI_ACUTE_LOWER As String = "iacute"
        Const cstrI_CARET_LOWER As String = "icirc"
        Const cstrI_GRAVE_LOWER As String = "igrave"
        Const cstrI_UMLAUT_LOWER As String = "iuml"
        Const cstrO_ACUTE_UPPER As String = "Oacute"
        Const cstrO_CARET_UPPER As String = "Ocirc"
        Const cstrO_GRAVE_UPPER As String = "Ograve"
        Const cstrO_SLASH_UPPER As String = "Oslash"
        Const cstrO_TILDE_UPPER As String = "Otilde"
        Const cstrO_UMLAUT_UPPER As String = "Ouml"
        Const cstrO_ACUTE_LOWER As String = "oacute"
        Const cstrO_CARET_LOWER As String = "ocirc"
        Const cstrO_GRAVE_LOWER As String = "ograve"
        Const cstrO_SLASH_LOWER As String = "oslash"
        Const cstrO_TILDE_LOWER As String = "otilde"
        Const cstrO_UMLAUT_LOWER As String = "ouml"
        Const cstrU_ACUTE_UPPER As String = "Uacute"
        Const cstrU_CARET_UPPER As String = "Ucirc"
        Const cstrU_GRAVE_UPPER As String = "Ugrave"
        Const cstrU_UMLAUT_UPPER As String = "Uuml"
        Const cstrU_ACUTE_LOWER As String = "uacute"
        Const cstrU_CARET_LOWER As String = "ucirc"
        Const cstrU_GRAVE_LOWER As String = "ugrave"
        Const cstrU_UMLAUT_LOWER As String = "uuml"
        Const cstrUPSIDE_DOWN_QUESTION_MARK As String = "iquest"
        Const cstrSECTION_SIGN As String = "sect"

        ' Clearing the output first means that on an unknown name the caller gets Nothing, not
        ' whatever value its variable held before the call.
        strEquivalentChar = Nothing

        'Assume that the character code is recognized.
        IsSpecialHTMLCharCode = True

        ' The input is compared as given, with no trimming or case folding. For example, "amp"
        ' matches and returns "&", while " amp" and "&amp;" fall to Case Else. A Nothing input
        ' compares like an empty string, matches no label and also returns False.
        Select Case strSpecialHTMLCode
            Case cstrNOBREAK_SPACE
                ' Whatever character sits between these quotes is what the caller gets for "nbsp".
                ' The output is always a one-character string here, never an empty one.
                strEquivalentChar = " "

            Case cstrQUOTE
                ' Inside a VB string literal, a doubled quote stands for one quote character, so
                ' """" is a string holding a single ".
                strEquivalentChar = """"

            Case cstrAMPERSAND
                strEquivalentChar = "&"

            Case cstrLESS_THAN
                strEquivalentChar = "<"

            Case cstrGREATER_THAN
                strEquivalentChar = ">"

            Case cstrLEFT_ANGLE_QUOTE
                ' From here on the equivalents are non-ASCII literals. They reach the compiled
                ' code intact only if the source file is saved in an encoding the compiler reads
                ' correctly.
                strEquivalentChar = "«"

            Case cstrRIGHT_ANGLE_QUOTE
                strEquivalentChar = "»"

            Case cstrBROKEN_VERTICAL_BAR
                strEquivalentChar = "¦"

            Case cstrDEGREES
                strEquivalentChar = "°"

            Case cstrREGISTERED_TRADEMARK
                strEquivalentChar = "®"

            Case cstrCENT
                strEquivalentChar = "¢"

            Case cstrPOUND
                strEquivalentChar = "£"

            Case cstrYEN
                strEquivalentChar = "¥"

            Case cstrPLUS_OR_MINUS
                strEquivalentChar = "±"

            Case cstrPARAGRAPH
                strEquivalentChar = "¶"

            Case cstrMIDDOT
                strEquivalentChar = "·"

            Case cstrFRACTION_ONE_QUARTER
                strEquivalentChar = "¼"

            Case cstrFRACTION_ONE_HALF
                strEquivalentChar = "½"

            Case cstrFRACTION_THREE_QUARTER
                strEquivalentChar = "¾"

            Case cstrSUPERSCRIPT_ONE
                strEquivalentChar = "¹"

            Case cstrSUPERSCRIPT_TWO
                strEquivalentChar = "²"

            Case cstrSUPERSCRIPT_THREE
                strEquivalentChar = "³"

            Case cstrMICRO
                strEquivalentChar = "µ"

            Case cstrC_CEDILLA_CAP
                strEquivalentChar = "Ç"

            Case cstrC_CEDILLA_LOWER
                strEquivalentChar = "ç"

            Case cstrN_TILDE_UPPER
                strEquivalentChar = "Ñ"

            Case cstrN_TILDE_LOWER
                strEquivalentChar = "ñ"

            Case cstrTHORN_UPPER
                strEquivalentChar = "Þ"

            Case cstrTHORN_LOWER
                strEquivalentChar = "þ"

            Case cstrY_ACUTE_UPPER
                strEquivalentChar = "Ý"

            Case cstrY_ACUTE_LOWER
                strEquivalentChar = "ý"

            Case cstrY_UMLAUT_LOWER
                ' Only the lower case "yuml" is listed. An upper case form of this name reaches
                ' Case Else and returns False.
                strEquivalentChar = "ÿ"

            Case cstrBETA
                strEquivalentChar = "ß"

            Case cstrAE_UPPER
                strEquivalentChar = "Æ"

            Case cstrA_ACUTE_UPPER
                strEquivalentChar = "Á"

            Case cstrA_CARET_UPPER
                strEquivalentChar = "Â"

            Case cstrA_GRAVE_UPPER
                strEquivalentChar = "À"

            Case cstrA_CIRCLE_UPPER
                strEquivalentChar = "Å"

            Case cstrA_TILDE_UPPER
                strEquivalentChar = "Ã"

            Case cstrA_UMLAUT_UPPER
                strEquivalentChar = "Ä"

            Case cstrAE_LOWER
                strEquivalentChar = "æ"

            Case cstrA_ACUTE_LOWER
                strEquivalentChar = "á"

            Case cstrA_CARET_LOWER
                strEquivalentChar = "â"

            Case cstrA_GRAVE_LOWER
                strEquivalentChar = "à"

            Case cstrA_CIRCLE_LOWER
                strEquivalentChar = "å"

            Case cstrA_TILDE_LOWER
                strEquivalentChar = "ã"

            Case cstrA_UMLAUT_LOWER
                strEquivalentChar = "ä"

            Case cstrETH_UPPER
                strEquivalentChar = "Ð"

            Case cstrE_ACUTE_UPPER
                strEquivalentChar = "É"

            Case cstrE_CARET_UPPER
                strEquivalentChar = "Ê"

            Case cstrE_GRAVE_UPPER
                strEquivalentChar = "È"

            Case cstrE_UMLAUT_UPPER
                strEquivalentChar = "Ë"

            Case cstrETH_LOWER
                strEquivalentChar = "ð"

            Case cstrE_ACUTE_LOWER
                strEquivalentChar = "é"

            Case cstrE_CARET_LOWER
                strEquivalentChar = "ê"

            Case cstrE_GRAVE_LOWER
                strEquivalentChar = "è"

            Case cstrE_UMLAUT_LOWER
                strEquivalentChar = "ë"

            Case cstrI_ACUTE_UPPER
                strEquivalentChar = "Í"

            Case cstrI_CARET_UPPER
                strEquivalentChar = "Î"

            Case cstrI_GRAVE_UPPER
                strEquivalentChar = "Ì"

            Case cstrI_UMLAUT_UPPER
                strEquivalentChar = "Ï"

            Case cstrI_ACUTE_LOWER
                strEquivalentChar = "í"

            Case cstrI_CARET_LOWER
                strEquivalentChar = "î"

            Case cstrI_GRAVE_LOWER
                strEquivalentChar = "ì"

            Case cstrI_UMLAUT_LOWER
                strEquivalentChar = "ï"

            Case cstrO_ACUTE_UPPER
                strEquivalentChar = "Ó"

            Case cstrO_CARET_UPPER
                strEquivalentChar = "Ô"

            Case cstrO_GRAVE_UPPER
                strEquivalentChar = "Ò"

            Case cstrO_SLASH_UPPER
                strEquivalentChar = "Ø"

            Case cstrO_TILDE_UPPER
                strEquivalentChar = "Õ"

            Case cstrO_UMLAUT_UPPER
                strEquivalentChar = "Ö"

            Case cstrO_ACUTE_LOWER
                strEquivalentChar = "ó"

            Case cstrO_CARET_LOWER
                strEquivalentChar = "ô"

            Case cstrO_GRAVE_LOWER
                strEquivalentChar = "ò"

            Case cstrO_SLASH_LOWER
                strEquivalentChar = "ø"

            Case cstrO_TILDE_LOWER
                strEquivalentChar = "õ"

            Case cstrO_UMLAUT_LOWER
                strEquivalentChar = "ö"

            Case cstrU_ACUTE_UPPER
                strEquivalentChar = "Ú"

            Case cstrU_CARET_UPPER
                strEquivalentChar = "Û"

            Case cstrU_GRAVE_UPPER
                strEquivalentChar = "Ù"

            Case cstrU_UMLAUT_UPPER
                strEquivalentChar = "Ü"

            Case cstrU_ACUTE_LOWER
                strEquivalentChar = "ú"

            Case cstrU_CARET_LOWER
                strEquivalentChar = "û"

            Case cstrU_GRAVE_LOWER
                strEquivalentChar = "ù"

            Case cstrU_UMLAUT_LOWER
                strEquivalentChar = "ü"

            Case cstrUPSIDE_DOWN_QUESTION_MARK
                strEquivalentChar = "¿"

            Case cstrSECTION_SIGN
                strEquivalentChar = "§"

            ' Reached for any name not listed above, including names HTML itself defines, and
            ' including empty or Nothing input.
            Case Else
                'Not a Special HTML character.
                IsSpecialHTMLCharCode = False
                ' This early exit gives the same outcome as falling through to End Select: False
                ' is returned and the output stays Nothing.
                Exit Function

        End Select

        ' This exit stops a successful lookup from running on into ErrHandler, which would
        ' overwrite the True result with False.
        Exit Function
ErrHandler:
        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String

        ' The error number and description are copied into locals first, so the diagnostics calls
        ' below cannot disturb the Err values before they are reported.
        lngErrorNumber = Err.Number
        strErrorDescription = Err.Description
        ' The diagnostics object may be unset, so it is tested for Nothing before its trace flag
        ' is read. When it is unset, or tracing is off, the error is dropped silently and only the
        ' False result shows it.
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                ' The trace text joins the captured values, so error 13 with description "Type
                ' mismatch" is logged as: Error 13: 'Type mismatch. The current method is passed
                ' so the trace can name where the error arose.
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error " & lngErrorNumber & ": '" & strErrorDescription, 0, 0, False, GalvoTra.genmTraceLineColor.Black, True, False)
            End If
        End If

        'Return that we were NOT able to determine the equivalent character.
        IsSpecialHTMLCharCode = False

    End Function

#End Region

End Class
