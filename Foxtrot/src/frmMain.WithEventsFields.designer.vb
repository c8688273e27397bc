Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Private WithEvents mobjSessionStarter As FOXSession.CSessionStarter
    Private WithEvents mobjDiag As FOXDiag.CDiag
    Private WithEvents mobjTheme As FOXThemes.CTheme
    Private WithEvents mobjBotListener As FOXTechRPABot.CBotListener
End Class
