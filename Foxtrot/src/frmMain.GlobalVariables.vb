Imports FOXControls
Imports FOXSession

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Global Variables"
    '//General Variables

    '//Startup Messages - 3.Y to 4.0 update

    '//Account Panel

    '//Account Sub panels


#End Region

End Class
