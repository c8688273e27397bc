Option Explicit On
Option Strict On
Option Compare Binary

Imports EvlaRo
Imports GalvoTra

''' <summary>
''' Holds the state of one action error. ClearError resets it, and SetError and SetUnexpectedError
''' overwrite every field, so values from an earlier error never mix with a new one. Tracing is
''' optional and needs a CDiag assigned through Diagnostics.
''' </summary>
<ComClass()>
Public Class CError_Action
    Implements IDisposable

#Region " Private enums "
#End Region

#Region " Private member variables "

    ''' <summary>
    ''' May be Nothing. Every trace call checks for Nothing and IsTraceOn first, so the class works
    ''' without diagnostics.
    ''' </summary>
    Private mobjDiagnostics As CDiag

    Private mblnErrorOccurred As Boolean
    Private mvenmActionErrorType As genmActionErrorType
    Private mintErrorNum As Integer
    Private mstrErrorDesc As String
    Private mstrExtraErrorInfo As String

    Private mstrErrorSource As String

    ' Declare a "dispose" flag to detect redundant calls to Dispose().
    Private mblnDisposedValue As Boolean

#End Region

#Region " Public events "
#End Region ' Public events

#Region " Properties "
    Public Property ActionErrorType() As genmActionErrorType
        Get
            ActionErrorType = mvenmActionErrorType
        End Get
        Set(ByVal Value As genmActionErrorType)
            mvenmActionErrorType = Value
        End Set
    End Property

    ''' <summary>
    ''' Tracing starts only once this is set. After Dispose it is Nothing again until it is
    ''' reassigned.
    ''' </summary>
    Property Diagnostics() As CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(ByVal Value As CDiag)
            mobjDiagnostics = Value
        End Set
    End Property

    Public Property ErrorDesc() As String
        Get
            ErrorDesc = mstrErrorDesc
        End Get
        Set(ByVal Value As String)
            mstrErrorDesc = Value
        End Set
    End Property

    Public Property ErrorNum() As Integer
        Get
            ErrorNum = mintErrorNum
        End Get
        Set(ByVal Value As Integer)
            mintErrorNum = Value
        End Set
    End Property

    Public Property ErrorOccurred() As Boolean
        Get
            ErrorOccurred = mblnErrorOccurred
        End Get
        Set(ByVal Value As Boolean)
            mblnErrorOccurred = Value
        End Set
    End Property

    Public Property ErrorSource() As String
        Get
            ErrorSource = mstrErrorSource
        End Get
        Set(ByVal Value As String)
            mstrErrorSource = Value
        End Set
    End Property

    Public Property ExtraErrorInfo() As String
        Get
            ExtraErrorInfo = mstrExtraErrorInfo
        End Get
        Set(ByVal Value As String)
            mstrExtraErrorInfo = Value
        End Set
    End Property

#End Region

    Public Sub New()
        MyBase.New()
        With Me
            Try
                ' Clear runtime error flags.
                .ClearError()
            Catch ex As Exception
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Only the first call traces and releases the diagnostics object. Later calls skip straight to
    ''' setting the disposed flag.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal blnDisposing As Boolean)
        ' Requires:     A flag indicating whether
        '               Dispose is being called programmatically.
        ' Effects:      If this object has not been Disposed (i.e. first call),
        '               traces the call and releases the diagnostics object.
        ' Modifies:     mblnDisposedValue.

        ' <params>
        ' blnDisposing = GIVEN indicator that ending execution, i.e. deleting instance.
        ' </params>

        ' Setup diagnostics.
        On Error GoTo Cleanup

        ' If this object is being Disposed and
        ' Dispose() has NOT yet been called before . . .
        If Not mblnDisposedValue Then
            ' The trace text records whether the call came from Dispose() (True) or from a
            ' finalizer (False).
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black)

                    If blnDisposing Then
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                       "blnDisposing = True -> Explicitly called programmatically", 0, 0, False, genmTraceLineColor.Black, True, False)
                    Else
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                       "blnDisposing = False -> Called by Garbage Collection via Finalize() method", 0, 0, False, genmTraceLineColor.Black, True, False)
                    End If
                End If
            End If

            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Black)
                End If
            End If
            ' Dropped even when tracing is off, so any later SetError or SetUnexpectedError runs
            ' without tracing.
            mobjDiagnostics = Nothing
        End If

        ' Done.
        mblnDisposedValue = True
        On Error Resume Next
        Exit Sub

Cleanup:
        ' Err is copied before any trace call, so a call that resets Err cannot change what is
        ' logged.
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNumber, strErrorDescription, 0, genmTraceLineColor.Red)
            End If
        End If
        ' Continues after the failing line, so a tracing failure still lets the disposed flag be
        ' set.
        Resume Next

    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Take this object off the FinalizationQueue
        ' and prevent the finalization code for this object
        ' from executing a second time.
        GC.SuppressFinalize(Me)
    End Sub

    Public Sub ClearError()
        ' Requires:     -
        ' Effects:      Resets the error-handling fields.
        ' Modifies:     Field vars.

        ' Clear validation header error info.
        On Error GoTo ErrorHandler

        ' These are the no-error defaults: False, ActionNoError, 0, and empty strings rather than
        ' Nothing, so callers can join the text fields directly. The constructor calls this, so a
        ' new instance starts in this state.
        mblnErrorOccurred = False
        mvenmActionErrorType = genmActionErrorType.ActionNoError
        mintErrorNum = 0
        mstrErrorDesc = ""
        mstrExtraErrorInfo = ""
        mstrErrorSource = ""

        On Error Resume Next
        Exit Sub

ErrorHandler:
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNumber, strErrorDescription, 0, genmTraceLineColor.Red)
            End If
        End If
        Resume Next
    End Sub

    ' Raises expected action object internal error.
    '##ModelId=4A9C02D30290
    Public Sub SetError(ByVal venmActionErrorType As genmActionErrorType, ByVal objMethodBase As Reflection.MethodBase, Optional ByVal strExtraErrorInfo As String = "")
        ' Requires:     Error type
        '               The class name and method name calling this method.
        '               More information about the error that will be appended to
        '               the error description returned to the caller.
        ' Effects:      Clears action error state and sets the property error state information.
        ' Modifies:     Action error properties.

        ' <params>
        ' venmActionErrorType  = [Validation error] GIVEN type: Action error.
        ' objMethodBase         = GIVEN class name and method name calling this method.
        ' strExtraErrorInfo     = GIVEN extra info to add on to error desc; defaults to "".
        ' </params>

        Dim strCalledMethodName As String = String.Empty
        Dim strCalledClassName As String = String.Empty

        On Error GoTo ErrorHandler

        ' In case no method name given, we'll use empy strings to ignore calling method info.
        If objMethodBase Is Nothing Then
            ' With no method base, ErrorSource becomes "()".
            strCalledMethodName = ""
            strCalledClassName = ""
        Else
            strCalledMethodName = objMethodBase.Name
            strCalledClassName = objMethodBase.ReflectedType.Name
        End If

        With Me
            ' Fields are set through the properties, and the trace below is written after all of
            ' them, so it shows the final state.
            .ErrorOccurred = True
            .ActionErrorType = venmActionErrorType
            ' An expected error carries only its type and extra info. The number and description
            ' are cleared.
            .ErrorNum = 0
            .ErrorDesc = ""
            ' Example: method Save of class CTask gives "CTask(Save)".
            .ErrorSource = strCalledClassName & "(" & strCalledMethodName & ")"
            .ExtraErrorInfo = strExtraErrorInfo
            If Not Me.mobjDiagnostics Is Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                       "Source=" & .ErrorSource & _
                                       "; ErrorOccurred=" & .ErrorOccurred & _
                                       "; ActionErrorType=" & .ActionErrorType.ToString & _
                                       "; ExtraErrorInfo=[" & .ExtraErrorInfo & "]" & _
                                       "; ErrorNum=" & .ErrorNum & _
                                       "; ErrorDesc=[" & .ErrorDesc & "]", 0, 0, False, genmTraceLineColor.Black, True, False)

                End If
            End If
        End With

        ' Done.
        On Error Resume Next
        Exit Sub

ErrorHandler:
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNumber, strErrorDescription, 0, genmTraceLineColor.Red)
            End If
        End If
        ' Resume Next continues after the failing line, so a failed step still leaves the later
        ' fields set.
        Resume Next
    End Sub

    ' Sets "unexpected" action VError internal err.
    '##ModelId=4A9BFC1403E8
    Public Sub SetUnexpectedError(ByVal intErrNum As Integer, ByVal strErrDesc As String, ByVal objMethodBase As Reflection.MethodBase)

        Dim strCalledMethodName As String = String.Empty
        Dim strCalledClassName As String = String.Empty

        On Error GoTo ErrorHandler

        ' In case no method name given, we'll use empy strings to ignore calling method info.
        If objMethodBase Is Nothing Then
            strCalledMethodName = ""
            strCalledClassName = ""
        Else
            strCalledMethodName = objMethodBase.Name
            strCalledClassName = objMethodBase.ReflectedType.Name
        End If

        With Me
            .ErrorOccurred = True
            ' The type here is always ActionUnexpectedInternalError. The caller's number and
            ' description are kept as given.
            .ActionErrorType = genmActionErrorType.ActionUnexpectedInternalError
            .ErrorNum = intErrNum
            .ErrorDesc = strErrDesc
            .ErrorSource = strCalledClassName & "(" & strCalledMethodName & ")"
            ' Cleared so extra info from an earlier SetError does not stay attached to this error.
            .ExtraErrorInfo = ""
            If Not Me.mobjDiagnostics Is Nothing Then
                If Me.mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), _
                                       "Source=" & .ErrorSource & _
                                       "; ErrorOccurred=" & .ErrorOccurred & _
                                       "; ActionErrorType=" & .ActionErrorType.ToString & _
                                       "; ExtraErrorInfo=[" & .ExtraErrorInfo & "]" & _
                                       "; ErrorNum=" & .ErrorNum & _
                                       "; ErrorDesc=[" & .ErrorDesc & "]", 0, 0, False, genmTraceLineColor.Black, True, False)

                End If
            End If
        End With

        On Error Resume Next
        Exit Sub
ErrorHandler:
        Dim intErrorNumber As Integer = Err.Number
        Dim strErrorDescription As String = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErrorNumber, strErrorDescription, 0, genmTraceLineColor.Red)
            End If
        End If
        Resume Next
    End Sub

End Class
