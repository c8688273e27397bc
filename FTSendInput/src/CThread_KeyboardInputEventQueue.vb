Option Strict Off
Option Explicit On

''' <summary>
''' The thread that sends the keyboard input events of CSendInput.KeyboardInputEvents, in order and
''' one SendInput call each, pausing 10 ms between them. It ends after the last event
''' (status CompletedSendOfAllKeystrokes unless the document already reported the last one) or when
''' StopThread is called, e.g. by CThread_HTMLDocEventQueue once the sequence is complete.
''' </summary>
Public Class CThread_KeyboardInputEventQueue

  Private mobjThread As System.Threading.Thread
  Private mobjSendInput As CSendInput
  Private mobjDiagnostics As EvlaRo.CDiag = Nothing
  Private mblnStopThread As Boolean
  Private Const mintKEY_DELAY_MILLISECONDS As Integer = 10

  Public Property Diagnostics() As EvlaRo.CDiag
    Get
      Return mobjDiagnostics
    End Get
    Set(ByVal value As EvlaRo.CDiag)
      mobjDiagnostics = value
    End Set
  End Property

  Public Property SendInputObj() As CSendInput
    Get
      Return mobjSendInput
    End Get
    Set(ByVal value As CSendInput)
      mobjSendInput = value
    End Set
  End Property

  Public Sub StartSending()
    Try
      mblnStopThread = False
      mobjThread = New System.Threading.Thread(AddressOf Me.SendKeyboardInputEvents)
      mobjThread.IsBackground = True
      mobjThread.Start()

    Catch ex As Exception
      If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & ex.ToString & "'")
    End Try
  End Sub

  ''' <summary>
  ''' Asks the thread to stop and waits up to 50 ms for it; calling it from the sending thread
  ''' itself, or when no thread runs, only sets the flag.
  ''' </summary>
  Public Sub StopThread()
    Try
      mblnStopThread = True
      If mobjThread IsNot Nothing AndAlso mobjThread.IsAlive AndAlso mobjThread IsNot System.Threading.Thread.CurrentThread Then
        mobjThread.Join(50)
      End If

    Catch ex As Exception
      If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & ex.ToString & "'")
    End Try
  End Sub

  Private Sub SendKeyboardInputEvents()
    Dim intIndex As Integer

    Try
      With mobjSendInput
        For intIndex = 1 To .KeyboardInputEvents.Count
          If mblnStopThread Then Exit Sub
          If Not .SendKeyboardInputEvent(.KeyboardInputEvents(intIndex)) Then
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "SendInput FAILED for event " & intIndex)
            Exit Sub
          End If
          System.Threading.Thread.Sleep(mintKEY_DELAY_MILLISECONDS)
        Next

        If .KeyboardInputEventStatus <> GalvoTra.genmKeyboardInputEventStatus.ReceivedLastInputEvent Then
          .KeyboardInputEventStatus = GalvoTra.genmKeyboardInputEventStatus.CompletedSendOfAllKeystrokes
        End If
      End With

    Catch ex As Exception
      If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & ex.ToString & "'")
    End Try
  End Sub

End Class
