''' <summary>
''' Holds the identifying data of one search candidate: its own key, a candidate type, the keys of
''' its parent browser, HTML document and HTML table, and an element source index. Callers fill it
''' through plain properties, and Copy takes the values of another instance into this one. An
''' optional diagnostics object receives trace entries from Dispose and Copy while tracing is on.
''' Dispose releases that reference on its first call only, guarded by a flag, so a repeated call
''' changes nothing further.
''' </summary>
<Microsoft.VisualBasic.ComClass()> Public Class CSearchCandidate
  Implements System.IDisposable

  Private mstrKey As String

  Public Property Key() As String
    Set(ByVal value As String)
      Me.mstrKey = value
    End Set
    Get
      Key = Me.mstrKey
    End Get
  End Property

  Private mvenmSearchCandidateType As GalvoTra.genmSearchCandidateType

  Public Property SearchCandidateType() As GalvoTra.genmSearchCandidateType
    Set(ByVal value As GalvoTra.genmSearchCandidateType)
      Me.mvenmSearchCandidateType = value
    End Set
    Get
      SearchCandidateType = Me.mvenmSearchCandidateType
    End Get
  End Property

  Private mstrParentBrowserKey As String

  Public Property ParentBrowserKey() As String
    Set(ByVal value As String)
      Me.mstrParentBrowserKey = value
    End Set
    Get
      ParentBrowserKey = Me.mstrParentBrowserKey
    End Get
  End Property

  Private mstrHTMLDocKey As String

  Public Property HTMLDocKey() As String
    Set(ByVal value As String)
      Me.mstrHTMLDocKey = value
    End Set
    Get
      HTMLDocKey = Me.mstrHTMLDocKey
    End Get
  End Property

  Private mstrHTMLTableKey As String

  Public Property HTMLTableKey() As String
    Set(ByVal value As String)
      Me.mstrHTMLTableKey = value
    End Set
    Get
      HTMLTableKey = Me.mstrHTMLTableKey
    End Get
  End Property

  Private mintElemSourceIndex As Integer

  Public Property ElemSourceIndex() As Integer
    Set(ByVal value As Integer)
      Me.mintElemSourceIndex = value
    End Set
    Get
      ElemSourceIndex = Me.mintElemSourceIndex
    End Get
  End Property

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
  ''' Every string key starts as an empty string, so the keys read back as empty rather than Nothing
  ''' until they are set; the candidate type keeps the enum's default value and Diagnostics stays
  ''' Nothing.
  ''' </summary>
  Public Sub New()
    Try
      mstrKey = ""
      mstrParentBrowserKey = ""
      mstrHTMLDocKey = ""
      mstrHTMLTableKey = ""
      ' -1 is the starting index, a value no non-negative position can take, so an unassigned
      ' index stays distinguishable from a real one.
      mintElemSourceIndex = -1
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Set at the end of the first Dispose pass; later passes skip both the trace and the release
  ''' steps.
  ''' </summary>
  Private mblnDisposedValue As Boolean

  ''' <summary>
  ''' Tracing happens only when a diagnostics object is attached and its tracing is on. Any runtime
  ''' error jumps to ErrorHandler, is traced if possible, and Resume Next continues with the
  ''' following statement, so the disposed flag is still set after a failure.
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
      ' Dropped only after the exit trace, because any trace call after this point would find no
      ' diagnostics object.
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

  ''' <summary>
  ''' Runs the shared disposal with blnDisposing True, then tells the garbage collector not to run a
  ''' finalizer for this instance.
  ''' </summary>
  Public Sub Dispose() Implements System.IDisposable.Dispose
    Dispose(True)
    System.GC.SuppressFinalize(Me)
  End Sub


  ''' <summary>
  ''' Takes the candidate type, the three parent keys, the element source index and the Diagnostics
  ''' reference from objSource into this instance.
  ''' </summary>
  Public Sub Copy(ByRef objSource As CSearchCandidate)
    On Error GoTo ErrorHandler
      ' A Nothing source is traced when possible and leaves every property of this instance
      ' unchanged.
      If objSource Is Nothing Then
        If Me.Diagnostics IsNot Nothing Then
          If Me.Diagnostics.IsTraceOn = True Then
            Me.Diagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Incoming objSource (CSearchCandidate) is NOTHING -> Exit Funct", 0, 0, False, GalvoTra.genmTraceLineColor.genmTraceLineColor_Default, True, False)
          End If
        End If
        GoTo EarlyExit
      End If

      ' Assigned first, so a failure in any later assignment is traced through the source's
      ' diagnostics object; after logging, Resume Next carries on with the remaining assignments.
      Me.Diagnostics = objSource.Diagnostics
      Me.SearchCandidateType = objSource.SearchCandidateType
      Me.ParentBrowserKey = objSource.ParentBrowserKey
      Me.HTMLDocKey = objSource.HTMLDocKey
      Me.HTMLTableKey = objSource.HTMLTableKey
      Me.ElemSourceIndex = objSource.ElemSourceIndex
EarlyExit:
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

End Class
