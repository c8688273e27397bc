Option Explicit On

Imports GalvoTra

''' <summary>The run settings the main window (Foxtrot) reads and sets: mode, repeat, main window place while running.</summary>
Partial Public Class CRunSettings

    Public Property Mode As genmMode
    Public Property Repeat As Boolean
    Public Property RepeatLimit As Integer = 1
    Public Property RepeatOption As genmRunRepeatOpt
    ''' <summary>Where the main window was before a run moved it.</summary>
    Public Property MainFormBounds As System.Drawing.Rectangle
    Public Property MainFormWindowState As System.Windows.Forms.FormWindowState

End Class
