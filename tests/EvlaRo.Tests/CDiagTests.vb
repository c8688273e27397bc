' Starts a silent trace to a fresh temporary log, records an enter, two items at indent levels one
' and two and an exit, then stops it and traces once more. The test then reads the file back and
' checks the header, the count, the order and the indentation of the trace lines, and that nothing
' after the stop was written.
Option Strict Off
Option Explicit On

Imports System.IO
Imports EvlaRo
Imports Xunit

''' <summary>
''' A trace started to a file records what is traced, at each indent level, in that file.
''' </summary>
Public Class CDiagTests

   <Fact>
   Public Sub TraceStartedToFileWritesItsLinesAtTheirIndentLevels()
      ' A GUID in the name gives each run its own log, and the Finally block deletes it.
      Dim strLog As String = Path.Combine(Path.GetTempPath(), "evlaro_" & Guid.NewGuid().ToString("N") & ".log")
      Dim objDiag As New CDiag
      Dim objMethod As Reflection.MethodBase = Reflection.MethodBase.GetCurrentMethod()

      Try
         objDiag.SilentMode = True
         objDiag.StartTrace(False, strLog)
         Assert.True(objDiag.IsTraceOn)

         objDiag.AddTraceEnter(objMethod)
         objDiag.AddTraceItem(objMethod, "level one", 1)
         objDiag.AddTraceItem(objMethod, "level two", 2)
         objDiag.AddTraceExit(objMethod, "done")
         objDiag.StopTrace()

         ' Once stopped, nothing more is recorded.
         objDiag.AddTraceItem(objMethod, "after stop")
         Assert.False(objDiag.IsTraceOn)

         Dim strLines() As String = File.ReadAllLines(strLog)
         ' Only lines carrying the class name in braces are counted, so the log's header lines
         ' stay out of the four.
         Dim strTrace() As String = strLines.Where(Function(s) s.Contains("{CDiagTests}")).ToArray()

         Assert.Contains(strLines, Function(s) s.Contains("START NEW LOG"))
         Assert.Equal(4, strTrace.Length)
         Assert.StartsWith("1, ", strTrace(0))
         Assert.EndsWith("(TraceStartedToFileWritesItsLinesAtTheirIndentLevels), [" & gstrENTER_TEXT & "]", strTrace(0))
         ' Each indent level adds two spaces before the text: level one gives two spaces, level
         ' two gives four.
         Assert.EndsWith("[  level one]", strTrace(1))
         Assert.EndsWith("[    level two]", strTrace(2))
         Assert.EndsWith("[" & gstrEXIT_TEXT_BEG & "done" & gstrEXIT_TEXT_END & "]", strTrace(3))
         ' This checks every line, not only the filtered ones, for the item traced after
         ' StopTrace.
         Assert.DoesNotContain(strLines, Function(s) s.Contains("after stop"))
      Finally
         objDiag.Dispose()
         File.Delete(strLog)
      End Try
   End Sub

End Class
