' Exposes COM-visible objects that let task code read and write named variables in a CVariables
' collection and report back to a host through events. Two classes with identical members relay
' status text and stop requests, and a third holds one phone carrier definition. The variable
' collection must be assigned through Variables before any get or set call, otherwise the call
' fails inside its error handler and returns False. Stop requests are normalised before being
' raised, so handlers only see message types 0 to 2 and one of three message box styles. Each Sub
' and Function traps its own errors and exits quietly instead of passing them to the caller.
Option Explicit On
Option Strict On
Imports FTCollection
Imports GalvoTra
Imports FTWin32.clsWin32

Imports System
Imports System.Reflection
Imports System.Runtime.InteropServices
''' <summary>
''' The host subscribes to the two events and assigns Variables before task code calls the get or
''' set methods.
''' </summary>
<ComClass()>
Public Class CNamespace_Foxtrot
    ''' <summary>
    ''' Raised synchronously by StopTask after its arguments are clamped; an exception thrown by a
    ''' handler is swallowed by StopTask's error handler.
    ''' </summary>
    Public Event StopTaskEvent(intMessageType As Integer, strMessage As String, strTitle As String, intMsgBoxStyle As Integer)
    Public Event UpdateExecutionStatusEvent(strStatus As String)
    Public Property Variables() As CVariables 
        Get
            Variables = mobjVariables
        End Get
        Set
            mobjVariables = Value
        End Set
    End Property
    ''' <summary>
    ''' Shared by GetVariableValue and SetVariableValue, and stays Nothing until Variables is set.
    ''' </summary>
    Private mobjVariables As CVariables
    
    ' Clear the execution status lable.
    Public Sub ClearStatus()
        On Error GoTo PROC_ERR
        ' An empty string is how a clear is signalled, so handlers see it as an ordinary status
        ' update.
        RaiseEvent UpdateExecutionStatusEvent("")
PROC_EXIT:
        Exit Sub
PROC_ERR:
        Resume PROC_EXIT
    End Sub
    
    ' Get the current value of a variable
    Public Function GetVariableValue(strVariableName As String, ByRef objReturnValue As Object) As Boolean
        On Error GoTo PROC_ERR
        Dim blnSuccess As Boolean = False
        ' If Variables was never set, this call on Nothing raises an error that jumps to PROC_ERR
        ' and skips the reset below, so the caller's objReturnValue keeps its old value and False
        ' is returned. blnSuccess only becomes True if RetrieveVariableValue sets it through its
        ' second argument.
        If (mobjVariables.VariableExists(strVariableName)) Then _
            objReturnValue = mobjVariables.RetrieveVariableValue(strVariableName, blnSuccess)
        ' If the function fails, reset the return value
        If Not blnSuccess Then _
            objReturnValue = ""
        ' An unknown variable name gives False, with objReturnValue set to an empty string rather
        ' than Nothing.
        GetVariableValue = blnSuccess
PROC_EXIT:
        Exit Function
PROC_ERR:
        Resume PROC_EXIT
    End Function
    
    ' Set the current value of a variable
    Public Function SetVariableValue(strVariableName As String, strValue As String) As Boolean
        On Error GoTo PROC_ERR
        Dim blnSuccess As Boolean = False
        ' Names not already in the collection are refused rather than created, so the result stays
        ' False for them.
        If mobjVariables.VariableExists(strVariableName) Then _
            blnSuccess = mobjVariables.SetVariableValue(strVariableName, strValue, True)
        SetVariableValue = blnSuccess
PROC_EXIT:
        Exit Function
PROC_ERR:
        Resume PROC_EXIT
    End Function
    
    ' Catch an error and stop the task execution
    Public Sub StopTask(Optional intMessageType As Integer = 0, Optional strMessage As String = "", Optional strTitle As String = "Foxtrot", Optional intMsgBoxStyle As Integer = MsgBoxStyle.Exclamation)
        On Error GoTo PROC_ERR
        ' Out-of-range types fall back to 0, for example 5 or -1 become 0 while 2 passes. And
        ' evaluates both comparisons, which does no harm here.
        If Not (intMessageType >= 0 And intMessageType <= 2) Then _
            intMessageType = 0
        ' Only Information (64), Critical (16) and Exclamation (48) pass. Question (32) or a
        ' combined style such as Exclamation Or YesNo (52) is replaced by Exclamation.
        Select Case intMsgBoxStyle
            Case MsgBoxStyle.Information, MsgBoxStyle.Critical, MsgBoxStyle.Exclamation
            Case Else
                intMsgBoxStyle = MsgBoxStyle.Exclamation
        End Select
        RaiseEvent StopTaskEvent(intMessageType, strMessage, strTitle, intMsgBoxStyle)
PROC_EXIT:
        Exit Sub
PROC_ERR:
        Resume PROC_EXIT
    End Sub
    
    ' Update the current execution status of the task
    Public Sub UpdateStatus(strStatus As String)
        On Error GoTo PROC_ERR
        ' The text is passed on as given, including Nothing or an empty string.
        RaiseEvent UpdateExecutionStatusEvent(strStatus)
PROC_EXIT:
        Exit Sub
PROC_ERR:
        Resume PROC_EXIT
    End Sub
End Class
''' <summary>
''' Member for member the same as CNamespace_Foxtrot, but a separate class, so a change made to one
''' is not carried into the other.
''' </summary>
<ComClass()>
Public Class CNamespace_FTO
    Public Event StopTaskEvent(intMessageType As Integer, strMessage As String, strTitle As String, intMsgBoxStyle As Integer)
    Public Event UpdateExecutionStatusEvent(strStatus As String)
    Public Property Variables() As CVariables 
        Get
            Variables = mobjVariables
        End Get
        Set
            mobjVariables = Value
        End Set
    End Property
    Private mobjVariables As CVariables
    
    ' Clear the execution status lable.
    Public Sub ClearStatus()
        On Error GoTo PROC_ERR
        RaiseEvent UpdateExecutionStatusEvent("")
PROC_EXIT:
        Exit Sub
PROC_ERR:
        Resume PROC_EXIT
    End Sub
    
    ' Get the current value of a variable
    Public Function GetVariableValue(strVariableName As String, ByRef objReturnValue As Object) As Boolean
        On Error GoTo PROC_ERR
        Dim blnSuccess As Boolean = False
        ' As in CNamespace_Foxtrot, an unset Variables skips the reset below and returns False.
        If (mobjVariables.VariableExists(strVariableName)) Then _
            objReturnValue = mobjVariables.RetrieveVariableValue(strVariableName, blnSuccess)
        ' If the function fails, reset the return value
        If Not blnSuccess Then _
            objReturnValue = ""
        GetVariableValue = blnSuccess
PROC_EXIT:
        Exit Function
PROC_ERR:
        Resume PROC_EXIT
    End Function
    
    ' Set the current value of a variable
    Public Function SetVariableValue(strVariableName As String, strValue As String) As Boolean
        On Error GoTo PROC_ERR
        Dim blnSuccess As Boolean = False
        If mobjVariables.VariableExists(strVariableName) Then _
            blnSuccess = mobjVariables.SetVariableValue(strVariableName, strValue, True)
        SetVariableValue = blnSuccess
PROC_EXIT:
        Exit Function
PROC_ERR:
        Resume PROC_EXIT
    End Function
    
    ' Catch an error and stop the task execution
    Public Sub StopTask(Optional intMessageType As Integer = 0, Optional strMessage As String = "", Optional strTitle As String = "Foxtrot", Optional intMsgBoxStyle As Integer = MsgBoxStyle.Exclamation)
        On Error GoTo PROC_ERR
        ' The same clamping as CNamespace_Foxtrot.StopTask: types outside 0 to 2 become 0.
        If Not (intMessageType >= 0 And intMessageType <= 2) Then _
            intMessageType = 0
        Select Case intMsgBoxStyle
            Case MsgBoxStyle.Information, MsgBoxStyle.Critical, MsgBoxStyle.Exclamation
            Case Else
                intMsgBoxStyle = MsgBoxStyle.Exclamation
        End Select
        RaiseEvent StopTaskEvent(intMessageType, strMessage, strTitle, intMsgBoxStyle)
PROC_EXIT:
        Exit Sub
PROC_ERR:
        Resume PROC_EXIT
    End Sub
    
    ' Update the current execution status of the task
    Public Sub UpdateStatus(strStatus As String)
        On Error GoTo PROC_ERR
        RaiseEvent UpdateExecutionStatusEvent(strStatus)
PROC_EXIT:
        Exit Sub
PROC_ERR:
        Resume PROC_EXIT
    End Sub
End Class
''' <summary>
''' A plain data holder for one phone carrier definition, and Copy is its only behaviour.
''' </summary>
<ComClass()>
Public Class CPhoneCarrierDef
    
    ' Class constructor.
    Public Sub New()
        Try
            mstrName = ""
            mstrFormat = ""
            ' Casting zero gives each enum its zero value, so a new instance starts from known
            ' defaults.
            mvenmRegion = CType(0, GalvoTra.genmPhoneCarrierRegion)
            mvenmPhoneCarrier = CType(0, GalvoTra.genmPhoneCarrier)
        Catch ex As Exception
        End Try
    End Sub
    
    ' Dimension module level variables.
    Private mobjDiagnostics As EvlaRo.CDiag
    Private mstrName As String
    Private mstrFormat As String
    Private mvenmRegion As GalvoTra.genmPhoneCarrierRegion
    Private mvenmPhoneCarrier As GalvoTra.genmPhoneCarrier
    Public Property Diagnostics() As EvlaRo.CDiag 
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set
            mobjDiagnostics = Value
        End Set
    End Property
    Public Property Format() As String 
        Get
            Format = mstrFormat
        End Get
        Set
            mstrFormat = Value
        End Set
    End Property
    Public Property Name() As String 
        Get
            Name = mstrName
        End Get
        Set
            mstrName = Value
        End Set
    End Property
    Public Property Region() As GalvoTra.genmPhoneCarrierRegion 
        Get
            Region = mvenmRegion
        End Get
        Set
            mvenmRegion = Value
        End Set
    End Property
    Public Property PhoneCarrier() As GalvoTra.genmPhoneCarrier 
        Get
            PhoneCarrier = mvenmPhoneCarrier
        End Get
        Set
            mvenmPhoneCarrier = Value
        End Set
    End Property
    
    ' Retrieve all passed in property values
    Public Sub Copy(ByRef objSource As CPhoneCarrierDef)
        On Error GoTo PROC_ERR
        ' A Nothing source leaves every field unchanged. The trace only runs when diagnostics are
        ' attached and tracing is on.
        If objSource Is Nothing Then
            If mobjDiagnostics IsNot Nothing Then
                If mobjDiagnostics.IsTraceOn Then _
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Incoming objSource (CPhoneCarrierDef) is NOTHING -> Exit Funct", 0, 0, False, CType(0, GalvoTra.genmTraceLineColor), True, False)
            End If
            GoTo PROC_EXIT
        End If
        ' Diagnostics is taken first, so a later failure in this method is traced through the
        ' source's diagnostics object rather than this instance's previous one.
        Me.Diagnostics = objSource.Diagnostics
        Me.Format = objSource.Format
        Me.Name = objSource.Name
        Me.PhoneCarrier = objSource.PhoneCarrier
        Me.Region = objSource.Region
PROC_EXIT:
        ' Keeps the exit path from raising again once PROC_ERR resumes here.
        On Error Resume Next
        Exit Sub
PROC_ERR:
        ' Failures are recorded only when tracing is on; otherwise they are dropped and the fields
        ' copied so far stay assigned.
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then _
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), Err.Number, Err.Description, 0, CType(1, GalvoTra.genmTraceLineColor))
        End If
        Resume PROC_EXIT
    End Sub
End Class
