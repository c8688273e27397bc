Option Strict On
Option Explicit On
Option Infer On

Imports GalvoTra

''' <summary>
''' Clss used to test/demonstrate the interaction between .NET objects and VB6/COM clients.
''' </summary>
<ComClass()>
Public Class CTestVBNetToVB6

#Region "Create Events"
    ''' <summary>
    ''' Method allows a VB6 Event Handler to be delegated.
    ''' </summary>
    Public Event FTQuery(ByVal strMsg As String, ByVal strMsgTitle As String, ByRef btnResponse As GalvoTra.genmMsgBoxResult,
                         ByVal btnDefault As GalvoTra.genmMsgBoxResult)

    ''' <summary>
    ''' Method allows a VB6 Event Handler to be delegated.
    ''' </summary>
    Public Event FTNotify(strMsg As String)


    ''' <summary>
    ''' Method allows a VB6 Event Handler to be delegated.
    ''' </summary>
    Public Event FTError(ByVal strMsg As String, ByVal strMsgTitle As String, ByVal intErrNum As Integer, ByVal intFlags As Integer)

    ''' <summary>
    ''' Method allows a VB6 Event Handler to be delegated.
    ''' </summary>
    Public Event TestByRefObject(ByRef objDirty As CDirty)

    ''' <summary>
    ''' Method allows a VB6 Event Handler to be delegated.
    ''' </summary>
    Public Event TestByValObject(ByVal objDirty As CDirty)
#End Region

#Region "Methods"
    ''' <summary>
    ''' Raises FTQuery so a VB6 handler can set btnResponse through the ByRef parameter, then shows
    ''' the value that came back by its genmMsgBoxResult name.
    ''' </summary>
    Public Sub RaiseEvent_FTQuery(strMsg As String, strMsgTitle As String, ByRef btnResponse As GalvoTra.genmMsgBoxResult, btnDefault As GalvoTra.genmMsgBoxResult)
        On Error GoTo ErrorHandler:

        RaiseEvent FTQuery(strMsg, strMsgTitle, btnResponse, btnDefault)

        ' GetName gives Nothing for a value with no named member, so the message then ends with no
        ' name.
        MsgBox("Returned value for btnResponse = " & GalvoTra.genmMsgBoxResult.GetName(GetType(genmMsgBoxResult), btnResponse))

        On Error Resume Next
        Exit Sub

ErrorHandler:
        ' Any error is skipped and execution continues at the next statement, so the caller never
        ' receives an error from this test.
        Resume Next
    End Sub

    ''' <summary>
    ''' Shows Dirty before and after the event so a tester can see whether a VB6 handler's change to
    ''' a ByRef object, or its replacement, reaches this side.
    ''' </summary>
    Public Sub RaiseEvent_TestByRefObject()
        On Error GoTo ErrorHandler:

        Dim objDirty As New CDirty
        objDirty.Dirty = False

        MsgBox("BEFORE raising Event 'TestByRefObject' -> objDirty.Dirty = " & objDirty.Dirty,
               MsgBoxStyle.OkOnly, System.Reflection.MethodBase.GetCurrentMethod().ToString)

        RaiseEvent TestByRefObject(objDirty)

        MsgBox("AFTER RETURNING from VB6 Event Handler -> objDirty.Dirty = " & objDirty.Dirty,
               MsgBoxStyle.OkOnly, System.Reflection.MethodBase.GetCurrentMethod().ToString)


        On Error Resume Next
        objDirty = Nothing
        Exit Sub

ErrorHandler:
        Resume Next
    End Sub

    ''' <summary>
    ''' Same check with ByVal: the handler receives the object reference, so property changes can
    ''' still show here, while reassigning the parameter in the handler cannot.
    ''' </summary>
    Public Sub RaiseEvent_TestByValObject()
        On Error GoTo ErrorHandler:

        Dim objDirty As New CDirty
        objDirty.Dirty = False

        MsgBox("BEFORE raising Event 'TestByValObject' -> objDirty.Dirty = " & objDirty.Dirty,
               MsgBoxStyle.OkOnly, System.Reflection.MethodBase.GetCurrentMethod().ToString)

        RaiseEvent TestByValObject(objDirty)

        MsgBox("AFTER RETURNING from VB6 Event Handler -> objDirty.Dirty = " & objDirty.Dirty,
               MsgBoxStyle.OkOnly, System.Reflection.MethodBase.GetCurrentMethod().ToString)

        On Error Resume Next
        objDirty = Nothing
        Exit Sub

ErrorHandler:
        Resume Next
    End Sub

#End Region

End Class
