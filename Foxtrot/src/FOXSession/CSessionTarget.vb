Option Explicit On

Namespace Global.FOXSession

    ''' <summary>
    ''' The session's target (FOXTarget.CTarget = FTTarget.CTarget) with its Slack slot typed:
    ''' FTTarget lies below the Slack classes (FOXTechSlack lives in Foxtrot), so it keeps the slot As
    ''' Object; the main form reads it with Option Strict On (.Target_Slack.SlackConnections).
    ''' </summary>
    Public Class CSessionTarget
        Inherits FTTarget.CTarget

        Public Sub New(ByVal objSession As Object)
            MyBase.New(objSession)
            MyBase.Target_Slack = New FOXTechSlack.CTarget_Slack
        End Sub

        ''' <summary>The Slack connections target (never Nothing).</summary>
        Public Shadows Property Target_Slack As FOXTechSlack.CTarget_Slack
            Get
                Dim objSlack As FOXTechSlack.CTarget_Slack = TryCast(MyBase.Target_Slack, FOXTechSlack.CTarget_Slack)
                If objSlack Is Nothing Then
                    objSlack = New FOXTechSlack.CTarget_Slack
                    MyBase.Target_Slack = objSlack
                End If
                Return objSlack
            End Get
            Set(value As FOXTechSlack.CTarget_Slack)
                MyBase.Target_Slack = value
            End Set
        End Property

    End Class

End Namespace
