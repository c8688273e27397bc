' Traces the permission picture of the running program once a process id is known.
' LogFoxtrotPermissions checks that the id names a live process, then traces the account,
' administrator state and the writability of the program and temp folders, with CanWrite probing
' each folder. Every line goes through Trace, which writes only while Diag is set and tracing is
' on.
Option Explicit On

Namespace Global.FOXSession

    ''' <summary>
    ''' Writes to the trace what the running program may do: its process, the user it runs as,
    ''' whether that user is an administrator, and whether its folders can be written.
    ''' </summary>
    Public Class CApplicationLoad
        Implements IDisposable

        ''' <summary>
        ''' Trace writes nothing while this is Nothing or its tracing is off.
        ''' </summary>
        Public Property Diag As CDiag

        ''' <summary>Traces the permissions of process intProcessID. False when there is no such process.</summary>
        Public Function LogFoxtrotPermissions(ByVal intProcessID As UInteger) As Boolean
            Dim objProcess As Process
            Try
                ' GetProcessById throws ArgumentException when no process runs with that id, which
                ' is the only case that returns False.
                objProcess = Process.GetProcessById(CInt(intProcessID))
            Catch ex As ArgumentException
                Trace("No process " & intProcessID & ": " & ex.Message)
                Return False
            End Try
            Dim blnAdmin As Boolean = False
            Try
                ' The identity checked is the current process's account, not that of the process
                ' named by intProcessID.
                blnAdmin = New System.Security.Principal.WindowsPrincipal(System.Security.Principal.WindowsIdentity.GetCurrent()).IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)
            Catch ex As Exception
                ' When the Windows role check throws, administrator is assumed only for a user
                ' named "root".
                blnAdmin = (Environment.UserName = "root")
            End Try
            Trace("Process " & intProcessID & " (" & objProcess.ProcessName & ") runs as '" & Environment.UserDomainName & "\" & Environment.UserName & "'")
            Trace("Administrator: " & blnAdmin.ToString())
            Trace("Program folder '" & AppDomain.CurrentDomain.BaseDirectory & "' writable: " & CanWrite(AppDomain.CurrentDomain.BaseDirectory).ToString())
            Trace("Temp folder '" & IO.Path.GetTempPath() & "' writable: " & CanWrite(IO.Path.GetTempPath()).ToString())
            Return True
        End Function

        ''' <summary>
        ''' Probes by creating and deleting a file rather than reading folder rights, so any failure
        ''' along the way counts as not writable.
        ''' </summary>
        Private Shared Function CanWrite(ByVal strFolder As String) As Boolean
            Try
                ' A fresh GUID in the name keeps the probe from overwriting an existing file.
                Dim strProbe As String = IO.Path.Combine(strFolder, "~permission_" & Guid.NewGuid().ToString("N") & ".tmp")
                IO.File.WriteAllText(strProbe, String.Empty)
                ' A failed delete also lands in the catch, so the result is False and the empty
                ' probe file stays behind.
                IO.File.Delete(strProbe)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Private Sub Trace(ByVal strText As String)
            If Diag IsNot Nothing AndAlso Diag.IsTraceOn Then Diag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), strText)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Dropping the reference turns every later Trace call into a no-op.
            Diag = Nothing
        End Sub

    End Class

End Namespace
