''' <summary>
''' Carries only an optional diagnostics object and the disposal pattern it shares with the other
''' classes here. Dispose traces entry, whether the call came from code or from garbage collection,
''' and exit while a diagnostics object with tracing on is attached, then drops that reference. A
''' flag makes every call after the first skip those steps.
''' </summary>
<Microsoft.VisualBasic.ComClass()> Public Class CTemplate_Object
  Implements System.IDisposable

  ' Diagnostics Object
  Private mobjDiagnostics As EvlaRo.CDiag

  Public Property Diagnostics() As EvlaRo.CDiag
    Set(ByVal value As EvlaRo.CDiag)
      Me.mobjDiagnostics = value
    End Set
    Get
      Diagnostics = Me.mobjDiagnostics
    End Get
  End Property

  ''' <summary>
  ''' False until the first Dispose pass finishes; it keeps the tracing and the release from running
  ''' twice.
  ''' </summary>
  Private mblnDisposedValue As Boolean

  ''' <summary>
  ''' Runtime errors are traced when possible, and Resume Next carries on after the failing
  ''' statement, so the disposed flag is still set.
  ''' </summary>
  Protected Overridable Sub Dispose(ByVal blnDisposing As Boolean)
    On Error GoTo ErrorHandler
    If Me.mblnDisposedValue = False Then
      ' Was Code in Dispose event of class
      If Me.Diagnostics IsNot Nothing Then
        If Me.Diagnostics.IsTraceOn = True Then
          Diagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod, 0, GalvoTra.genmTraceLineColor.genmTraceLineColor_Default)
          If blnDisposing = True Then
            Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "blnDisposing = True -> Explicitly called programmatically", 0, 0, False, GalvoTra.genmTraceLineColor.genmTraceLineColor_Default, True, False)
          Else
            Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "blnDisposing = False -> Called by Garbage Collection via Finalize() method", 0, 0, False, GalvoTra.genmTraceLineColor.genmTraceLineColor_Default, True, False)
          End If
        End If
      End If

      If Me.Diagnostics IsNot Nothing Then
        If Me.Diagnostics.IsTraceOn = True Then
          Me.Diagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod, 0, GalvoTra.genmTraceLineColor.genmTraceLineColor_Default)
        End If
      End If
      Me.Diagnostics = Nothing
    End If
    Me.mblnDisposedValue = True
    On Error Resume Next
    Exit Sub
ErrorHandler:
      Dim lngErrNum As Integer = Err.Number, strErrText As String = Err.Description
      If Me.Diagnostics IsNot Nothing Then
        If Me.Diagnostics.IsTraceOn = True Then
          Me.Diagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod, lngErrNum, strErrText, 0, GalvoTra.genmTraceLineColor.genmTraceLineColor_Error)
        End If
      End If
      Resume Next
  End Sub

  Public Sub Dispose() Implements System.IDisposable.Dispose
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Dispose(True)
    ' Disposal has already run by this point, so the garbage collector is told to skip this
    ' instance's finalizer.
    System.GC.SuppressFinalize(Me)
  End Sub


End Class
