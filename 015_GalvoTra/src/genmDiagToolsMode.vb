''' <summary>
''' How the diagnostic tools panel is shown; Off (0) hides it.
''' </summary>
Public Enum genmDiagToolsMode
    Off = 0
    Hidden = 1
    Shown = 2
    Dialog = 3
    Minimal = 4
    Basic = 5
    Advanced = 6
    AdminAdvanced = 7
    ErrorCondition = 8
    ' Other names the parts use for the members above; each reads back as that member.
    genmDiagToolsModeAdminAdvanced = AdminAdvanced
    genmDiagToolsModeAdvanced = Advanced
    genmDiagToolsModeBasic = Basic
    constDIAG_TOOLS_ONALTDIAG = Dialog
    menmDiagToolsModeDialog = Dialog
    genmDiagToolsMode_ErrorCondition = ErrorCondition
    menmDiagToolsModeHidden = Hidden
    Minimized = Hidden
    constDIAG_TOOLS_OFF = Off
    enumOff = Off
    menmDiagToolsOff = Off
    None = Off
    constDIAG_TOOLS_ONALTTAB = Shown
    menmDiagToolsModeVisible = Shown
    Normal = Shown
    ShowAll = Shown
    Standard = Shown
End Enum
