Option Explicit On

Namespace Global.EvlaRo

    ''' <summary>
    ''' FOXDiag.modDiag (FOXDiag = EvlaRo): the last-resort error and message output of the main
    ''' window's handlers. Each line goes to the debug/trace listeners and to standard error, so a
    ''' run under Mono shows it on the console.
    ''' </summary>
    Public Module modDiag

        ''' <summary>
        ''' Prints an error caught in a procedure: "Module.Procedure: Error n - description".
        ''' </summary>
        Public Sub MyPrintErr(ByVal objMethod As System.Reflection.MethodBase, ByVal lngErrNbr As Integer, ByVal strErrDesc As String)
            WriteLine("Error " & lngErrNbr & " in " & ProcName(objMethod) & ": " & strErrDesc)
        End Sub

        ''' <summary>
        ''' Prints a message from a procedure: "Module.Procedure: message".
        ''' </summary>
        Public Sub MyPrintMsg(ByVal objMethod As System.Reflection.MethodBase, ByVal strMsg As String)
            WriteLine(ProcName(objMethod) & ": " & strMsg)
        End Sub

        Private Function ProcName(ByVal objMethod As System.Reflection.MethodBase) As String
            If objMethod Is Nothing Then Return "(unknown)"
            If objMethod.DeclaringType Is Nothing Then Return objMethod.Name
            Return objMethod.DeclaringType.Name & "." & objMethod.Name
        End Function

        Private mstrLastLine As String = String.Empty
        Private mintRepeats As Integer
        Private ReadOnly mobjLock As New Object

        ''' <summary>Writes a line; a line equal to the one before is counted, not written again.</summary>
        Private Sub WriteLine(ByVal strLine As String)
            SyncLock mobjLock
                If strLine = mstrLastLine Then
                    mintRepeats += 1
                    Exit Sub
                End If
                If mintRepeats > 0 Then Emit("(the line above repeated " & mintRepeats & " more times)")
                mstrLastLine = strLine
                mintRepeats = 0
                Emit(strLine)
            End SyncLock
        End Sub

        Private Sub Emit(ByVal strLine As String)
            Dim strOut As String = Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & strLine
            System.Diagnostics.Trace.WriteLine(strOut)
            Console.Error.WriteLine(strOut)
        End Sub

    End Module

End Namespace
