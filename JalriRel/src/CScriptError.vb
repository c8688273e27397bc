' Holds where a script error occurred, as a line number and a task name, and reports each change
' to listeners through ErrorInfoChanged. SetErrorInfo stores both values and then raises the
' event. ClearErrorInfo resets them and raises the event with two empty strings. TriggerInfoEvents
' raises the event again with the stored values, without changing them. A line number of zero
' means no line and is always reported as an empty string.
Option Strict On
Option Explicit On
Option Compare Binary

<ComClass()> _
Public Class CScriptError

    Public Event ErrorInfoChanged( _
            ByVal strErrorLocLineNo As String, _
            ByVal strErrorLocTaskName As String)

    ''' <summary>
    ''' Zero marks "no line"; HandleRaiseErrorInfo turns it into an empty string before raising the
    ''' event.
    ''' </summary>
    Private mintErrorLocLineNo As Integer
    Private mstrErrorLocTaskName As String


    Public ReadOnly Property ErrorLocLineNo() As Integer
        Get
            ErrorLocLineNo = mintErrorLocLineNo
        End Get
    End Property


    Public ReadOnly Property ErrorLocTaskName() As String
        Get
            ErrorLocTaskName = mstrErrorLocTaskName
        End Get
    End Property


    Public Sub New()

        Try

            ' Any exception while clearing is swallowed, so construction never fails.
            Call Me.ClearErrorInfo()

        Catch ex As Exception

        End Try

    End Sub


    Public Sub ClearErrorInfo()

        On Error GoTo ErrHandler

        mintErrorLocLineNo = 0
        mstrErrorLocTaskName = ""

        ' Raises empty strings directly; HandleRaiseErrorInfo would give the same result, because
        ' the line number is now zero.
        RaiseEvent ErrorInfoChanged("", "")

NormalExit:

        Exit Sub

ErrHandler:

        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        ' Resume Next continues with the statement after the one that failed, so an exception from
        ' a handler is logged and not passed to the caller.
        Resume Next

    End Sub


    Public Sub SetErrorInfo( _
            ByVal intErrorLocLineNo As Integer, _
            ByVal strErrorLocTaskName As String)

        On Error GoTo ErrHandler

        mintErrorLocLineNo = intErrorLocLineNo
        mstrErrorLocTaskName = strErrorLocTaskName

        ' Both fields are stored before the event is raised, so handlers that read ErrorLocLineNo
        ' or ErrorLocTaskName see the new values.
        Call Me.HandleRaiseErrorInfo()

NormalExit:

        Exit Sub

ErrHandler:

        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub


    Public Sub TriggerInfoEvents()

        ' Call this sub when this class is finished setting up the script player or script compiler.

        On Error GoTo ErrHandler

        Call Me.HandleRaiseErrorInfo()

NormalExit:

        Exit Sub

ErrHandler:

        Dim lngErrorNum As Integer
        Dim strErrorDesc As String = String.Empty

        ' Err is copied into locals before the call, so the logged number and text are the ones
        ' from the original failure.
        lngErrorNum = Err.Number
        strErrorDesc = Err.Description

        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), lngErrorNum, strErrorDesc)
        Resume Next

    End Sub


    Private Sub HandleRaiseErrorInfo()

        On Error GoTo ErrHandler

        RaiseEvent ErrorInfoChanged( _
                IIf(mintErrorLocLineNo = 0, "", mintErrorLocLineNo.ToString()).ToString(), _
                mstrErrorLocTaskName)

NormalExit:

        Exit Sub

ErrHandler:

        PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        Resume Next

    End Sub


End Class
