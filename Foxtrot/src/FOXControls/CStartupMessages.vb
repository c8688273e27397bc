Option Explicit On

Namespace Global.FOXControls

    ''' <summary>
    ''' The base of the panels the start shows on the splash screen (messages, login, experience
    ''' level): the theme's colours, a message label and a row of buttons at the bottom.
    ''' </summary>
    Public Class CStartupMessages
        Inherits UserControl

        Protected ReadOnly mlblMessage As Label
        Protected ReadOnly mpnlButtons As FlowLayoutPanel
        Private mobjTheme As FOXThemes.CTheme
        Private mobjDiag As CDiag
        Private mobjMainImageList As ImageList
        Private mblnBotMode As Boolean

        Public Sub New()
            Me.BackColor = Color.Transparent
            Me.Font = New Font("Segoe UI", 11, FontStyle.Regular)
            mpnlButtons = New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 44, .FlowDirection = FlowDirection.RightToLeft, .BackColor = Color.Transparent}
            mlblMessage = New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter, .ForeColor = Color.White, .BackColor = Color.Transparent, .Name = "lblMessage"}
            Me.Controls.Add(mlblMessage)
            Me.Controls.Add(mpnlButtons)
        End Sub

        Public Property Theme As FOXThemes.CTheme
            Get
                Return mobjTheme
            End Get
            Set(value As FOXThemes.CTheme)
                mobjTheme = value
                If value IsNot Nothing Then mlblMessage.ForeColor = value.AboutBoxForecolor
            End Set
        End Property

        Public Property Diag As CDiag
            Get
                Return mobjDiag
            End Get
            Set(value As CDiag)
                mobjDiag = value
            End Set
        End Property

        Public Property MainImageList As ImageList
            Get
                Return mobjMainImageList
            End Get
            Set(value As ImageList)
                mobjMainImageList = value
            End Set
        End Property

        ''' <summary>True when the program runs as a bot (no user to answer).</summary>
        Public Property BotMode As Boolean
            Get
                Return mblnBotMode
            End Get
            Set(value As Boolean)
                mblnBotMode = value
            End Set
        End Property

        Public Property FoxBot As Boolean
            Get
                Return mblnBotMode
            End Get
            Set(value As Boolean)
                mblnBotMode = value
            End Set
        End Property

        ''' <summary>The text the panel shows.</summary>
        Public Property Message As String
            Get
                Return mlblMessage.Text
            End Get
            Set(value As String)
                mlblMessage.Text = value
            End Set
        End Property

        ''' <summary>The refusal of a computer with too few processor cores (the start's core count check).</summary>
        Public Sub Init(ByVal intRequiredCores As Integer, ByVal intAvailableCores As Integer)
            Message = FOXConstants.modConstants_ProductInfo.gstrPRODUCT_NAME_FOXTROT & " needs at least " & intRequiredCores &
                      " processor cores; this computer has " & intAvailableCores & "." & vbCrLf & vbCrLf &
                      FOXConstants.modConstants_ProductInfo.gstrPRODUCT_NAME_FOXTROT & " cannot start."
        End Sub

        ''' <summary>Adds a button to the bottom row.</summary>
        Protected Function AddButton(ByVal strName As String, ByVal strText As String, ByVal objClick As EventHandler) As Button
            Dim objButton As New Button With {.Name = strName, .Text = strText, .AutoSize = True, .MinimumSize = New Size(90, 32),
                                              .FlatStyle = FlatStyle.Flat, .ForeColor = Color.White, .BackColor = Color.FromArgb(0, 92, 170)}
            AddHandler objButton.Click, objClick
            mpnlButtons.Controls.Add(objButton)
            Return objButton
        End Function

    End Class

    ''' <summary>A start message with an OK button; OK hands on the step the start goes to next.</summary>
    Public Class ucStartupMsg_MsgWithOk
        Inherits CStartupMessages

        Public Event Ok(ByVal venmNextStartupStepAfterOk As menmStartupStep)

        Private mvenmNextStartupStepAfterOk As menmStartupStep = menmStartupStep.DoNothingStep
        Private ReadOnly mbtnOk As Button

        Public Sub New()
            mbtnOk = AddButton("btnOk", "OK", Sub(s, e) ClickOk())
        End Sub

        Public Property NextStartupStepAfterOk As menmStartupStep
            Get
                Return mvenmNextStartupStepAfterOk
            End Get
            Set(value As menmStartupStep)
                mvenmNextStartupStepAfterOk = value
            End Set
        End Property

        Public Sub ClickOk()
            RaiseEvent Ok(mvenmNextStartupStepAfterOk)
        End Sub

    End Class

    ''' <summary>A start message with a Close button (the program ends on Close).</summary>
    Public Class ucStartupMsg_MsgWithClose
        Inherits CStartupMessages

        Public Event Close()

        Public Sub New()
            AddButton("btnClose", "Close", Sub(s, e) ClickClose())
        End Sub

        Public Sub ClickClose()
            RaiseEvent Close()
        End Sub

    End Class

    ''' <summary>The start refuses a computer with fewer processor cores than the program needs (Init).</summary>
    Public Class ucStartupMsg_UnsupportedCoreCount
        Inherits CStartupMessages
    End Class

    ''' <summary>The welcome page: the user picks an experience level (or asks for help on them).</summary>
    Public Class ucStartupMsg_SelectExperienceLevel
        Inherits CStartupMessages

        Public Event ExperienceLevelSelected(ByVal venmExperienceLevel As genmExperienceLevel)
        Public Event RequestHelp()

        Public Sub New()
            Message = "Welcome! How much experience do you have building botflows?"
            AddButton("btnHelp", "Help", Sub(s, e) RaiseEvent RequestHelp())
            AddButton("btnAdvanced", "Advanced", Sub(s, e) SelectLevel(genmExperienceLevel.Advanced))
            AddButton("btnIntermediate", "Intermediate", Sub(s, e) SelectLevel(genmExperienceLevel.Intermediate))
            AddButton("btnBeginner", "Beginner", Sub(s, e) SelectLevel(genmExperienceLevel.Beginner))
        End Sub

        Public Sub SelectLevel(ByVal venmExperienceLevel As genmExperienceLevel)
            RaiseEvent ExperienceLevelSelected(venmExperienceLevel)
        End Sub

    End Class

End Namespace
