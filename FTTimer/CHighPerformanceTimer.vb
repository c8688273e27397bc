Option Explicit On

''' <summary>
'''     Class Module: CHighPerformanceTimer
'''     Measures elapsed time in milliseconds on the high-resolution performance counter
'''     (System.Diagnostics.Stopwatch), and pauses for a given number of milliseconds.
''' </summary>
Public Class CHighPerformanceTimer

#Region "Private Class Scoped Module Level Variables"
   Private ReadOnly mobjStopwatch As New Stopwatch
#End Region

#Region "Public Class Methods"
   ''' <summary>
   ''' Starts measuring from zero.
   ''' </summary>
   Public Sub StartTimer()
      mobjStopwatch.Reset()
      mobjStopwatch.Start()
   End Sub

   ''' <summary>
   ''' Stops measuring. CalculateElapsedTime then keeps returning the time up to this call.
   ''' </summary>
   Public Sub StopTimer()
      mobjStopwatch.Stop()
   End Sub

   ''' <summary>
   ''' Milliseconds since StartTimer (up to StopTimer when stopped); 0 before StartTimer. When
   ''' blnReturnElapsedString is True, strElapsed receives the same value as text.
   ''' </summary>
   Public Function CalculateElapsedTime(Optional ByVal blnReturnElapsedString As Boolean = False,
                                        Optional ByRef strElapsed As String = "") As Double
      Dim dblElapsed As Double

      dblElapsed = (mobjStopwatch.ElapsedTicks * 1000.0#) / Stopwatch.Frequency

      If (blnReturnElapsedString) Then
         strElapsed = dblElapsed.ToString("0.000", Globalization.CultureInfo.InvariantCulture)
      End If

      Return dblElapsed
   End Function

   ''' <summary>
   ''' The elapsed milliseconds, as CalculateElapsedTime.
   ''' </summary>
   Public Function GetElapsedMillisecs(Optional ByVal blnReturnElapsedString As Boolean = False,
                                      Optional ByRef strElapsed As String = "") As Double
      Return CalculateElapsedTime(blnReturnElapsedString, strElapsed)
   End Function

   ''' <summary>
   ''' Waits the given milliseconds without touching this timer's own measurement. While
   ''' intDoEvents is not 0 the wait keeps processing window messages, so the calling form stays
   ''' responsive; with 0 the thread only sleeps.
   ''' </summary>
   Public Sub Pause(Optional ByVal dblMilliseconds As Double = 10, Optional ByVal intDoEvents As Integer = 1)
      Dim objPause As Stopwatch = Stopwatch.StartNew()
      Dim dblRemaining As Double

      Do
         dblRemaining = dblMilliseconds - objPause.Elapsed.TotalMilliseconds
         If (dblRemaining <= 0) Then Exit Do

         If (intDoEvents <> 0) Then
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(CInt(Math.Min(1, Math.Ceiling(dblRemaining))))
         Else
            System.Threading.Thread.Sleep(CInt(Math.Ceiling(dblRemaining)))
         End If
      Loop
   End Sub
#End Region

End Class

''' <summary>
''' CTimer is CHighPerformanceTimer under its other name (FTTarget holds its pause timer as a CTimer).
''' </summary>
Public Class CTimer
   Inherits CHighPerformanceTimer
End Class
