' Checks that a timed pause counts toward elapsed time, that the text form of the elapsed time
' matches the number, and that stopping freezes the reading.
Option Strict Off
Option Explicit On

Imports FTTimer
Imports Xunit

Public Class CHighPerformanceTimerTests

   <Fact>
   Public Sub PauseIsMeasuredAsElapsedAndStopFreezesIt()
      Dim objTimer As New CHighPerformanceTimer
      Dim strElapsed As String = ""

      objTimer.StartTimer()
      objTimer.Pause(150, 0)
      Dim dblElapsed As Double = objTimer.CalculateElapsedTime(True, strElapsed)

      Assert.InRange(dblElapsed, 150.0, 5000.0)
      ' The text is parsed with the invariant culture, and the tolerance of 0.0006 allows only for
      ' rounding in the text form.
      Assert.Equal(dblElapsed, Double.Parse(strElapsed, Globalization.CultureInfo.InvariantCulture), 0.0006)

      objTimer.StopTimer()
      Dim dblStopped As Double = objTimer.CalculateElapsedTime()
      objTimer.Pause(50)
      ' The 50 ms pause after StopTimer does not change the reading, so elapsed time is fixed at
      ' the moment of stopping.
      Assert.Equal(dblStopped, objTimer.CalculateElapsedTime())
   End Sub

End Class
