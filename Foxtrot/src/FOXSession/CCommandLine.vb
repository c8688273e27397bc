Option Explicit On

Namespace Global.FOXSession

    ''' <summary>
    ''' The program's command line: its switch (/OPEN, /SILENT, /DDE, /BOT ...), the botflow path
    ''' it names, the operation mode it asks for, and carrying it out (opening the botflow).
    ''' </summary>
    Public Class CCommandLine

        ''' <summary>The switches the program knows, longest first.</summary>
        Public Shared ReadOnly KnownTokens As String() = {"/FOXTROTX", "/STARTLOG", "/SILENT", "/SERVER", "/OPEN", "/PORT", "/BOT", "/DDE"}

        Private ReadOnly mobjSession As CSession

        Public Sub New()
            Me.New(Nothing)
        End Sub

        Public Sub New(ByVal objSession As CSession)
            mobjSession = objSession
        End Sub

        ''' <summary>The first known switch in strCommandLine (upper case), or "" when it has none.</summary>
        Public Function GetCommandToken(ByVal strCommandLine As String) As String
            Dim strUpper As String = If(strCommandLine, String.Empty).ToUpperInvariant()
            Dim intBest As Integer = -1
            Dim strBest As String = String.Empty
            For Each strToken As String In KnownTokens
                Dim intPos As Integer = strUpper.IndexOf(strToken, StringComparison.Ordinal)
                If intPos >= 0 AndAlso (intBest < 0 OrElse intPos < intBest) Then
                    intBest = intPos
                    strBest = strToken
                End If
            Next
            Return strBest
        End Function

        ''' <summary>The text without one pair of enclosing double quotes.</summary>
        Public Function StripQuoteWrap(ByVal strText As String) As String
            Dim strResult As String = If(strText, String.Empty).Trim()
            If strResult.Length >= 2 AndAlso strResult.StartsWith("""") AndAlso strResult.EndsWith("""") Then
                strResult = strResult.Substring(1, strResult.Length - 2)
            End If
            Return strResult
        End Function

        ''' <summary>The botflow path of the command line: the text after /OPEN, or the whole line when it has no switch.</summary>
        Public Function GetProjectPath(ByVal strCommandLine As String) As String
            Dim strLine As String = If(strCommandLine, String.Empty).Trim()
            Dim strToken As String = GetCommandToken(strLine)
            If strToken = String.Empty Then Return StripQuoteWrap(strLine)
            If strToken <> "/OPEN" Then Return String.Empty
            Dim strRest As String = strLine.Substring(strLine.ToUpperInvariant().IndexOf("/OPEN", StringComparison.Ordinal) + 5).Trim()
            If strRest.StartsWith(":") Then strRest = strRest.Substring(1).Trim()
            Dim intNextSwitch As Integer = strRest.IndexOf(" /", StringComparison.Ordinal)
            If intNextSwitch >= 0 AndAlso Not strRest.StartsWith("""") Then strRest = strRest.Substring(0, intNextSwitch)
            If strRest.StartsWith("""") AndAlso strRest.IndexOf(""""c, 1) > 0 Then strRest = strRest.Substring(0, strRest.IndexOf(""""c, 1) + 1)
            Return StripQuoteWrap(strRest)
        End Function

        ''' <summary>Sets the session's operation mode from the command line.</summary>
        Public Sub SetOperationMode(ByVal strCommandLine As String)
            If mobjSession Is Nothing OrElse mobjSession.SessionSettings Is Nothing Then Exit Sub
            Dim strUpper As String = If(strCommandLine, String.Empty).ToUpperInvariant()
            Dim venmMode As genmOpMode
            If strUpper.Contains("/SILENT") Then
                venmMode = genmOpMode.Silent
            ElseIf strUpper.Contains("/DDE") Then
                venmMode = genmOpMode.DDE
            ElseIf GetProjectPath(strCommandLine) <> String.Empty Then
                venmMode = genmOpMode.NORMAL
            Else
                Exit Sub
            End If
            mobjSession.SessionSettings.SetOperationMode(venmMode, True)
        End Sub

        ''' <summary>Carries the command line out: opens the botflow it names. False when there is none or it fails to open.</summary>
        Public Function ExecuteCommandLine(ByVal strCommandLine As String) As Boolean
            If mobjSession Is Nothing Then Return False
            Dim strPath As String = GetProjectPath(strCommandLine)
            If strPath = String.Empty OrElse Not System.IO.File.Exists(strPath) Then Return False
            Return mobjSession.OpenProject(strPath)
        End Function

    End Class

End Namespace
