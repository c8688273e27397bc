Option Strict Off
Option Explicit On

''' <summary>
''' The publishing state of a botflow project under the botflow licence model. It is kept in the
''' project's own properties (PUBLISH_*), so it is written and read with the project file.
''' </summary>
Public Class CPublish

    Private Const mstrBOTFLOWID As String = "PUBLISH_BOTFLOWID"
    Private Const mstrPROJECTPATH As String = "PUBLISH_PROJECTPATH"
    Private Const mstrMACHINENAME As String = "PUBLISH_MACHINENAME"
    Private Const mstrDOMAIN As String = "PUBLISH_DOMAIN"
    Private Const mstrPUBLISHED As String = "PUBLISH_PUBLISHED"
    Private Const mstrREQUIRESPUBLISHING As String = "PUBLISH_REQUIRESPUBLISHING"

    Friend Shared ReadOnly PropertyNames() As String = {mstrBOTFLOWID, mstrPROJECTPATH, mstrMACHINENAME, mstrDOMAIN, mstrPUBLISHED, mstrREQUIRESPUBLISHING}

    Private ReadOnly mobjProperties As JalriRel.CProperties

    ''' <summary>A project hands in its properties.</summary>
    Friend Sub New(ByVal objProjectProperties As JalriRel.CProperties)
        mobjProperties = objProjectProperties
        CreateProperties()
    End Sub

    ''' <summary>The botflow's ID on the licence server (0 while it is not declared).</summary>
    Public Property CurrentBotflowID As Integer
        Get
            Return CInt(Val(GetValue(mstrBOTFLOWID)))
        End Get
        Set(value As Integer)
            SetValue(mstrBOTFLOWID, CStr(value))
        End Set
    End Property

    Public Property ProjectPath As String
        Get
            Return GetValue(mstrPROJECTPATH)
        End Get
        Set(value As String)
            SetValue(mstrPROJECTPATH, value)
        End Set
    End Property

    Public Property MachineName As String
        Get
            Return GetValue(mstrMACHINENAME)
        End Get
        Set(value As String)
            SetValue(mstrMACHINENAME, value)
        End Set
    End Property

    Public Property Domain As String
        Get
            Return GetValue(mstrDOMAIN)
        End Get
        Set(value As String)
            SetValue(mstrDOMAIN, value)
        End Set
    End Property

    Public Property Published As Boolean
        Get
            Return GetValue(mstrPUBLISHED) = "-1"
        End Get
        Set(value As Boolean)
            SetValue(mstrPUBLISHED, If(value, "-1", "0"))
        End Set
    End Property

    Public Property RequiresPublishing As Boolean
        Get
            Return GetValue(mstrREQUIRESPUBLISHING) = "-1"
        End Get
        Set(value As Boolean)
            SetValue(mstrREQUIRESPUBLISHING, If(value, "-1", "0"))
        End Set
    End Property

    ''' <summary>Forgets the publishing state (no botflow ID, not published, nothing to publish).</summary>
    Public Sub Clear()
        For Each strName As String In PropertyNames
            SetValue(strName, "")
        Next
    End Sub

    ''' <summary>
    ''' Makes the PUBLISH_* properties exist, as the project's other properties are made before a
    ''' project is read (reading fills only properties that exist).
    ''' </summary>
    Private Sub CreateProperties()
        For Each strName As String In PropertyNames
            If Not mobjProperties.PropertyExists(strName) Then
                mobjProperties.CreateProperty(strName, GalvoTra.genmPropertyDataType.ptyDTString, GalvoTra.genmPropertyType.ptpNormal, Nothing, Nothing, False)
            End If
        Next
    End Sub

    Private Function GetValue(ByVal strName As String) As String
        Return CStr(mobjProperties.Value(strName) & "")
    End Function

    Private Sub SetValue(ByVal strName As String, ByVal strValue As String)
        mobjProperties.SetValue(strName, If(strValue, ""), True)
    End Sub

End Class
